namespace Brivelin.CyNcStruct
{
    using Brivelin.CyMath;
    using Brivelin.CyNcStruct.Lib3D;
    using Brivelin.PrilaZo;

    /// <summary>
    /// Eine Seite (Bezugsseite) eines Balkens: matrix führt Seitenkoordinaten in Weltkoordinaten
    /// über. Der Ursprung liegt am Balkenanfang mittig auf der Seite, z zeigt aus dem Balken
    /// heraus; sizeX/sizeY ist die Ausdehnung der Seite, sizeZ die Tiefe des Balkens unter ihr.
    /// Oberseite: eTop, eRafterA, BeamY_Z, PlaneXY, SOLIDBOARD, CondenserMode; Unterseite: eBottom,
    /// eRafterB, STOKE; Stirnseiten: eFront und PlaneYZ (Anfang), eBack (Ende); eCenter: die Achse
    /// durch die Mitte.
    /// </summary>
    public class NcPage
    {
        public Matrix34 matrix;
        public Matrix34 matrixInvers;
        public double sizeX;
        public double sizeY;
        public double sizeZ;
        public object Tag;
        /// <summary>Der Balkenknoten der Seite.</summary>
        public NcNode Parent;

        public NcPage(NcNode node, eRefPageTyp typ)
            : this(node, typ, true)
        {
        }

        /// <param name="global">Weltkoordinaten, sonst Koordinaten des Vaterknotens.</param>
        public NcPage(NcNode node, eRefPageTyp typ, bool global)
        {
            double l, w, h;
            Matrix34 box;
            if (node == null || !node.GetBeamBox(global, out l, out w, out h, out box))
            {
                throw new BaseArgumentException(StringTable.Get(739));
            }
            Parent = node;
            Vector3 x, y, z, org;
            switch (typ)
            {
                case eRefPageTyp.eBottom:
                case eRefPageTyp.eRafterB:
                case eRefPageTyp.STOKE:
                    org = new Vector3(-0.5 * l, 0, -0.5 * h); x = new Vector3(1, 0, 0); y = new Vector3(0, -1, 0); z = new Vector3(0, 0, -1);
                    sizeX = l; sizeY = w; sizeZ = h;
                    break;
                case eRefPageTyp.eLeft:
                    org = new Vector3(-0.5 * l, 0.5 * w, 0); x = new Vector3(1, 0, 0); y = new Vector3(0, 0, -1); z = new Vector3(0, 1, 0);
                    sizeX = l; sizeY = h; sizeZ = w;
                    break;
                case eRefPageTyp.eRight:
                    org = new Vector3(-0.5 * l, -0.5 * w, 0); x = new Vector3(1, 0, 0); y = new Vector3(0, 0, 1); z = new Vector3(0, -1, 0);
                    sizeX = l; sizeY = h; sizeZ = w;
                    break;
                case eRefPageTyp.eFront:
                case eRefPageTyp.PlaneYZ:
                    org = new Vector3(-0.5 * l, 0, 0); x = new Vector3(0, -1, 0); y = new Vector3(0, 0, 1); z = new Vector3(-1, 0, 0);
                    sizeX = w; sizeY = h; sizeZ = l;
                    break;
                case eRefPageTyp.eBack:
                    org = new Vector3(0.5 * l, 0, 0); x = new Vector3(0, 1, 0); y = new Vector3(0, 0, 1); z = new Vector3(1, 0, 0);
                    sizeX = w; sizeY = h; sizeZ = l;
                    break;
                case eRefPageTyp.eCenter:
                    org = new Vector3(-0.5 * l, 0, 0); x = new Vector3(1, 0, 0); y = new Vector3(0, 1, 0); z = new Vector3(0, 0, 1);
                    sizeX = l; sizeY = w; sizeZ = h;
                    break;
                default:
                    org = new Vector3(-0.5 * l, 0, 0.5 * h); x = new Vector3(1, 0, 0); y = new Vector3(0, 1, 0); z = new Vector3(0, 0, 1);
                    sizeX = l; sizeY = w; sizeZ = h;
                    break;
            }
            Matrix34 page = new Matrix34();
            for (int i = 0; i < 3; i++)
            {
                page[i] = x[i]; page[3 + i] = y[i]; page[6 + i] = z[i]; page[9 + i] = org[i];
            }
            matrix = page * box;
            matrixInvers = Matrix34.Invert(matrix);
        }

        /// <returns>Die Seitennummer als Bezugsseite.</returns>
        public static eRefPageTyp Page(int page)
        {
            return (eRefPageTyp)page;
        }

        /// <returns>Die Längsseite des Balkens, die in der Welt nach unten zeigt.</returns>
        public static eRefPageTyp GetBottomPage(NcNode node)
        {
            eRefPageTyp bottom = eRefPageTyp.eBottom;
            double lowest = double.MaxValue;
            foreach (eRefPageTyp typ in new eRefPageTyp[] { eRefPageTyp.eLeft, eRefPageTyp.eBottom, eRefPageTyp.eRight, eRefPageTyp.eTop })
            {
                double z = new NcPage(node, typ).matrix.MultNormal(new Vector3(0, 0, 1)).z;
                if (z < lowest) { lowest = z; bottom = typ; }
            }
            return bottom;
        }

        /// <returns>Die Linie längs der Seite (x von 0 bis sizeX) bei y, z.</returns>
        public RayXYZ GetRay(double y, double z)
        {
            return new RayXYZ(true, matrix.MultPoint(0.0, y, z), matrix.MultPoint(sizeX, y, z));
        }

        /// <returns>Die Ebene parallel zur Seite im Abstand z (Normale: z der Seite).</returns>
        public PlanePN GetPlaneXY(double z = 0.0)
        {
            return new PlanePN(matrix.MultPoint(0.0, 0.0, z), matrix.MultNormal(new Vector3(0, 0, 1)));
        }

        /// <returns>Die Ebene quer zur Seite bei y (Normale: y der Seite).</returns>
        public PlanePN GetPlaneXZ(double y)
        {
            return new PlanePN(matrix.MultPoint(0.0, y, 0.0), matrix.MultNormal(new Vector3(0, 1, 0)));
        }
    }
}
