// Stand-in for the U-value library DLL_6946: only the members the callers use. Arrays count from 1 as the
// library's callers do ([part], [part, layer]); thickness in metres, conductivity in W/(m K).
namespace DLL_6946
{
    /// <summary>
    /// U-value of a component of up to ten parts: each part with a share (per cent of the area) and its layers;
    /// U = sum over the parts of share / 100 * 1 / (RSI + sum d / lambda + RSE).
    /// </summary>
    public class Class_UWert
    {
        private const int Parts = 10, Layers = 30;

        public float[] VB_Class_Anteil = new float[Parts + 1];
        public float[,] VB_Class_BT_Dicke = new float[Parts + 1, Layers + 1];
        public float[,] VB_Class_BT_Lambda = new float[Parts + 1, Layers + 1];
        public float VB_Class_RSI;
        public float VB_Class_RSE;
        public float VB_UWert;

        public void Clear()
        {
            System.Array.Clear(VB_Class_Anteil, 0, VB_Class_Anteil.Length);
            System.Array.Clear(VB_Class_BT_Dicke, 0, VB_Class_BT_Dicke.Length);
            System.Array.Clear(VB_Class_BT_Lambda, 0, VB_Class_BT_Lambda.Length);
            VB_Class_RSI = VB_Class_RSE = VB_UWert = 0f;
        }

        /// <summary>Sets VB_UWert; layers without thickness or conductivity add no resistance.</summary>
        public void UWert_Berechnen()
        {
            double u = 0.0;
            for (int part = 1; part <= Parts; part++)
            {
                if (VB_Class_Anteil[part] <= 0f) continue;
                double r = VB_Class_RSI + VB_Class_RSE;
                for (int layer = 1; layer <= Layers; layer++)
                    if (VB_Class_BT_Dicke[part, layer] > 0f && VB_Class_BT_Lambda[part, layer] > 0f)
                        r += VB_Class_BT_Dicke[part, layer] / (double)VB_Class_BT_Lambda[part, layer];
                if (r > 0.0) u += VB_Class_Anteil[part] / 100.0 / r;
            }
            VB_UWert = (float)u;
        }
    }
}
