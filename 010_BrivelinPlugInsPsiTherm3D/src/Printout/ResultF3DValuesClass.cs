namespace Brivelin.PlugIns.PsiTherm3D.Printout {
    using System;
    using System.Runtime.Serialization;

    using NineRays.Obfuscator;
    using Brivelin.PrilaZo;
    using Brivelin.PrilaZo.Collections;

    /// <summary>
    /// Serializable class that contains all values after a f-value calculation.
    /// </summary>
    [Serializable()]
    [NotObfuscate()]
    public class ResultF3DValuesClass : ISerializable {
        
        // all boundary conditions
        private BaseList<Boundary3DItem> boundaryConditionList = new BaseList<Boundary3DItem>();
        
        // Text of Results (Psi)
        private string textKindOfHeatflows = "";
        
        /// <summary>
        /// Heat flow without 3D.
        /// </summary>
        private double totalHeatFlowBase;
        
        /// <summary>
        /// Minimum temperature of the inside air temperature area
        /// </summary>
        private double minTemperatureInside;
        /// <summary>
        /// Minimum temperature of the outside air temperature area
        /// </summary>
        private double minTemperatureOutside;
        /// <summary>
        /// These values are only stored and returned; nothing in this class derives them.
        /// </summary>
        private double criticalTemperature;
        private double roomTemperature;
        private double outsideTemperature;
        private double value_f_Rsi;

        /// <summary>
        /// Constructor for ResultF3DValues
        /// </summary>
        public ResultF3DValuesClass() {
        }
        
        /// <summary>
        /// Deserialize
        /// </summary>
        protected ResultF3DValuesClass(SerializationInfo info, StreamingContext context) {
            // There is no try block here, so a missing key makes loading throw. The keys share the
            // PC_ names used by ResultPsi3DValuesClass.
            this.boundaryConditionList = ((BaseList<Boundary3DItem>)(info.GetValue("PC_BoundaryConditionList", typeof(BaseList<Boundary3DItem>))));
            this.textKindOfHeatflows = ((string)(info.GetValue("PC_TextKindOfHeatflows", typeof(string))));

            this.totalHeatFlowBase = ((double)(info.GetValue("PC_TotalHeatFlowBase", typeof(double))));

            this.minTemperatureInside = ((double)(info.GetValue("PC_MinTemperatureInside", typeof(double))));
            this.minTemperatureOutside = ((double)(info.GetValue("PC_MinTemperatureOutside", typeof(double))));

            this.criticalTemperature = ((double)(info.GetValue("PC_CriticalTemperature", typeof(double))));
            this.roomTemperature = ((double)(info.GetValue("PC_RoomTemperature", typeof(double))));
            this.outsideTemperature = ((double)(info.GetValue("PC_OutsideTemperature", typeof(double))));
            this.value_f_Rsi = ((double)(info.GetValue("PC_value_f_Rsi", typeof(double))));
        }

		/// <summary>
		/// Collection of Boundary3DItem
		/// </summary>
        public BaseList<Boundary3DItem> BoundaryListFValues {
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
		/// Minimum temperature of the inside air temperature area
		/// </summary>
        public double MinTemperatureInside {
            get {
                return this.minTemperatureInside;
            }
            set {
                this.minTemperatureInside = value;
            }
        }

		/// <summary>
		/// Minimum temperature of the outside air temperature area
		/// </summary>
        public double MinTemperatureOutside {
            get {
                return this.minTemperatureOutside;
            }
            set {
                this.minTemperatureOutside = value;
            }
        }

		/// <summary>
		/// Critical surface temperature
		/// </summary>
        public double CriticalTemperature {
            get {
                return this.criticalTemperature;
            }
            set {
                this.criticalTemperature = value;
            }
        }

		/// <summary>
		/// Room temperature
		/// </summary>
        public double RoomTemperature {
            get {
                return this.roomTemperature;
            }
            set {
                this.roomTemperature = value;
            }
        }

		/// <summary>
		/// Outside temperature
		/// </summary>
        public double OutsideTemperature {
            get {
                return this.outsideTemperature;
            }
            set {
                this.outsideTemperature = value;
            }
        }

		/// <summary>
		/// value_f_Rsi
		/// </summary>
        public double Value_f_Rsi {
            get {
                return this.value_f_Rsi;
            }
            set {
                this.value_f_Rsi = value;
            }
        }

        /// <summary>
        /// Serialize
        /// </summary>
        public void GetObjectData(SerializationInfo info, StreamingContext context) {
            // Keys must stay in step with the deserializing constructor; renaming one breaks
            // stored files.
            info.AddValue("PC_BoundaryConditionList", this.boundaryConditionList);
            info.AddValue("PC_TextKindOfHeatflows", this.textKindOfHeatflows);

            info.AddValue("PC_TotalHeatFlowBase", this.totalHeatFlowBase);

            info.AddValue("PC_MinTemperatureInside", this.minTemperatureInside);
            info.AddValue("PC_MinTemperatureOutside", this.minTemperatureOutside);

            info.AddValue("PC_CriticalTemperature", this.criticalTemperature);
            info.AddValue("PC_RoomTemperature", this.roomTemperature);
            info.AddValue("PC_OutsideTemperature", this.outsideTemperature);
            info.AddValue("PC_value_f_Rsi", this.value_f_Rsi);
        }
    }
}
