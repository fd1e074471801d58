namespace Brivelin.PlugIns.PsiTherm3D.Printout {
    using System;
    using System.Runtime.Serialization;

    using A;
    using NineRays.Obfuscator;
    using Brivelin.PrilaZo;
    using Brivelin.PrilaZo.Collections;

    /// <summary>
    /// Serializable class that contains all values after a psi-value and U-value calculation.
    /// A chi value calculation contains Phi- and U-Values.
    /// </summary>
    [Serializable()]
    [NotObfuscate()]
    public class ResultPsi3DValuesClass : ISerializable {
        
        // all boundary conditions
        private BaseList<Boundary3DItem> boundaryConditionList = new BaseList<Boundary3DItem>();
        
        // Text of Results (Psi)
        private string textKindOfHeatflows = CLL.L(25464);
        
        /// <summary>
        /// Heat flow without 3D.
        /// </summary>
        private double totalHeatFlowBase;
        
        /// <summary>
        /// Total heat flow from inside.
        /// </summary>
        private double totalHeatFlowFromInside;
        
        /// <summary>
        /// Maximum temperature difference. 
        /// </summary>
        private double maxDeltaTemperature;
        
        /// <summary>
        /// Heat transfer coefficient of the 3D system.
        /// </summary>
        private double chiValue = -999d;
        
        /// <summary>
        /// Sum(Ui * Ai) of the 3D-system.
        /// </summary>
        private double sumUxAxF = -999d;
        
        /// <summary>
        /// Sum(Psi*l) of the 3D-system.
        /// </summary>
        private double sumPSIxLxF = -999d;

        /// <summary>
        /// Constructor for ResultPsi3DValues
        /// </summary>
        public ResultPsi3DValuesClass() {
        }
        
        /// <summary>
        /// Deserialize
        /// </summary>
        protected ResultPsi3DValuesClass(SerializationInfo info, StreamingContext context) {
            // Loading stops at the first missing key and is silently ignored. Fields read after
            // that point keep their constructor defaults, e.g. -999 for the chi value.
            try {
                this.boundaryConditionList = ((BaseList<Boundary3DItem>)(info.GetValue("PC_BoundaryConditionList", typeof(BaseList<Boundary3DItem>))));
                this.textKindOfHeatflows = ((string)(info.GetValue("PC_TextKindOfHeatflows", typeof(string))));

                this.totalHeatFlowBase = ((double)(info.GetValue("PC_TotalHeatFlowBase", typeof(double))));
                this.totalHeatFlowFromInside = ((double)(info.GetValue("PC_TotalHeatFlowFromInside", typeof(double))));

                this.maxDeltaTemperature = ((double)(info.GetValue("PC_MaxDeltaTemperature", typeof(double))));

                this.chiValue = ((double)(info.GetValue("PC_ChiValueL3D", typeof(double))));
                this.sumUxAxF = ((double)(info.GetValue("PC_SumUxAxF", typeof(double))));
                this.sumPSIxLxF = ((double)(info.GetValue("PC_SumPSIxLxF", typeof(double))));
            }
            catch {

            }
        }

		/// <summary>
		/// Collection of Boundary3DItem
		/// </summary>
        public BaseList<Boundary3DItem> BoundaryListPsiValues {
            get {
                return this.boundaryConditionList;
            }
            set {
                this.boundaryConditionList = value;
            }
        }

		/// <summary>
		/// Text of Results (Psi)
		/// </summary>
        public string TextKindOfHeatflows {
            get {
                return this.textKindOfHeatflows;
            }
            set {
                this.textKindOfHeatflows = value;
            }
        }

		/// <summary>
		/// Heat flow without 3D
		/// </summary>
        public double TotalHeatFlowBase {
            get {
                return this.totalHeatFlowBase;
            }
            set {
                this.totalHeatFlowBase = value;
            }
        }

		/// <summary>
		/// Total heat flow from inside
		/// </summary>
        public double TotalHeatFlowFromInside {
            get {
                return this.totalHeatFlowFromInside;
            }
            set {
                this.totalHeatFlowFromInside = value;
            }
        }

		/// <summary>
		/// Maximum temperature difference
		/// </summary>
        public double MaxDeltaTemperature {
            get {
                return this.maxDeltaTemperature;
            }
            set {
                this.maxDeltaTemperature = value;
            }
        }

		/// <summary>
		/// Heat transfer coefficient of the 3D system
		/// </summary>
        public double L3D {
            get {
                // -999 is also the result when the temperature difference is below 1E-6; this is
                // the same marker used for unset values. Example: a 12 W flow over a 25 K
                // difference gives 0.48.
                if(Math.Abs(this.maxDeltaTemperature) < 1E-06) {
                    return -999;
                }
                return (this.totalHeatFlowFromInside / this.maxDeltaTemperature);
            }
        }

		/// <summary>
		/// Chi-value
		/// </summary>
        public double ChiValue {
            get {
                return this.chiValue;
            }
            set {
                this.chiValue = value;
            }
        }

		/// <summary>
		/// SumUxAxF of the 3D system
		/// </summary>
        public double SumUxAxF {
            get {
                return this.sumUxAxF;
            }
            set {
                this.sumUxAxF = value;
            }
        }

		/// <summary>
		/// \Sum( PsixL)
		/// </summary>
        public double SumPSIxLxF {
            get {
                return this.sumPSIxLxF;
            }
            set {
                this.sumPSIxLxF = value;
            }
        }

        /// <summary>
        /// Serialize
        /// </summary>
        public void GetObjectData(SerializationInfo info, StreamingContext context) {

            // The boundary list is serialized with its items, which store no pictures.
            info.AddValue("PC_BoundaryConditionList", this.boundaryConditionList);
            info.AddValue("PC_TextKindOfHeatflows", this.textKindOfHeatflows);

            info.AddValue("PC_TotalHeatFlowBase", this.totalHeatFlowBase);
            info.AddValue("PC_TotalHeatFlowFromInside", this.totalHeatFlowFromInside);

            info.AddValue("PC_MaxDeltaTemperature", this.maxDeltaTemperature);

            info.AddValue("PC_ChiValueL3D", this.chiValue);
            info.AddValue("PC_SumUxAxF", this.sumUxAxF);
            info.AddValue("PC_SumPSIxLxF", this.sumPSIxLxF);
        }

        /// <summary>
        /// Delete all pictures in the list.
        /// </summary>
        internal void DeletePictures() {
            // Releases the bitmaps and clears the references so new pictures can be assigned.
            // Items without a picture are skipped.
            foreach(Boundary3DItem item in this.boundaryConditionList) {
                Boundary3DItem bcItem = item;
                if(bcItem.PictureBoundary3D != null) {
                    bcItem.PictureBoundary3D.Dispose();
                    bcItem.PictureBoundary3D = null;
                }
            }
        }

        /// <summary>
        /// Checks the printed results: in a steady state the heat flowing in through the boundaries
        /// leaves through the others, so the flows of all boundaries sum to about zero. A balance
        /// off by more than 1 % of the inflow is logged as a warning.
        /// </summary>
        internal void CheckResultsForPrintoutStatistics() {
            double inflow = 0.0;
            double outflow = 0.0;
            foreach(Boundary3DItem item in this.boundaryConditionList) {
                if(item.HeatFlow_q > 0.0)
                    inflow += item.HeatFlow_q;
                else
                    outflow -= item.HeatFlow_q;
            }
            if(Math.Abs(inflow - outflow) > 0.01 * Math.Max(inflow, outflow))
                Logging.Log(this, string.Format("heat flow balance: in {0}, out {1}", inflow, outflow), LoggingType.Warning);
        }
    }
}
