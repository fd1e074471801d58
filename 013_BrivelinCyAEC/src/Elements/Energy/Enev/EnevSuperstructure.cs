using System;
using System.Collections.Generic;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;

namespace Brivelin.CyAEC.Elements.Energy.Enev
{
		/// <summary>
		/// building element construction made of layer sections, with surface resistances and u-Value
		/// </summary>
		[Serializable()]
		public class EnevSuperstructure : EnevBaseObject, IEnevSuperstructure, ICloneable, System.Runtime.Serialization.ISerializable
		{
			private int DataVersion;

			#region Construction and Clone
			public EnevSuperstructure()
			{

			}
			/// <summary>
			/// copy constructor
			/// </summary>
			/// <param name="source"></param>
			public EnevSuperstructure(EnevSuperstructure source)
					: base(source)
			{
					source.CopyValuesTo(this);
			}
			/// <summary>
			/// deserilization constructor
			/// </summary>
			/// <param name="info"></param>
			/// <param name="context"></param>
			protected EnevSuperstructure(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
			{
					try
					{
							try
							{
									// Streams written before DataVersion existed have no such key;
									// GetInt32 throws and the version falls back to 0.
									DataVersion = info.GetInt32("DataVersion");
							}
							catch
							{
									DataVersion = 0;
							}

							this.name = (string)info.GetValue("name", typeof(string));
							this.uWert = info.GetDouble("uWert");
							this.rseValue = (double)info.GetValue("rseValue", typeof(double));
							this.rsiValue = (double)info.GetValue("rsiValue", typeof(double));
							// The setter is used here, so the deserialized list replaces the
							// default empty list instead of being copied into it.
							this.SectionList = (BaseList<EnevSuperLayerSection>)info.GetValue("sectionList", typeof(BaseList<EnevSuperLayerSection>));
							this.type = (eEnevSuperstructureType)info.GetValue("type", typeof(eEnevSuperstructureType));
							try
							{
									// computeU, setAutoName and thermalCoats are read only from
									// version 1 or later streams; older streams keep the field
									// defaults.
									if (DataVersion > 0)
									{
											this.computeU = (eEnevStructureU_Value_Compute)info.GetValue("computeU", typeof(eEnevStructureU_Value_Compute));
											this.setAutoName = info.GetBoolean("setAutoName");
											this.thermalCoats = info.GetDouble("thermalCoats");
									}
							}
							catch
							{
									// silent exception for backward compability
							}
					}
					catch (Exception exc)
					{
							CyUtil.Logging.Log(this, exc.StackTrace, LoggingType.Error);
					}
			}
			/// <summary>
			/// serialization function.  
			/// </summary>
			/// <param name="info"></param>
			/// <param name="context"></param>
			public void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
			{
					// Writing always stamps version 1 and also updates this instance's DataVersion
					// field, and all version-1 fields are always written.
					DataVersion = 1;
					info.AddValue("DataVersion", DataVersion);

					info.AddValue("name", this.name);
					info.AddValue("uWert", this.uWert);
					info.AddValue("rseValue", this.rseValue);
					info.AddValue("rsiValue", this.rsiValue);
					info.AddValue("sectionList", this.SectionList);
					info.AddValue("type", this.type);
					info.AddValue("computeU", this.computeU);
					info.AddValue("setAutoName", this.setAutoName);
					info.AddValue("thermalCoats", this.thermalCoats);
			}
			/// <summary>
			/// implements ICloneable
			/// </summary>
			/// <returns></returns>
			public override object Clone()
			{
					return new EnevSuperstructure(this);
			}
			/// <summary>
			/// copies one object's values to another.  useful in conjunction with sibling classes
			/// </summary>
			/// <param name="destination"></param>
			public override void CopyValuesTo(EnevBaseObject destination)
			{
					try
					{
							// A destination of another EnevBaseObject type is silently ignored.
							// The base-class values are not copied here.
							EnevSuperstructure des = destination as EnevSuperstructure;
							if (des != null)
							{
									des.DataVersion = this.DataVersion;
									des.name = this.name;
									des.uWert = this.uWert;
									des.rseValue = this.rseValue;
									des.rsiValue = this.rsiValue;
									// Sections are copied into the destination's existing list, so
									// des.sectionList must not be null.
									this.sectionList.CopyValuesTo(des.sectionList);
									des.type = this.type;
									des.computeU = this.computeU;
									des.setAutoName = this.setAutoName;
									des.thermalCoats = this.thermalCoats;
							}
					}
					catch (Exception exc)
					{
							CyUtil.Logging.Log(this, exc.StackTrace, LoggingType.Error);
					}
			}

			#endregion Construction and Clone

			#region attributes
			/// <summary>
			/// name of the superstructure; see SetAutoName
			/// </summary>
			private string name = string.Empty;
			public string Name
			{
					get { return name; }
					set { name = value; }
			}

			private double uWert = 0.0;
			public double UWert
			{
					get { return uWert; }
					set { uWert = value; }
			}
			private double rsiValue = 0.13;
			public double RsiValue
			{
					get { return rsiValue; }
					set { rsiValue = value; }
			}
			private double rseValue = 0.04;
			public double RseValue
			{
					get { return rseValue; }
					set { rseValue = value; }
			}
			private eEnevSuperstructureType type = eEnevSuperstructureType.outerWall;
			public eEnevSuperstructureType Type
			{
					get { return type; }
					set { type = value; }
			}

			private BaseList<EnevSuperLayerSection> sectionList = new BaseList<EnevSuperLayerSection>();
			/// <summary>
			/// List of Layers that vary as a function of the Overall Thickness of the Super Structure (PoreBeton)
			/// </summary>
			public BaseList<EnevSuperLayerSection> SectionList
			{
					get { return sectionList; }
					set { sectionList = value; }
			}

			public enum eEnevStructureU_Value_Compute
			{
					free,
					DIN_6946,
			};
			private eEnevStructureU_Value_Compute computeU = eEnevStructureU_Value_Compute.DIN_6946;
			/// <summary>
			/// computation method of u-Value for this structure.  this is initialized to eEnevStructureU_Value_Compute.DIN_6946 on construction.
			/// </summary>
			public eEnevStructureU_Value_Compute ComputeU
			{
					get { return computeU; }
					set { computeU = value; }
			}
			private bool setAutoName = true;

			/// <summary>
			/// defines whether the name will be generated automaticvally when fixxing. Set to "true" as default in constructor. Assign a name to EnevSupestructure.name property if you want to define your own names.
			/// </summary>
			public bool SetAutoName
			{
					get { return setAutoName; }
					set { setAutoName = value; }
			}

				double thermalCoats = 0.0;

				/// <summary>
				/// Adds the thermal resistance of Plasters etc.
				/// </summary>
				public double ThermalCoats
				{
						get { return thermalCoats; }
						set { thermalCoats = value; }
				}


			#endregion attributes

			/// <summary>
			/// Receives two superstructures and evaluates whether they are equal within a certain
			/// tolerance
			/// </summary>
			/// <returns>true if equal</returns>
			public static bool Compare(EnevSuperstructure es1, EnevSuperstructure es2, double dTol)
			{
					try
					{
							if (String.Compare(es1.Name, es2.Name) != 0)
									return false;
							if (Math.Abs(es1.RseValue - es2.RseValue) > dTol)
									return false;
							if (Math.Abs(es1.RsiValue - es2.RsiValue) > dTol)
									return false;
							if (Math.Abs(es1.UWert - es2.UWert) > dTol)
									return false;
							if (es1.Type != es2.Type)
									return false;
							if (es1.computeU != es2.computeU)
									return false;
							if (es1.setAutoName != es2.setAutoName)
									return false;
							if (Math.Abs(es1.thermalCoats - es2.thermalCoats) > dTol)
									return false;
							if (es1.SectionList.Count != es2.SectionList.Count)
									return false;
							for (int i = 0; i < es1.SectionList.Count; i++)
							{
									if (!EnevSuperLayerSection.Compare(es1.SectionList[i], es2.SectionList[i], dTol))
											return false;
							}

							return true;
					}
					catch (Exception exc)
					{
							CyUtil.Logging.Log(null, exc.StackTrace, LoggingType.Error);
							return false;
					}
			}
			/// <summary>
			/// Function to compute the u-Wert and the thickness of the super structure, provided the user has already 
			/// defined his own super-structure.  Sets up one single layer that has the correct thickness, but possibly
			/// wrong lambda.
			/// </summary>
			/// <param name="thickness"></param>
			public bool CreateStructureForFreeU_Wert(double thickness)
			{
					try
					{
            // A thickness below 0.0001 (including zero or negative) is replaced with 1.0, so the
            // guard below against 1e-07 is always met.
            if (thickness < 0.0001)
                thickness = 1.0;
							EnevSuperstructure ess = new EnevSuperstructure();
							ess.SectionList = new BaseList<EnevSuperLayerSection>();
							ess.ComputeU = this.ComputeU;
							ess.Name = this.Name;
							ess.RseValue = this.RseValue;
							ess.RsiValue = this.RsiValue;
							ess.SetAutoName = this.SetAutoName;
							ess.Type = this.Type;
							ess.UWert = this.UWert;
                    ess.thermalCoats = this.thermalCoats;

							EnevSuperLayerSection essl = new EnevSuperLayerSection();
							essl.Percentage = 100;
							essl.LayerList = new BaseList<EnevSuperLayer>();

							EnevSuperLayer el = new EnevSuperLayer();
							// The single layer takes its material and tag from the first layer of
							// the first section, so an empty SectionList or LayerList throws,
							// which is logged, and the method returns false with nothing changed.
							el.CopyValuesFrom(this.SectionList[0].LayerList[0]);
							el.Thickness = thickness;
							if (Math.Abs(thickness) > 1e-07)
									el.Material.Lambda = LambdaForThickness(thickness);
							el.Material.MatName = ess.name;
							essl.LayerList.Add(el);

							ess.SectionList.Add(essl);
							// The structure is replaced only after the replacement is fully built,
							// so a failure on any earlier step leaves the original sections
							// untouched.
							CopyValuesFrom(ess);
							return true;
					}
					catch (Exception exc)
					{
							CyUtil.Logging.Log(this, exc.StackTrace, LoggingType.Error);
							return false;
					}
			}
			private double LambdaForThickness(double thickness)
			{
					try
					{
							double UWert = this.UWert;
							double RsiValue = this.rsiValue;
							double rseValue = this.rseValue;
							// Double division does not throw, so a UWert of 0 gives Infinity in
							// the inner term, and when 1/U is at or below Rsi + Rse the
							// denominator is not positive. These cases return the same value as
							// the catch fallback.
							double denominator = 1 / UWert - rseValue - RsiValue;
							if (!(denominator > 0) || double.IsInfinity(denominator))
									return 10000.0;
							return (thickness / denominator);
					}
					catch
					{
							return 10000.0; // worst R-Value
					}
			}

		}
}
