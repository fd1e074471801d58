namespace DraraLio.Fem2DHeat
{
    /// <summary>
    /// Used to compute the total heat flow through a Boundary
    /// segment. Normal velocity value is q.
    /// </summary>
    public class BoundaryFlowEntry
    {
        /// <summary>
        /// Section index.
        /// </summary>
        public int sec = -1;

        /// <summary>
        /// Boundary type
        /// </summary>
        public int typ = -1;

        /// <summary>
        /// Normal flow q
        /// </summary>
        public double q;

        /// <summary>
        /// Length of boundary section
        /// </summary>
        public double len;

        /// <summary>
        /// Temperature of boundary section
        /// </summary>
        public double tem;
        /// <summary>
        /// Radiation
        /// </summary>
        public double rs;

        /// <summary>
        /// Minumum face element temperature
        /// </summary>
        public double minFaceTemp = 1e300;
        /// <summary>
        /// Minimum face element node
        /// </summary>
        public int minFaceTempNode = -1;


        /// <summary>
        /// Loads data:
        /// </summary>
        /// <param name="sec"></param>
        /// <param name="typ"></param>
        /// <param name="q"></param>
        /// <param name="l"></param>
        /// <param name="t"></param>
        /// <param name="rs"></param>
        public BoundaryFlowEntry(int sec, int typ, double q, double l, double t, double rs)
        {
            // The parameter l is stored as len and t as tem.
            this.sec = sec; 
            this.typ = typ;
            this.q = q;
            this.len = l;
            this.tem = t;
            this.rs = rs;
        }

        /// <summary>
        /// Boundary type as string
        /// </summary>
        /// <returns></returns>
        public string GetTypName()
        {
            return GetTypName(typ);
        }

        /// <summary>
        /// Boundary type as string
        /// </summary>
        /// <returns></returns>
        public static string GetTypName(int typ)
        {
            // Default text, used for any type other than 1, 2 or 3.
            string val = A.GI.L(9150);
            switch (typ)
            {
                case 1:
                    val = A.GI.L(9169);
                    break;
                case 2:
                    val = A.GI.L(9188);
                    break;
                case 3:
                    val = A.GI.L(9203);
                    break;  
            }

            return val;
        }

    }
}
