/*
 * Stores a mesh point as two float coordinates plus a temperature, and supplies the vector
 * arithmetic the plotting elements use. With a two-entry coords array, the Z accessor maps to
 * temperature, so Cross and Dot treat temperature as a third axis. CalcIntersect finds where a
 * temperature level crosses an edge, and PlotElementBase.CutInTempHight calls it edge by edge.
 * Translate2D is applied node by node by the element-level version. Only coords and temperature
 * are serialized.
 */
using System;
using System.Runtime.Serialization;
using System.Text;

namespace DraraLio.Fem2DHeat.Plot {
  [Serializable]
  public class HeatNode : ISerializable {

    /// <summary>
    /// Tolerance for the level and length checks in CalcIntersect and for the PlotTextBox overlap
    /// tests.
    /// </summary>
    public const float ISO_EPS = 0.00001f;

    /// <summary>coords[] - массив координат</summary>
    public float[] coords = new float[2];
    /// <summary>температура соответ. точке</summary>
    public float temperature;

    /// <summary>
    /// Not serialized, and not copied by the copy constructor.
    /// </summary>
    public object tag;

    public HeatNode() {
      coords[0] = coords[1] = 0;
    }

    public HeatNode(double x, double y, double t) {
      coords[0] = (float)x; coords[1] = (float)y; temperature = (float)t;
    }

    public HeatNode(float x, float y, float t) {
      coords[0] = x; coords[1] = y; temperature = t;
    }

    public HeatNode(HeatNode src) {
      coords[0] = src.coords[0];
      coords[1] = src.coords[1];
      temperature = src.temperature;
    }

    #region Сериализация

    protected HeatNode(SerializationInfo info, StreamingContext context) {
      coords = (float[])info.GetValue("crd", typeof(float[]));
      temperature = (float)info.GetValue("temp", typeof(float));
    }

    public void GetObjectData(SerializationInfo info, StreamingContext context) {
      info.AddValue("crd", coords);
      info.AddValue("temp", temperature);
    }
    #endregion

    /// <summary>
    /// Takes the midpoint in both position and temperature: (0,0,T=10) and (2,4,T=30) give
    /// (1,2,T=20).
    /// </summary>
    public HeatNode CreateMiddel(HeatNode n) {
      HeatNode nRet = new HeatNode();
      for (int i = 0; i < n.coords.Length; i++) {
        nRet.coords[i] = (coords[i] + n.coords[i]) * 0.5f;
      }
      nRet.temperature = (temperature + n.temperature) * 0.5f;
      return nRet;
    }

    public static HeatNode Subtract(HeatNode n1, HeatNode n2) {
      HeatNode nRet = new HeatNode();
      for (int i = 0; i < n1.coords.Length; i++) {
        nRet.coords[i] = n1.coords[i] - n2.coords[i];
      }
      nRet.temperature = n1.temperature - n2.temperature;
      return nRet;
    }

    public static HeatNode Subtract2D(HeatNode n1, HeatNode n2) {
      HeatNode nRet = new HeatNode();
      for (int i = 0; i < 2; i++) {
        nRet.coords[i] = n1.coords[i] - n2.coords[i];
      }
      nRet.temperature = n1.temperature - n2.temperature;
      return nRet;
    }

    public static HeatNode Addition2D(HeatNode n1, HeatNode n2) {
      HeatNode nRet = new HeatNode();
      for (int i = 0; i < 2; i++) {
        nRet.coords[i] = n1.coords[i] + n2.coords[i];
      }
      nRet.temperature = n1.temperature + n2.temperature;
      return nRet;
    }


    #region Аксессоры
    public float X {
      get { return coords[0]; }
      set { coords[0] = value; }
    }
    public float Y {
      get { return coords[1]; }
      set { coords[1] = value; }
    }
    /// <summary>
    /// For a two-entry coords array, Z is an alias for temperature; only a longer array gives a
    /// real third coordinate.
    /// </summary>
    public float Z {
      get {
        if (coords.Length == 2)
          return temperature;
        return coords[2];
      }
      set {
        if (coords.Length == 2) {
          temperature = value; return;
        }
        coords[2] = value;
      }
    }

    #endregion

    #region векторные операции над вершинами


    /// <summary>
    /// The third component lands in the result's temperature through the (x, y, t) constructor.
    /// </summary>
    public static HeatNode Cross(HeatNode v1, HeatNode v2) {
      return new HeatNode(v1.Y * v2.Z - v1.Z * v2.Y, v1.Z * v2.X - v1.X * v2.Z, v1.X * v2.Y - v1.Y * v2.X);
    }

    public static float CrossPro2D(HeatNode v1, HeatNode v2) {
      return v1.X * v2.Y - v1.Y * v2.X;
    }

    /// <summary>
    /// Returns about sqrt(x): the bit step and one Newton-Raphson step give roughly 1/sqrt(x), and
    /// the final reciprocal inverts that.
    /// </summary>
    private float Fast_Inv_Sqrt(float x) {
      float xhalf = 0.5f * x;
      int i = BitConverter.ToInt32(BitConverter.GetBytes(x), 0);  // Read bits as integer.
      i = 0x5f3759df - (i >> 1);                                 // Make an initial guess for Newton-Raphson approximation
      x = BitConverter.ToSingle(BitConverter.GetBytes(i), 0);     // Convert bits back into float.
      x *= (1.5f - xhalf * x * x);
      return 1.0f / x;
    }
    /// <summary> Вычисление длины, нормирование </summary>
    public void Normalize2D() {
      // A squared length at or below 1e-10 leaves the vector as it is, so (0,0) stays (0,0)
      // instead of being divided by zero.
      float len = X * X + Y * Y;
      if (len > 1e-10) {
        len = Fast_Inv_Sqrt(len);
        X = X / len;
        Y = Y / len;
      }
    }

    /// <summary> Вычисление длины, нормирование </summary>
    public float Normalize2DLen() {
      // Returns the approximate original length, or 0 when nothing was normalized; (3,4) becomes
      // about (0.6,0.8) and returns about 5.
      float len = X * X + Y * Y;
      if (len > 1e-10) {
        len = Fast_Inv_Sqrt(len);
        X = X / len;
        Y = Y / len;
        return len;
      }
      return 0;
    }
    #endregion

    #region Функции

    public static float Dot(HeatNode v1, HeatNode v2) {
      return v1.X * v2.X + v1.Y * v2.Y + v1.Z * v2.Z;
    }

    public static float Dot2D(HeatNode v1, HeatNode v2) {
      return v1.X * v2.X + v1.Y * v2.Y;
    }
    #endregion

    public void CopyCoord(HeatNode src) {
      coords[0] = src.coords[0];
      coords[1] = src.coords[1];
    }

    #region Функции
    /// <summary>
    /// Вычиляет координаты точки пересечения проходящей через точку p1(n1) и p2(n2).
    /// </summary>
    /// <param name="tempHight"> высота сечения</param>
    /// <returns>координаты точки пересечения</returns>
    public static Boolean CalcIntersect(HeatNode n1, HeatNode n2, float tempHight, ref HeatNode coords) {
      // The level must lie inside the edge's temperature range by more than ISO_EPS, so a level at
      // either endpoint temperature, or an edge whose two ends share one temperature, yields
      // false.
      float temp1 = Math.Min(n1.temperature, n2.temperature);
      float temp2 = Math.Max(n1.temperature, n2.temperature);

      // если уровень температур не попадает между температурами узлов, то возвращаем false
      if (tempHight < temp1 + ISO_EPS || tempHight > temp2 - ISO_EPS) {
        return false;
      }

      float fTempDim = n2.temperature - n1.temperature;
      if (Math.Abs(fTempDim) < ISO_EPS) {
        return false;
      }

      float dx = n2.coords[0] - n1.coords[0];
      float dy = n2.coords[1] - n1.coords[1];
      float len = (float)Math.Sqrt(dx * dx + dy * dy);

      if (len < ISO_EPS) {
        return false;
      }

      // len2 and cos cancel, leaving tmp = (tempHight - T1) / (T2 - T1); for T1=10, T2=20 and a
      // level of 15, tmp=0.5 gives the edge midpoint at temperature 15.
      float len2 = (float)Math.Sqrt(fTempDim * fTempDim + len * len);
      float cos = fTempDim / len2;

      float tmp = (tempHight - n1.temperature) / cos / len2;
      // Fills the fields of the node passed in rather than replacing the reference, so that node
      // must already exist.
      coords.coords[0] = n1.coords[0] + dx * tmp;
      coords.coords[1] = n1.coords[1] + dy * tmp;
      coords.temperature = n1.temperature + fTempDim * tmp;
      return true;
    }
    #endregion

    /// <summary>
    /// Rotates the point about the pivot (tx, ty): pivot (1,0), point (2,0), cos 0 and sin 1 give
    /// (1,1). Temperature is left untouched.
    /// </summary>
    public void Translate2D(float tx, float ty, float fCos, float fSin) {
      coords[0] -= tx; coords[1] -= ty;
      float x1 = coords[0] * fCos - coords[1] * fSin;
      float y1 = coords[0] * fSin + coords[1] * fCos;
      coords[0] = x1 + tx; coords[1] = y1 + ty;
    }

    public float GetDistance2DTo(HeatNode n2) {
      float dy = n2.coords[0] - coords[0];
      float dx = n2.coords[1] - coords[1];
      return (float)Math.Sqrt(dy * dy + dx * dx);
    }

  }
}
