namespace Brivelin.PlugIns.PsiTherm3D.Printout {
    using System;
    using System.Runtime.Serialization;
    using NineRays.Obfuscator;
    using System.Drawing;
    
    
    /// <summary>
    /// Serializable class that contains all boundary conditions to a 3D psi-value calculation
    /// </summary>
    [Serializable()]
    [NotObfuscate()]
    public class Boundary3DItem : ISerializable {
        
        // members
        private double heatFlow_q;
        private double value_Bz_Area_m2;
        private bool Bz_isAdiabat;
        private System.Drawing.Bitmap bz3Dp;

        /// <summary>
        /// -1 marks an item that has no number yet.
        /// </summary>
        private int number = -1;
        private string typ = "";

        /// <summary>
        /// Temperature of the boundary
        /// </summary>
        private double value_Bz_Temperature_Air_C = 20.0;

        /// <summary>
        /// Thermal resistance of the boundary
        /// </summary>
        private double rs = 0.13;

        /// <summary>
        /// Constructor for Boundary3DItem
        /// </summary>
        public Boundary3DItem() {
        }

        /// <summary>
        /// Serialization
        /// </summary>
        protected Boundary3DItem(SerializationInfo info, StreamingContext context) {
            // These keys must match GetObjectData. Renaming one would stop stored files from
            // loading. The picture is not stored, so it is null after loading.
            this.number = ((int)(info.GetValue("Number_Bz", typeof(int))));
            this.typ = ((string)(info.GetValue("Typ", typeof(string))));
            this.heatFlow_q = ((double)(info.GetValue("Bz_HeatFlow_Q", typeof(double))));
            this.value_Bz_Area_m2 = ((double)(info.GetValue("Bz_Area_m2", typeof(double))));
            this.value_Bz_Temperature_Air_C = ((double)(info.GetValue("Bz_Temperature_Air_C", typeof(double))));
            this.rs = ((double)(info.GetValue("Bz_RsConst_Rs", typeof(double))));
            this.Bz_isAdiabat = ((bool)(info.GetValue("Bz_isAdiabat", typeof(bool))));
        }

		/// <summary>
		/// Number
		/// </summary>
        public int Number {
            get {
                return this.number;
            }
            set {
                this.number = value;
            }
        }

		/// <summary>
		/// Type keyword of the boundary condition
		/// </summary>
        public string Typ {
            get {
                return this.typ;
            }
            set {
                this.typ = value;
            }
        }

		/// <summary>
		/// Heat flow to the Boundary condition
		/// </summary>
        public double HeatFlow_q {
            get {
                return this.heatFlow_q;
            }
            set {
                this.heatFlow_q = value;
            }
        }

		/// <summary>
		/// Area of the boundary condition
		/// </summary>
        public double Area {
            get {
                return this.value_Bz_Area_m2;
            }
            set {
                this.value_Bz_Area_m2 = value;
            }
        }

		/// <summary>
		/// Temperature of the boundary.
		/// </summary>
        public double Temperature {
            get {
                return this.value_Bz_Temperature_Air_C;
            }
            set {
                this.value_Bz_Temperature_Air_C = value;
            }
        }

		/// <summary>
		/// Thermal resistance of the boundary
		/// </summary>
        public double Rs {
            get {
                return this.rs;
            }
            set {
                this.rs = value;
            }
        }

		/// <summary>
		/// true, if the boundary condition is adiabat
		/// </summary>
        public bool IsAdiabat {
            get {
                return this.Bz_isAdiabat;
            }
            set {
                this.Bz_isAdiabat = value;
            }
        }

		/// <summary>
		/// Image of the boundary
		/// </summary>
        public System.Drawing.Bitmap PictureBoundary3D {
            get {
                return this.bz3Dp;
            }
            set {
                this.bz3Dp = value;
            }
        }

        /// <summary>
        /// Serialization
        /// </summary>
        public void GetObjectData(SerializationInfo info, StreamingContext context) {
            // Every field except the picture is written; pictures are rebuilt for each printout.
            info.AddValue("Number_Bz", this.number);
            info.AddValue("Typ", this.typ);

            info.AddValue("Bz_HeatFlow_Q", this.heatFlow_q);

            info.AddValue("Bz_Area_m2", this.value_Bz_Area_m2);
            info.AddValue("Bz_Temperature_Air_C", this.value_Bz_Temperature_Air_C);
            info.AddValue("Bz_RsConst_Rs", this.rs);

            info.AddValue("Bz_isAdiabat", this.Bz_isAdiabat);
        }
    }
}
