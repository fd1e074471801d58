/*
 * Defines the data holders the printout works with. Most of them wrap private fields in unchecked
 * get/set properties. Several name getters put OE.prefix and the TF.L(1) text in front of the
 * stored value whenever PsiTherm.ag is below 1. Two picture builders render a 32 by 32 swatch from
 * a brush and fall back to an embedded bitmap. BoundaryItem, ResultPsiValuesClass and
 * ResultFValuesClass implement ISerializable under keys from TF.L, so each deserializing
 * constructor must read a field under the same key that GetObjectData writes it with. The two
 * result classes share the keys for their common fields, and each stores a BaseList of
 * BoundaryItem.
 */
namespace Brivelin.PlugIns.PsiTherm.Printout
{
    using A;
    using Brivelin.CyAEC;
    using Brivelin.CyCore;
    using Brivelin.PrilaZo;
    using Brivelin.PrilaZo.Collections;
    using Brivelin.PlugIns.PsiTherm;
    using Brivelin.PlugIns.PsiTherm.Elements;
    using Infragistics.Win.UltraWinEditors;
    using NineRays.Obfuscator;
    using System;
    using System.Drawing;
    using System.Drawing.Drawing2D;
    using System.Drawing.Printing;
    using System.Runtime.CompilerServices;
    using System.Runtime.Serialization;
    using System.Windows.Forms;

    /// <summary>
    /// A material entry for the printout: a name, two lambda values, a brush used to draw its
    /// swatch, a picture slot and a number Nr that can be drawn on the swatch.
    /// </summary>
    public class MaterialItem
    {
        private string name = "";
        private double lambda;
        private double lambdaY;
        private Bitmap pictureMaterial;
        private int nr;
        private System.Drawing.Brush brush;

        /// <summary>
        /// PictureMaterial is not built here and stays null until a caller assigns it, for example
        /// with the result of CreateMaterialPicture. Nr starts at 1 through the property setter.
        /// </summary>
        public MaterialItem(string name, double lambda, double lambdaY, System.Drawing.Brush brush)
        {
            this.name = name;
            this.lambda = lambda;
            this.lambdaY = lambdaY;
            this.brush = brush;
            this.Nr = 1;
        }

        public string Name
        {
            get
            {
                // When PsiTherm.ag is below 1, the getter puts OE.prefix and a separator in
                // front of the stored name. The setter stores the raw value, so reading Name and
                // writing it back adds the prefix a second time.
                if (PsiTherm.ag < 1L)
                {
                    return (OE.prefix + TF.L(1) + this.name);
                }
                return this.name;
            }
            set
            {
                this.name = value;
            }
        }

        public double Lambda
        {
            get
            {
                return this.lambda;
            }
            set
            {
                this.lambda = value;
            }
        }

        public double LambdaY
        {
            get
            {
                return this.lambdaY;
            }
            set
            {
                this.lambdaY = value;
            }
        }

        public Bitmap PictureMaterial
        {
            get
            {
                return this.pictureMaterial;
            }
            set
            {
                this.pictureMaterial = value;
            }
        }

        public int Nr
        {
            get
            {
                return this.nr;
            }
            set
            {
                this.nr = value;
            }
        }

        /// <summary>
        /// Returns the brush given to the constructor. The class has no setter for it, so the
        /// swatch colour is fixed for the life of the instance.
        /// </summary>
        public System.Drawing.Brush GetBrush()
        {
            return this.brush;
        }


        /// <summary>
        /// Builds a new 32 by 32 bitmap on every call, and the caller owns and must dispose it. If
        /// the item has a brush, the bitmap is filled with it and may get text drawn on top. If it
        /// has no brush, or if drawing throws, the result is the embedded bitmap named by
        /// TF.L(0x73bc). Because of this fallback the method returns a bitmap instead of null,
        /// unless loading that embedded bitmap throws as well.
        /// </summary>
        public Bitmap CreateMaterialPicture()
        {
            Bitmap materialPictureBox = null;

            try
            {
                int size = 0x20;
                materialPictureBox = new Bitmap(size, size);
                materialPictureBox.MakeTransparent(Color.White);

                if (this.brush != null)
                {
                    using (Graphics graphics = Graphics.FromImage(materialPictureBox))
                    {
                        // Fills the whole 32 by 32 area, so the swatch is a solid block of the
                        // brush before any text is drawn.
                        graphics.FillRectangle(this.brush, 0, 0, size, size);

                        // Uses the same PsiTherm.ag below 1 test as the Name getter. The gray
                        // OE.postfix text goes into a 30 by 10 box starting at (1, 11), across the
                        // middle of the swatch.
                        if (PsiTherm.ag < 1L)
                        {
                            using (Font font2 = new Font(TF.L(0x74ac), 6f))
                            {
                                RectangleF layoutRectangle = new RectangleF(1f, 11f, 30f, 10f);
                                graphics.DrawString(OE.postfix, font2, Brushes.Gray, layoutRectangle);
                            }
                        }

                        // Tests the raw name field, not the Name property, so a prefix added by
                        // the getter never affects the match. On a match, Nr is drawn in 9 point
                        // black inside a box starting at (1, 6). For example, Nr = 3 draws "3"
                        // near the top-left of the swatch and on top of any postfix text.
                        if (name.IndexOf(TF.L(0x74b7)) >= 0)
                        {
                            using (Font font = new Font(TF.L(0x74ac), 9f))
                            {
                                RectangleF tf2 = new RectangleF(1f, 6f, 30f, 20f);
                                graphics.DrawString(Nr.ToString(), font, Brushes.Black, tf2);
                            }
                        }

                        graphics.Dispose();
                    }
                    return materialPictureBox;
                }

                // With no brush the blank bitmap is released and replaced by the embedded bitmap.
                // Bitmap(Type, string) loads that bitmap as a manifest resource from the assembly
                // that contains PsiTherm.
                materialPictureBox.Dispose();
                materialPictureBox = new Bitmap(typeof(PsiTherm), TF.L(0x73bc));
            }
            catch (Exception e)
            {
                // The failure is only logged, with its stack trace at Debug level, and the caller
                // still gets the embedded fallback bitmap. The half-drawn bitmap is disposed first
                // so that it is not leaked.
                Logging.Log(null, e.StackTrace, LoggingType.Debug);
                if (materialPictureBox != null)
                {
                    materialPictureBox.Dispose();
                }
                materialPictureBox = new Bitmap(typeof(PsiTherm), TF.L(0x73bc));
            }
            return materialPictureBox;
        }


    }

    /// <summary>
    /// A heat source entry with its size, lambda, temperature and three text fields. All setters
    /// accept any value, and the strings start as empty text, not null.
    /// </summary>
    public class HeatSourceItem
    {
        private double width;
        private double height;
        private double lambda;
        private double temperature;
        private string number = "";
        private string name = "";
        private string type = "";

        public HeatSourceItem()
        {
        }

        public string Number
        {
            get
            {
                return this.number;
            }
            set
            {
                this.number = value;
            }
        }

        public string Name
        {
            get
            {
                return this.name;
            }
            set
            {
                this.name = value;
            }
        }

        /// <summary>
        /// Backed by the field named type. ShapeType and the field are the same value under two
        /// names.
        /// </summary>
        public string ShapeType
        {
            get
            {
                return this.type;
            }
            set
            {
                this.type = value;
            }
        }

        public double Width
        {
            get
            {
                return this.width;
            }
            set
            {
                this.width = value;
            }
        }

        public double Height
        {
            get
            {
                return this.height;
            }
            set
            {
                this.height = value;
            }
        }

        public double Lambda
        {
            get
            {
                return this.lambda;
            }
            set
            {
                this.lambda = value;
            }
        }

        public double Temperature
        {
            get
            {
                return this.temperature;
            }
            set
            {
                this.temperature = value;
            }
        }
    }

    /// <summary>
    /// A U-value entry: a length, a U value, an fx factor with a short and a long name, and a
    /// display name and short name. Both name getters apply the same prefix rule as
    /// MaterialItem.Name. InputDataUValue inherits this class, so the rule applies there too.
    /// </summary>
    public class UValueItem
    {
        private double length;
        private double uValue;
        private string name = "";
        private string shortName = "";
        private double fx = 1.0;
        private string fxName = "";
        private string fxLongName = "";

        /// <summary>
        /// The only constructor, and it assigns every field. The arguments are positional and
        /// several share a type, so swapping length and uValue, or fxName and fxLongName, compiles
        /// without error.
        /// </summary>
        public UValueItem(string name, string shortName, double length, double uValue, double fx, string fxName, string fxLongName)
        {
            this.name = name;
            this.shortName = shortName;
            this.length = length;
            this.uValue = uValue;
            this.fx = fx;
            this.fxName = fxName;
            this.fxLongName = fxLongName;
        }

        public double ValueLength
        {
            get
            {
                return this.length;
            }
            set
            {
                this.length = value;
            }
        }

        public double ValueU
        {
            get
            {
                return this.uValue;
            }
            set
            {
                this.uValue = value;
            }
        }

        /// <summary>
        /// Returns OE.prefix plus the TF.L(1) text plus the stored name while PsiTherm.ag is below
        /// 1. Otherwise it returns the stored name as is. Writing a value read from here back
        /// through the setter stores the prefix as part of the name.
        /// </summary>
        public string Name
        {
            get
            {
                if (PsiTherm.ag < 1L)
                {
                    return (OE.prefix + TF.L(1) + this.name);
                }
                return this.name;
            }
            set
            {
                this.name = value;
            }
        }

        /// <summary>
        /// Follows the same rule as Name. The short name and the long name get the same prefix
        /// whenever PsiTherm.ag is below 1.
        /// </summary>
        public string ShortName
        {
            get
            {
                if (PsiTherm.ag < 1L)
                {
                    return (OE.prefix + TF.L(1) + this.shortName);
                }
                return this.shortName;
            }
            set
            {
                this.shortName = value;
            }
        }

        public double Fx
        {
            get
            {
                return this.fx;
            }
            set
            {
                this.fx = value;
            }
        }

        public string FxName
        {
            get
            {
                return this.fxName;
            }
            set
            {
                this.fxName = value;
            }
        }

        public string FxLongName
        {
            get
            {
                return this.fxLongName;
            }
            set
            {
                this.fxLongName = value;
            }
        }
    }

    /// <summary>
    /// A module entry: a number, an attachment flag, three texts and three lengths exposed as
    /// L_mod, L2D_mod and L_x.
    /// </summary>
    public class ModuleItem
    {
        private int nr = -1;
        private double modLen;
        private double modLen2D;
        private double modLenX;
        private string name = "";
        private string description = "";
        private string typeName = "";
        private bool isAttachment;

        /// <summary>
        /// The three doubles come in the order l2d, len, lx and go to L2D_mod, L_mod and L_x in
        /// that order. A call written as (…, len, l2d, lx) compiles and silently swaps the first
        /// two lengths.
        /// </summary>
        public ModuleItem(int nr, bool isAttachment, string name, string description, string typeName, double l2d, double len, double lx)
        {
            this.nr = nr;
            this.isAttachment = isAttachment;
            this.name = name;
            this.description = description;
            this.typeName = typeName;
            this.L2D_mod = l2d;
            this.L_mod = len;
            this.modLenX = lx;
        }

        public int Nr
        {
            get
            {
                return this.nr;
            }
            set
            {
                this.nr = value;
            }
        }

        /// <summary>
        /// Backed by modLen. L2D_mod is backed by modLen2D and L_x by modLenX, so the property
        /// names and the field names do not line up one-to-one by spelling.
        /// </summary>
        public double L_mod
        {
            get
            {
                return this.modLen;
            }
            set
            {
                this.modLen = value;
            }
        }

        public double L2D_mod
        {
            get
            {
                return this.modLen2D;
            }
            set
            {
                this.modLen2D = value;
            }
        }

        public double L_x
        {
            get
            {
                return this.modLenX;
            }
            set
            {
                this.modLenX = value;
            }
        }

        public string Name
        {
            get
            {
                return this.name;
            }
            set
            {
                this.name = value;
            }
        }

        public string Description
        {
            get
            {
                return this.description;
            }
            set
            {
                this.description = value;
            }
        }

        public string TypeName
        {
            get
            {
                return this.typeName;
            }
            set
            {
                this.typeName = value;
            }
        }

        public bool IsAttachment
        {
            get
            {
                return this.isAttachment;
            }
            set
            {
                this.isAttachment = value;
            }
        }
    }

    /// <summary>
    /// One row of the calculation listing: a number, a short name and a formula as text, plus a
    /// numeric value.
    /// </summary>
    public class PsiValueCalcRow
    {
        private string number;
        private string shortName;
        private string formula;
        private double value;

        /// <summary>
        /// All three text columns start as the same TF.L(0x73f3) text and Value starts at 0.0, so a
        /// row nobody has filled in shows the same text in every column.
        /// </summary>
        public PsiValueCalcRow()
        {
            this.Nr = TF.L(0x73f3);
            this.ShortName = TF.L(0x73f3);
            this.Formula = TF.L(0x73f3);
            this.Value = 0.0;
        }

        public string Nr
        {
            get
            {
                return this.number;
            }
            set
            {
                this.number = value;
            }
        }

        public string ShortName
        {
            get
            {
                return this.shortName;
            }
            set
            {
                this.shortName = value;
            }
        }

        public string Formula
        {
            get
            {
                return this.formula;
            }
            set
            {
                this.formula = value;
            }
        }

        public double Value
        {
            get
            {
                return this.value;
            }
            set
            {
                this.value = value;
            }
        }
    }

    /// <summary>
    /// Holds one line of text. The constructor and the setter both accept null.
    /// </summary>
    public class ProtocolText
    {
        private string line = "";

        public ProtocolText(string l)
        {
            this.line = l;
        }

        public string Line
        {
            get
            {
                return this.line;
            }
            set
            {
                this.line = value;
            }
        }
    }

    /// <summary>
    /// A boundary condition that can be serialized: a number, a type text, a heat flow, a length, a
    /// temperature, an Rs value and an adiabatic flag.
    /// </summary>
    [Serializable, NotObfuscate]
    public class BoundaryItem : ISerializable
    {
        /// <summary>
        /// These defaults (number -1, temperature 20.0, Rs 0.13, not adiabatic) apply only to
        /// instances made with the parameterless constructor. The deserializing constructor
        /// overwrites all of them from the stored entries.
        /// </summary>
        private int number = -1;
        private string typ = "";
        private double heatFlow_q;
        private double length;
        private double temp = 20.0;
        private double rs = 0.13;
        private bool isAdiabat;

        public BoundaryItem()
        {
        }

        /// <summary>
        /// Reads six entries that must be present. SerializationInfo.GetValue throws when a key is
        /// missing, so the object fails to load in that case. The order of the reads must stay
        /// consistent with the keys written by GetObjectData, not with their position.
        /// </summary>
        protected BoundaryItem(SerializationInfo info, StreamingContext context)
        {
            this.number = (int)info.GetValue(TF.L(0x74c6), typeof(int));
            this.typ = (string)info.GetValue(TF.L(0x74d3), typeof(string));
            this.heatFlow_q = (double)info.GetValue(TF.L(0x74da), typeof(double));
            this.length = (double)info.GetValue(TF.L(0x74ef), typeof(double));
            this.temp = (double)info.GetValue(TF.L(0x74fc), typeof(double));
            this.rs = (double)info.GetValue(TF.L(0x7505), typeof(double));
            // The adiabatic flag is read on its own in a try block. Data stored without that entry
            // still loads, and isAdiabat keeps its default of false.
            try
            {
                this.isAdiabat = (bool)info.GetValue(TF.L(0x750a), typeof(bool));
            }
            catch
            {
            }
        }

        public int Number
        {
            get
            {
                return this.number;
            }
            set
            {
                this.number = value;
            }
        }

        public string Typ
        {
            get
            {
                return this.typ;
            }
            set
            {
                this.typ = value;
            }
        }

        public double HeatFlow_q
        {
            get
            {
                return this.heatFlow_q;
            }
            set
            {
                this.heatFlow_q = value;
            }
        }

        public double Length
        {
            get
            {
                return this.length;
            }
            set
            {
                this.length = value;
            }
        }

        public double Temperature
        {
            get
            {
                return this.temp;
            }
            set
            {
                this.temp = value;
            }
        }

        public double Rs
        {
            get
            {
                return this.rs;
            }
            set
            {
                this.rs = value;
            }
        }

        public bool IsAdiabat
        {
            get
            {
                return this.isAdiabat;
            }
            set
            {
                this.isAdiabat = value;
            }
        }

        /// <summary>
        /// Writes all seven fields. A field added here also needs a matching read in the
        /// deserializing constructor. The read should sit in a try block if older data without the
        /// entry must still load.
        /// </summary>
        public void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue(TF.L(0x74c6), this.number);
            info.AddValue(TF.L(0x74d3), this.typ);
            info.AddValue(TF.L(0x74da), this.heatFlow_q);
            info.AddValue(TF.L(0x74ef), this.length);
            info.AddValue(TF.L(0x74fc), this.temp);
            info.AddValue(TF.L(0x7505), this.rs);
            info.AddValue(TF.L(0x750a), this.isAdiabat);
        }
    }

    /// <summary>
    /// Serializable result of the psi calculation. It holds the boundary conditions used, heat flow
    /// totals, convergence, a maximum temperature difference and several psi and L2D values.
    /// </summary>
    [Serializable, NotObfuscate]
    public class ResultPsiValuesClass : ISerializable
    {
        private double totalHeatFlowBase;
        private double totalHeatFlowConvergence;
        private double maxDeltaTemperature;
        private double value_L2D;
        private double value_Psi;
        private double value_Psi_rechn_ers;
        private double value_Psi_ref_det;
        private double value_Psi_ref_Ers;
        /// <summary>
        /// Starts as an empty list, so a result made with the parameterless constructor can be
        /// iterated at once. The setter accepts any list, null included.
        /// </summary>
        private BaseList<BoundaryItem> boundaryConditionList = new BaseList<BoundaryItem>();
        /// <summary>
        /// Starts with the TF.L(0x7611) text. ResultFValuesClass starts the same field as empty
        /// text.
        /// </summary>
        private string textKindOfHeatflows = TF.L(0x7611);
        /// <summary>
        /// The convergence starts at 100.0 and value_f_L2D at 1.0. Every other number starts at
        /// 0.0. These values also survive a deserialization that stops early.
        /// </summary>
        private double convergenzInPerCent = 100.0;
        private double value_f_L2D = 1.0;

        public ResultPsiValuesClass()
        {
        }

        /// <summary>
        /// Every read sits in one try block, so the first missing or mismatched entry stops the
        /// loading and all later fields keep their initial values. For example, if the 0x75ea entry
        /// is missing, the boundary list, the text, the two heat flows and the convergence are
        /// loaded. maxDeltaTemperature and the psi values stay 0.0, and Value_f_L2D stays 1.0. No
        /// exception reaches the caller.
        /// </summary>
        protected ResultPsiValuesClass(SerializationInfo info, StreamingContext context)
        {
            try
            {
                this.boundaryConditionList = (BaseList<BoundaryItem>)info.GetValue(TF.L(0x751d), typeof(BaseList<BoundaryItem>));
                this.textKindOfHeatflows = (string)info.GetValue(TF.L(0x7548), typeof(string));
                this.totalHeatFlowBase = (double)info.GetValue(TF.L(0x756f), typeof(double));
                this.totalHeatFlowConvergence = (double)info.GetValue(TF.L(0x7592), typeof(double));
                this.convergenzInPerCent = (double)info.GetValue(TF.L(0x75c3), typeof(double));
                this.maxDeltaTemperature = (double)info.GetValue(TF.L(0x75ea), typeof(double));
                // From here on the values go through the properties instead of the fields. The
                // setters are plain assignments, so the result is the same.
                this.Value_f_L2D = (double)info.GetValue(TF.L(0x6fc0), typeof(double));
                this.Value_L2D = (double)info.GetValue(TF.L(0x6fd7), typeof(double));
                this.Value_Psi = (double)info.GetValue(TF.L(0x6fea), typeof(double));
                this.Value_Psi_rechn_ers = (double)info.GetValue(TF.L(0x6ffd), typeof(double));
                this.Value_Psi_ref_det = (double)info.GetValue(TF.L(0x7024), typeof(double));
                this.Value_Psi_ref_Ers = (double)info.GetValue(TF.L(0x7047), typeof(double));
            }
            catch
            {
            }
        }

        public BaseList<BoundaryItem> BoundaryListPsiValues
        {
            get
            {
                return this.boundaryConditionList;
            }
            set
            {
                this.boundaryConditionList = value;
            }
        }

        public string TextKindOfHeatflows
        {
            get
            {
                return this.textKindOfHeatflows;
            }
            set
            {
                this.textKindOfHeatflows = value;
            }
        }

        public double TotalHeatFlowBase
        {
            get
            {
                return this.totalHeatFlowBase;
            }
            set
            {
                this.totalHeatFlowBase = value;
            }
        }

        public double TotalHeatFlowConvergence
        {
            get
            {
                return this.totalHeatFlowConvergence;
            }
            set
            {
                this.totalHeatFlowConvergence = value;
            }
        }

        public double ConvergenzInPerCent
        {
            get
            {
                return this.convergenzInPerCent;
            }
            set
            {
                this.convergenzInPerCent = value;
            }
        }

        public double MaxDeltaTemperature
        {
            get
            {
                return this.maxDeltaTemperature;
            }
            set
            {
                this.maxDeltaTemperature = value;
            }
        }

        public double Value_f_L2D
        {
            get
            {
                return this.value_f_L2D;
            }
            set
            {
                this.value_f_L2D = value;
            }
        }

        public double Value_L2D
        {
            get
            {
                return this.value_L2D;
            }
            set
            {
                this.value_L2D = value;
            }
        }

        public double Value_Psi
        {
            get
            {
                return this.value_Psi;
            }
            set
            {
                this.value_Psi = value;
            }
        }

        public double Value_Psi_rechn_ers
        {
            get
            {
                return this.value_Psi_rechn_ers;
            }
            set
            {
                this.value_Psi_rechn_ers = value;
            }
        }

        public double Value_Psi_ref_det
        {
            get
            {
                return this.value_Psi_ref_det;
            }
            set
            {
                this.value_Psi_ref_det = value;
            }
        }

        public double Value_Psi_ref_Ers
        {
            get
            {
                return this.value_Psi_ref_Ers;
            }
            set
            {
                this.value_Psi_ref_Ers = value;
            }
        }

        /// <summary>
        /// Writes all twelve entries. The first five keys (list, text, both heat flows,
        /// convergence) are the same as in ResultFValuesClass, and so are their meanings.
        /// </summary>
        public void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue(TF.L(0x751d), this.boundaryConditionList);
            info.AddValue(TF.L(0x7548), this.textKindOfHeatflows);
            info.AddValue(TF.L(0x756f), this.totalHeatFlowBase);
            info.AddValue(TF.L(0x7592), this.totalHeatFlowConvergence);
            info.AddValue(TF.L(0x75c3), this.convergenzInPerCent);
            info.AddValue(TF.L(0x75ea), this.maxDeltaTemperature);
            info.AddValue(TF.L(0x6fc0), this.Value_f_L2D);
            info.AddValue(TF.L(0x6fd7), this.Value_L2D);
            info.AddValue(TF.L(0x6fea), this.Value_Psi);
            info.AddValue(TF.L(0x6ffd), this.Value_Psi_rechn_ers);
            info.AddValue(TF.L(0x7024), this.Value_Psi_ref_det);
            info.AddValue(TF.L(0x7047), this.Value_Psi_ref_Ers);
        }
    }

    /// <summary>
    /// Serializable result of the f-value calculation. It holds the boundary conditions used, heat
    /// flow totals, convergence, minimum inside and outside temperatures, the critical, room and
    /// outside temperatures, f_Rsi with its limit, and four table fields.
    /// </summary>
    [Serializable, NotObfuscate]
    public class ResultFValuesClass : ISerializable
    {
        private double totalHeatFlowBase;
        private double totalHeatFlowConvergence;
        private double minTemperatureInside;
        private double minTemperatureOutside;
        private double criticalTemperature;
        private double roomTemperature;
        private double outsideTemperature;
        private double value_f_Rsi;
        private double value_min_f_Rsi;
        private BaseList<BoundaryItem> boundaryConditionList = new BaseList<BoundaryItem>();
        /// <summary>
        /// Starts as empty text, unlike ResultPsiValuesClass, which starts with a TF.L text.
        /// </summary>
        private string textKindOfHeatflows = "";
        private double convergenzInPerCent = 100.0;

        /// <summary>
        /// Sets the three table strings to empty text, because auto-properties would otherwise
        /// start as null. The deserializing constructor does not do this.
        /// </summary>
        public ResultFValuesClass()
        {
            this.Str_Tab1Corr = string.Empty;
            this.Str_Tab1Place = string.Empty;
            this.Str_Tab1Mate = string.Empty;
            this.Value_Tab1 = 0.0;
        }

        /// <summary>
        /// The first eleven entries are read with no try block. If one is missing the exception
        /// leaves the constructor, and the object is not created.
        /// </summary>
        protected ResultFValuesClass(SerializationInfo info, StreamingContext context)
        {
            this.boundaryConditionList = (BaseList<BoundaryItem>)info.GetValue(TF.L(0x751d), typeof(BaseList<BoundaryItem>));
            this.textKindOfHeatflows = (string)info.GetValue(TF.L(0x7548), typeof(string));
            this.totalHeatFlowBase = (double)info.GetValue(TF.L(0x756f), typeof(double));
            this.totalHeatFlowConvergence = (double)info.GetValue(TF.L(0x7592), typeof(double));
            this.convergenzInPerCent = (double)info.GetValue(TF.L(0x75c3), typeof(double));
            this.minTemperatureInside = (double)info.GetValue(TF.L(0x766e), typeof(double));
            this.minTemperatureOutside = (double)info.GetValue(TF.L(0x7697), typeof(double));
            this.criticalTemperature = (double)info.GetValue(TF.L(0x76c2), typeof(double));
            this.roomTemperature = (double)info.GetValue(TF.L(0x76e9), typeof(double));
            this.outsideTemperature = (double)info.GetValue(TF.L(0x7708), typeof(double));
            this.value_f_Rsi = (double)info.GetValue(TF.L(0x772d), typeof(double));
            // Data stored without the limit entry loads with value_min_f_Rsi set to 0.7.
            try
            {
                this.value_min_f_Rsi = (double)info.GetValue(TF.L(0x7744), typeof(double));
            }
            catch
            {
                this.value_min_f_Rsi = 0.7;
            }
            // The four table entries are optional as a group. Reading stops at the first missing
            // one, and the fields after it keep their defaults: null for the strings and 0.0 for
            // Value_Tab1. For example, if only the 0x6f22 entry is missing, Str_Tab1Corr is
            // loaded, Str_Tab1Place and Str_Tab1Mate stay null, and Value_Tab1 stays 0.0.
            try
            {
                this.Str_Tab1Corr = (string)info.GetValue(TF.L(0x6ef0), typeof(string));
                this.Str_Tab1Place = (string)info.GetValue(TF.L(0x6f22), typeof(string));
                this.Str_Tab1Mate = (string)info.GetValue(TF.L(0x6f09), typeof(string));
                this.Value_Tab1 = (double)info.GetValue(TF.L(0x6edb), typeof(double));
            }
            catch
            {
            }
        }

        public BaseList<BoundaryItem> BoundaryListFValues
        {
            get
            {
                return this.boundaryConditionList;
            }
            set
            {
                this.boundaryConditionList = value;
            }
        }

        public string TextKindOfHeatflows
        {
            get
            {
                return this.textKindOfHeatflows;
            }
            set
            {
                this.textKindOfHeatflows = value;
            }
        }

        public double TotalHeatFlowBase
        {
            get
            {
                return this.totalHeatFlowBase;
            }
            set
            {
                this.totalHeatFlowBase = value;
            }
        }

        public double TotalHeatFlowConvergence
        {
            get
            {
                return this.totalHeatFlowConvergence;
            }
            set
            {
                this.totalHeatFlowConvergence = value;
            }
        }

        public double ConvergenzInPerCent
        {
            get
            {
                return this.convergenzInPerCent;
            }
            set
            {
                this.convergenzInPerCent = value;
            }
        }

        public double MinTemperatureInside
        {
            get
            {
                return this.minTemperatureInside;
            }
            set
            {
                this.minTemperatureInside = value;
            }
        }

        public double MinTemperatureOutside
        {
            get
            {
                return this.minTemperatureOutside;
            }
            set
            {
                this.minTemperatureOutside = value;
            }
        }

        public double CriticalTemperature
        {
            get
            {
                return this.criticalTemperature;
            }
            set
            {
                this.criticalTemperature = value;
            }
        }

        public double RoomTemperature
        {
            get
            {
                return this.roomTemperature;
            }
            set
            {
                this.roomTemperature = value;
            }
        }

        public double OutsideTemperature
        {
            get
            {
                return this.outsideTemperature;
            }
            set
            {
                this.outsideTemperature = value;
            }
        }

        public double Value_f_Rsi
        {
            get
            {
                return this.value_f_Rsi;
            }
            set
            {
                this.value_f_Rsi = value;
            }
        }

        public double Value_min_f_Rsi
        {
            get
            {
                return this.value_min_f_Rsi;
            }
            set
            {
                this.value_min_f_Rsi = value;
            }
        }

        /// <summary>
        /// These four auto-properties have no backing field declared here. The deserializing
        /// constructor only sets them when their entries exist.
        /// </summary>
        public string Str_Tab1Corr { get; set; }

        public string Str_Tab1Place { get; set; }

        public string Str_Tab1Mate { get; set; }

        public double Value_Tab1 { get; set; }

        /// <summary>
        /// Writes all sixteen entries, including the limit and the four table fields. Data written
        /// here therefore loads with every optional block filled in.
        /// </summary>
        public void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue(TF.L(0x751d), this.boundaryConditionList);
            info.AddValue(TF.L(0x7548), this.textKindOfHeatflows);
            info.AddValue(TF.L(0x756f), this.totalHeatFlowBase);
            info.AddValue(TF.L(0x7592), this.totalHeatFlowConvergence);
            info.AddValue(TF.L(0x75c3), this.convergenzInPerCent);
            info.AddValue(TF.L(0x766e), this.minTemperatureInside);
            info.AddValue(TF.L(0x7697), this.minTemperatureOutside);
            info.AddValue(TF.L(0x76c2), this.criticalTemperature);
            info.AddValue(TF.L(0x76e9), this.roomTemperature);
            info.AddValue(TF.L(0x7708), this.outsideTemperature);
            info.AddValue(TF.L(0x772d), this.value_f_Rsi);
            info.AddValue(TF.L(0x7744), this.value_min_f_Rsi);
            info.AddValue(TF.L(0x6ef0), this.Str_Tab1Corr);
            info.AddValue(TF.L(0x6f22), this.Str_Tab1Place);
            info.AddValue(TF.L(0x6f09), this.Str_Tab1Mate);
            info.AddValue(TF.L(0x6edb), this.Value_Tab1);
        }
    }

    /// <summary>
    /// A named, numbered point with x and y coordinates. The input-data classes below use it to
    /// list area and boundary outlines.
    /// </summary>
    public class GeometryCoordinate
    {
        private string name = "";
        private int number = -1;
        private double xCoord;
        private double yCoord;

        public GeometryCoordinate(string name, int number, double x, double y)
        {
            this.name = name;
            this.number = number;
            this.xCoord = x;
            this.yCoord = y;
        }

        public string Name
        {
            get
            {
                return this.name;
            }
            set
            {
                this.name = value;
            }
        }

        public int Number
        {
            get
            {
                return this.number;
            }
            set
            {
                this.number = value;
            }
        }

        public double XCoord
        {
            get
            {
                return this.xCoord;
            }
            set
            {
                this.xCoord = value;
            }
        }

        public double YCoord
        {
            get
            {
                return this.yCoord;
            }
            set
            {
                this.yCoord = value;
            }
        }
    }

    /// <summary>
    /// A material area of the input data. Like MaterialItem it has names, lambdas, a brush and a
    /// picture slot, and it adds a short name and a list of outline points. It has no Nr.
    /// </summary>
    public class InputDataMaterialArea
    {
        private string shortName = "";
        private string name = "";
        private double lambda;
        private double lambdaY;
        private Bitmap pictureMaterial;
        private System.Drawing.Brush brush;
        /// <summary>
        /// Starts as an empty list, one per instance. The setter replaces the whole list, and any
        /// caller may also add to the list it reads.
        /// </summary>
        private BaseList<GeometryCoordinate> inputDataMaterialAreaGeometryList = new BaseList<GeometryCoordinate>();

        public InputDataMaterialArea(string shortName, string name, double lambda, double lambdaY, System.Drawing.Brush brush)
        {
            this.shortName = shortName;
            this.name = name;
            this.lambda = lambda;
            this.lambdaY = lambdaY;
            this.brush = brush;
        }

        /// <summary>
        /// Both name getters return OE.prefix plus the TF.L(1) text plus the stored value while
        /// PsiTherm.ag is below 1. The setters store the raw value.
        /// </summary>
        public string ShortName
        {
            get
            {
                if (PsiTherm.ag < 1L)
                {
                    return (OE.prefix + TF.L(1) + this.shortName);
                }
                return this.shortName;
            }
            set
            {
                this.shortName = value;
            }
        }

        public string Name
        {
            get
            {
                if (PsiTherm.ag < 1L)
                {
                    return (OE.prefix + TF.L(1) + this.name);
                }
                return this.name;
            }
            set
            {
                this.name = value;
            }
        }

        public double Lambda
        {
            get
            {
                return this.lambda;
            }
            set
            {
                this.lambda = value;
            }
        }

        public double LambdaY
        {
            get
            {
                return this.lambdaY;
            }
            set
            {
                this.lambdaY = value;
            }
        }

        public Bitmap PictureMaterial
        {
            get
            {
                return this.pictureMaterial;
            }
            set
            {
                this.pictureMaterial = value;
            }
        }

        public BaseList<GeometryCoordinate> InputData_AreaGeometryList
        {
            get
            {
                return this.inputDataMaterialAreaGeometryList;
            }
            set
            {
                this.inputDataMaterialAreaGeometryList = value;
            }
        }

        public System.Drawing.Brush GetBrush()
        {
            return this.brush;
        }

        /// <summary>
        /// Works the same way as MaterialItem.CreateMaterialPicture: a new 32 by 32 bitmap owned by
        /// the caller, with the embedded fallback when there is no brush or an error. The only
        /// difference is that it never draws a number on the swatch.
        /// </summary>
        public Bitmap CreateMaterialPicture()
        {
            Bitmap materialPictureBox = null;
            try
            {
                int size = 0x20;
                materialPictureBox = new Bitmap(size, size);
                materialPictureBox.MakeTransparent(Color.White);

                if (this.brush != null)
                {
                    using (Graphics graphics = Graphics.FromImage(materialPictureBox))
                    {
                        graphics.FillRectangle(this.brush, 0, 0, size, size);

                        // The gray OE.postfix text is drawn here only while PsiTherm.ag is below
                        // 1.
                        if (PsiTherm.ag < 1L)
                        {
                            using (Font font2 = new Font(TF.L(0x74ac), 6f))
                            {
                                RectangleF tf2 = new RectangleF(1f, 11f, 30f, 10f);
                                graphics.DrawString(OE.postfix, font2, Brushes.Gray, tf2);
                            }
                        }

                        graphics.Dispose();
                    }
                    return materialPictureBox;
                }

                // With no brush the blank bitmap is released and the embedded bitmap named by
                // TF.L(0x73bc) is returned instead.
                materialPictureBox.Dispose();
                materialPictureBox = new Bitmap(typeof(PsiTherm), TF.L(0x73bc));
            }
            catch (Exception e)
            {
                // The error is only logged at Debug level, and the caller gets the embedded bitmap
                // instead of an exception.
                Logging.Log(null, e.StackTrace, LoggingType.Debug);
                if (materialPictureBox != null)
                {
                    materialPictureBox.Dispose();
                }
                materialPictureBox = new Bitmap(typeof(PsiTherm), TF.L(0x73bc));
            }
            return materialPictureBox;
        }


    }

    /// <summary>
    /// A boundary of the input data: names, a length, temperatures, Rs values, an adiabatic flag,
    /// an inside flag, a colour for drawing, a number, a type, a heat flow and the boundary's
    /// outline points.
    /// </summary>
    public class InputDataBoundary
    {
        private double length;
        /// <summary>
        /// Temperature and Rs each have three separate fields: the general one, one for psi only
        /// and one for FRSI only. All temperatures start at 20.0 and all Rs values at 0.13. Setting
        /// one of them leaves the other two unchanged, so a caller must set each one it needs.
        /// </summary>
        private double temperature = 20.0;
        private double temperature_only_for_psi = 20.0;
        private double temperature_only_for_FRSI = 20.0;
        private double rs = 0.13;
        private double rsOnlyForPsi = 0.13;
        private double rsOnlyForFRSI = 0.13;
        private string shortName = "";
        private string name = "";
        private bool isAdiabat;
        private bool isInside;
        /// <summary>
        /// Defaults to black until a caller assigns another colour.
        /// </summary>
        private System.Drawing.Color boundaryColor = Color.Black;
        /// <summary>
        /// The number starts at -1 and the type as empty text, the same defaults as a new
        /// BoundaryItem.
        /// </summary>
        private int number = -1;
        private string typ = "";
        private double heatFlow;
        private BaseList<GeometryCoordinate> inputDataBoundaryGeometryList = new BaseList<GeometryCoordinate>();

        public InputDataBoundary()
        {
        }

        public string ShortName
        {
            get
            {
                return this.shortName;
            }
            set
            {
                this.shortName = value;
            }
        }

        public string Name
        {
            get
            {
                return this.name;
            }
            set
            {
                this.name = value;
            }
        }

        public double Length
        {
            get
            {
                return this.length;
            }
            set
            {
                this.length = value;
            }
        }

        public double Temperature
        {
            get
            {
                return this.temperature;
            }
            set
            {
                this.temperature = value;
            }
        }

        public double TemperatureOnlyForPsi
        {
            get
            {
                return this.temperature_only_for_psi;
            }
            set
            {
                this.temperature_only_for_psi = value;
            }
        }

        public double TemperatureOnlyForFRSI
        {
            get
            {
                return this.temperature_only_for_FRSI;
            }
            set
            {
                this.temperature_only_for_FRSI = value;
            }
        }

        public double Rs
        {
            get
            {
                return this.rs;
            }
            set
            {
                this.rs = value;
            }
        }

        public double RsOnlyForPsi
        {
            get
            {
                return this.rsOnlyForPsi;
            }
            set
            {
                this.rsOnlyForPsi = value;
            }
        }

        public double RsOnlyForFRSI
        {
            get
            {
                return this.rsOnlyForFRSI;
            }
            set
            {
                this.rsOnlyForFRSI = value;
            }
        }

        public bool IsAdiabat
        {
            get
            {
                return this.isAdiabat;
            }
            set
            {
                this.isAdiabat = value;
            }
        }

        public bool IsInside
        {
            get
            {
                return this.isInside;
            }
            set
            {
                this.isInside = value;
            }
        }

        public System.Drawing.Color BoundaryColor
        {
            get
            {
                return this.boundaryColor;
            }
            set
            {
                this.boundaryColor = value;
            }
        }

        public int Number
        {
            get
            {
                return this.number;
            }
            set
            {
                this.number = value;
            }
        }

        public string Typ
        {
            get
            {
                return this.typ;
            }
            set
            {
                this.typ = value;
            }
        }

        public double HeatFlow
        {
            get
            {
                return this.heatFlow;
            }
            set
            {
                this.heatFlow = value;
            }
        }

        /// <summary>
        /// Starts as an empty list for each instance. The setter replaces it as a whole.
        /// </summary>
        public BaseList<GeometryCoordinate> InputData_BoundaryGeometryList
        {
            get
            {
                return this.inputDataBoundaryGeometryList;
            }
            set
            {
                this.inputDataBoundaryGeometryList = value;
            }
        }
    }

    /// <summary>
    /// A position along with a direction value, all three fixed by the constructor and changeable
    /// later through the setters.
    /// </summary>
    public class GeometryUValuePosition
    {
        private double xPos;
        private double yPos;
        private double direction;

        public GeometryUValuePosition(double xPos, double yPos, double direction)
        {
            this.xPos = xPos;
            this.yPos = yPos;
            this.direction = direction;
        }

        public double XPos
        {
            get
            {
                return this.xPos;
            }
            set
            {
                this.xPos = value;
            }
        }

        public double YPos
        {
            get
            {
                return this.yPos;
            }
            set
            {
                this.yPos = value;
            }
        }

        public double Direction
        {
            get
            {
                return this.direction;
            }
            set
            {
                this.direction = value;
            }
        }
    }

    /// <summary>
    /// Extends UValueItem with a list of positions. Name and ShortName keep the base class prefix
    /// behaviour.
    /// </summary>
    public class InputDataUValue : UValueItem
    {
        private BaseList<GeometryUValuePosition> inputDataUValueGeometryList = new BaseList<GeometryUValuePosition>();

        /// <summary>
        /// Passes every argument through to UValueItem unchanged. The position list starts empty.
        /// </summary>
        public InputDataUValue(string name, string shortName, double length, double uValue, double fx, string fxName, string fxLongName)
            : base(name, shortName, length, uValue, fx, fxName, fxLongName)
        {
        }

        public BaseList<GeometryUValuePosition> InputData_UValueGeometryList
        {
            get
            {
                return this.inputDataUValueGeometryList;
            }
            set
            {
                this.inputDataUValueGeometryList = value;
            }
        }
    }

    /// <summary>
    /// Three independent output switches that all start as true, plus the read-only Enterprise
    /// check.
    /// </summary>
    public class PrintoutSettings
    {
        private bool printWithDataSheet = true;
        private bool printWithInputData = true;
        private bool printWithCalcProtocol = true;

        public PrintoutSettings()
        {
        }

        public bool PrintWithDataSheet
        {
            get
            {
                return this.printWithDataSheet;
            }
            set
            {
                this.printWithDataSheet = value;
            }
        }

        public bool PrintWithInputData
        {
            get
            {
                return this.printWithInputData;
            }
            set
            {
                this.printWithInputData = value;
            }
        }

        public bool PrintWithCalcProtocol
        {
            get
            {
                return this.printWithCalcProtocol;
            }
            set
            {
                this.printWithCalcProtocol = value;
            }
        }

        /// <summary>
        /// Read-only and not stored. It is true only when PsiTherm.ag is exactly 5, so it
        /// follows the current mode at the moment of reading.
        /// </summary>
        public bool Enterprise
        {
            get
            {
                return (PsiTherm.ag == 5L);
            }
        }
    }
}
