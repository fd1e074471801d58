/*
 * Holds the serializable data behind a two-dimensional heat-flow matrix and computes psi values
 * from it. An L2DRoomMatrix owns a list of rooms and a list of L2DPsi definitions. Each
 * L2DRoomData carries neighbour ids, heat flows and a plot. Each L2DPsi picks heat flows by room
 * position and flow position through L2Dij entries, then subtracts weighted U-value terms held in
 * L2DUValue. Each class copies through CopyValuesFrom, which its copy constructor and Clone share.
 * Deserialization wraps its reads in try blocks, so missing keys leave field defaults in place
 * instead of failing the load.
 */
using System;
using System.Text;
using System.Windows.Forms;
using System.Runtime.Serialization;

using Brivelin.DalraVel;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;

using DraraLio.Fem2DHeat;
using DraraLio.Fem2DHeat.Plot;

namespace Brivelin.PlugIns.PsiTherm.L2DMatrix {
	/// <summary>
	/// One weighted reference into the matrix: i is a position in RoomList and j a position in that
	/// room's HeatFlowList; both start at -1, and the factor starts at 1 so an entry counts
	/// unweighted unless set.
	/// </summary>
	[Serializable]
	public class L2Dij:ISerializable, ICloneable {
		public double/*!*/deltaT;
		public int/*!*/ i = -1, j = -1;
		public double/*!*/factor = 1;

		public L2Dij() {
		}

		public L2Dij(int i, int j, double deltaT) {
			this.i = i;
			this.j = j;
			this.deltaT = deltaT;
		}

		public L2Dij(L2Dij src) {
			CopyValuesFrom(src);
		}

		/// <summary>
		/// The reads use two try blocks so older streams without "factor" still load i, j and
		/// deltaT and keep factor at 1; if "i" is missing, j and deltaT also stay at their
		/// defaults.
		/// </summary>
		protected L2Dij(SerializationInfo info, StreamingContext context) {
			try {
				i = info.GetInt32("i");
				j = info.GetInt32("j");
				deltaT = info.GetDouble("deltaT");
			} catch (Exception) {}
			try {
				factor = info.GetDouble("factor");
			} catch {}
		}

		public void GetObjectData(SerializationInfo info, StreamingContext context) {
			info.AddValue("i", i);
			info.AddValue("j", j);
			info.AddValue("deltaT", deltaT);
			info.AddValue("factor", factor);
		}

		public virtual object Clone() {
			return new L2Dij(this);
		}

		public void CopyValuesFrom(L2Dij src) {
			i = src.i;
			j = src.j;
			deltaT = src.deltaT;
			factor = src.factor;
		}
	}

	/// <summary>
	/// One psi definition: a list of weighted heat-flow references, a list of U-value deductions, a
	/// flag and a remark.
	/// </summary>
	[Serializable]
	public class L2DPsi:ISerializable, ICloneable {
		private BaseList<L2Dij>/*!*/l2dList = new BaseList<L2Dij>();
		private BaseList<L2DUValue>/*!*/l2dUValueList = new BaseList<L2DUValue>();
		private bool/*!*/withCalculation;
		private string/*!*/remark = "";

		public L2DPsi() {
		}

		public L2DPsi(L2DPsi src) {
			CopyValuesFrom(src);
		}

		/// <summary>
		/// If the list reads fail, both lists keep their empty initial instances; if
		/// withCalculation is missing, remark stays "".
		/// </summary>
		protected L2DPsi(SerializationInfo info, StreamingContext context) {
			// l2dList
			try {
				l2dList = (BaseList<L2Dij>)info.GetValue("l2dList", typeof(BaseList<L2Dij>));
				l2dUValueList = (BaseList<L2DUValue>)info.GetValue("l2dUValueList", typeof(BaseList<L2DUValue>));
			} catch (Exception) {}
			try {
				withCalculation = info.GetBoolean("withCalculation");
				remark = info.GetString("remark");
			} catch (Exception) {}
		}

		/// <summary>
		/// Liste mit den L2Dij-Werten
		/// </summary>
		public BaseList<L2Dij> L2dList { get { return l2dList; } set { l2dList = value; } }

		/// <summary>
		/// Liste mit den L2DUValue-Werten
		/// </summary>
		public BaseList<L2DUValue>/*!*/ L2dUValueList { get { return l2dUValueList; } set { l2dUValueList = value; } }

		/// <summary>
		/// True für WithCalculation
		/// </summary>
		public bool WithCalculation { get { return withCalculation; } set { withCalculation = value; } }

		/// <summary>
		/// Bemerkung
		/// </summary>
		public string/*!*/Remark { get { return remark; } set { remark = value; } }
		public void GetObjectData(SerializationInfo info, StreamingContext context) {
			info.AddValue("l2dList", l2dList);
			info.AddValue("l2dUValueList", l2dUValueList);
			info.AddValue("withCalculation", withCalculation);
			info.AddValue("remark", remark);
		}

		public virtual object Clone() {
			return new L2DPsi(this);
		}

		/// <summary>
		/// Both lists are replaced by BaseList clones rather than shared, so adding or removing
		/// entries in the copy does not change the source's lists.
		/// </summary>
		public void CopyValuesFrom(L2DPsi src) {
			l2dList = src.l2dList.Clone() as BaseList<L2Dij>;
			l2dUValueList = src.l2dUValueList.Clone() as BaseList<L2DUValue>;
			withCalculation = src.withCalculation;
			remark = src.remark;
		}

		/// <summary>
		/// Function calculates the psi-value from its defined L2Dij calculations and the additional U-value elements.
		/// </summary>
		/// <param name="roomMatrix">RoomMatrix with room's properties</param>
		/// <returns>Psi-Value</returns>
		public double CalcPsi(L2DRoomMatrix roomMatrix) {
		    // Example: one L2Dij picking a heat flow of -3.0 with factor 1 gives 3.0; one U-value
		    // of 0.5 × length 2.0 × factor 1 gives 1.0; psi = 3.0 - 1.0 = 2.0.
		    double psi=0;

		    psi = CalcSumL2Dij(roomMatrix);
		    psi -= CalcSumUVal_UxLxF();
		    
		    return psi;
		}

		/// <summary>
		/// Sum up L2Dij list's...
		/// </summary>
		/// <param name="roomMatrix">RoomMatrix with room's heat flows</param>
		/// <returns>Sum of the weighted heat flows</returns>
		public double CalcSumL2Dij(L2DRoomMatrix roomMatrix) {
	    	double h=0.0;
	    	foreach (L2Dij lij in l2dList) {
	    		// Each heat flow is negated before weighting; lij.i and lij.j must be valid
	    		// positions in roomMatrix, so a default -1 entry or a stale index breaks the whole
	    		// sum.
	    		h += -roomMatrix.RoomList[lij.i].HeatFlowList[lij.j]*lij.factor;
	    	}
	    	return h;
		}
		
		/// <summary>
		/// Sum up UValue's...
		/// </summary>
		/// <returns>Sum of U-value x length x factor</returns>
		public double CalcSumUVal_UxLxF() {
	    	double h=0.0;
	    	foreach (L2DUValue rij in l2dUValueList) {
	    		// Plain product per entry, with no clamping; a zero factor or length drops that
	    		// entry from the deduction.
	    		h += rij.uValue*rij.lenght*rij.factor;
	    	}
	    	
	    	return h;
		}
	}

	/// <summary>
	/// Per-room data: neigIdList and heatFlowList are filled and cleared together by the matrix.
	/// Tag is neither serialized nor copied.
	/// </summary>
	[Serializable]
	public class L2DRoomData:ISerializable, ICloneable {
		private int/*!*/roomID = -1;
		private BaseList<int>/*!*/neigIdList = new BaseList<int>();
		private BaseList<double>/*!*/heatFlowList = new BaseList<double>();
		private PlotElementList/*!*/femPlot;
		private Object/*!*/tag;

		public L2DRoomData() {
		}

		public L2DRoomData(L2DRoomData src) {
			CopyValuesFrom(src);
		}

		/// <summary>
		/// heatFlowList has its own inner try so streams without it still load femPlot; a failure
		/// on roomID skips every later read, leaving defaults.
		/// </summary>
		protected L2DRoomData(SerializationInfo info, StreamingContext context) {
			try {
				roomID = info.GetInt32("roomID");
				neigIdList = (BaseList<int>)info.GetValue("neigIdList", typeof(BaseList<int>));
				try {
					heatFlowList = (BaseList<double>)info.GetValue("heatFlowList", typeof(BaseList<double>));
				} catch {}
				femPlot = (PlotElementList)info.GetValue("femPlot", typeof(PlotElementList));
			} catch (Exception) {}
		}

		public int RoomID {
		    get { return roomID;}
		    set { roomID=value;}
		}

		public BaseList<int> NeigIdList {
		    get { return neigIdList;}
		    set { neigIdList=value;}
		}

		public BaseList<double> HeatFlowList {
		    get { return heatFlowList;}
		    set { heatFlowList=value;}
		}

		public PlotElementList FemPlot {
		    get { return femPlot;}
		    set { femPlot=value;}
		}

		public Object Tag {
		    get { return tag; }
		    set { tag=value;}
		}

		public void GetObjectData(SerializationInfo info, StreamingContext context) {
			info.AddValue("roomID", roomID);
			info.AddValue("neigIdList", neigIdList);
			info.AddValue("heatFlowList", heatFlowList);
			info.AddValue("femPlot", femPlot);
		}

		public virtual object Clone() {
			return new L2DRoomData(this);
		}

		public void CopyValuesFrom(L2DRoomData src) {
			roomID = src.roomID;
			// femPlot is assigned directly, not cloned, so a copy refers to the same plot object
			// as its source, while the two lists are cloned.
			femPlot = src.femPlot;
			neigIdList = src.neigIdList.Clone() as BaseList<int>;
			heatFlowList = src.heatFlowList.Clone() as BaseList<double>;
		}
	}

	/// <summary>
	/// Room list plus psi definitions; the default constructor starts with four empty psi entries.
	/// </summary>
	[Serializable]
	public class L2DRoomMatrix:ISerializable, ICloneable {
		private BaseList<L2DRoomData>/*!*/roomList = new BaseList<L2DRoomData>();
		private BaseList<L2DPsi>/*!*/psiValueList = new BaseList<L2DPsi>();

		public L2DRoomMatrix() {
			InitPsiValueList();
		}

		public L2DRoomMatrix(L2DRoomMatrix src) {
			CopyValuesFrom(src);
		}

		/// <summary>
		/// Any load that yields fewer than four psi entries is reset to four empty ones. For
		/// example, a stream with two entries loses both, and a failed roomList read also resets
		/// the psi list.
		/// </summary>
		protected L2DRoomMatrix(SerializationInfo info, StreamingContext context) {
			try {
				roomList = (BaseList<L2DRoomData>)info.GetValue("roomList", typeof(BaseList<L2DRoomData>));
				try {
					psiValueList = (BaseList<L2DPsi>)info.GetValue("psiValueList", typeof(BaseList<L2DPsi>));
				} catch {
					InitPsiValueList();
				}
				if (psiValueList.Count<4) {
					InitPsiValueList();		// Init psiValueList with 4 elements
				}
			} catch (Exception) {
				InitPsiValueList();
			}
		}

		public BaseList<L2DRoomData>/*!*/ RoomList { get { return roomList; } set { roomList = value; } }
		
		public BaseList<L2DPsi>/*!*/ PsiValueList { get { return psiValueList; } set { psiValueList = value; } }

		/// <summary>
		/// Clears first, so the list always ends with exactly four fresh entries, whatever it held
		/// before.
		/// </summary>
		public void InitPsiValueList() {
			psiValueList.Clear();
			psiValueList.Add(new L2DPsi());
			psiValueList.Add(new L2DPsi());
			psiValueList.Add(new L2DPsi());
			psiValueList.Add(new L2DPsi());
		}

		public void GetObjectData(SerializationInfo info, StreamingContext context) {
			info.AddValue("roomList", roomList);
			info.AddValue("psiValueList", psiValueList);
		}

		public virtual object Clone() {
			return new L2DRoomMatrix(this);
		}

		/// <summary>
		/// Any exception while summing, such as a null list, reports the flows as empty. Example:
		/// flows 1e-9 and -1e-9 give a sum of 2e-9, which counts as empty.
		/// </summary>
		public bool IsEmptyHeatflow {
			get {
				try {
					double h = 0;
					foreach (L2DRoomData roomData in roomList) {
						for (int i=0; i<roomData.HeatFlowList.Count; ++i) {
							h += Math.Abs(roomData.HeatFlowList[i]);
						}
					}
					// The test is on the sum of magnitudes, so only flows that are all within 1e-8
					// of zero count as empty.
					if (Math.Abs(h) > 1e-8) {
						return false;
					}
					return true;
				} catch {
					return true;
				}
			}
		}

		public bool IsEmptyRoomPairs {
			get {
				try {
					int pairCount=0;
					foreach (L2DRoomData roomData in roomList) {
						for (int i=0; i<roomData.NeigIdList.Count; ++i) {
							// Only non-negative neighbour ids count as a pair; negative ids act as
							// "no neighbour".
							if (roomData.NeigIdList[i] >= 0) {
								++pairCount;
							}
						}
					}
					if (pairCount>0) {
						return false;
					}
					return true;
				} catch {
					return true;
				}
			}
		}

		/// <summary>
		/// Removes computed results only; neighbour ids and psi definitions stay.
		/// </summary>
		public void ClearHeatFlows() {
			foreach (L2DRoomData roomData in RoomList) {
				roomData.HeatFlowList.Clear();
				roomData.FemPlot = null;
			}
		}

		/// <summary>
		/// Unlike InitPsiValueList, this leaves psiValueList with zero entries instead of four.
		/// </summary>
		public void ClearRoomPairs() {
			foreach (L2DRoomData roomData in RoomList) {
				roomData.NeigIdList.Clear();
				roomData.HeatFlowList.Clear();
				roomData.FemPlot = null;
			}
			psiValueList.Clear();
		}

		public void CopyValuesFrom(L2DRoomMatrix src) {
			// A null source leaves this matrix unchanged; otherwise every room and psi entry is
			// rebuilt through its copy constructor, so nothing in the two lists is shared with
			// src.
			if (src==null) { return; }
			roomList.Clear();
			foreach (L2DRoomData v in src.roomList) {
				roomList.Add(new L2DRoomData(v));
			}
			psiValueList.Clear();
			foreach (L2DPsi psi in src.psiValueList) {
				psiValueList.Add(new L2DPsi(psi));
			}
		}

		/// <summary>
		/// Compare the roomindex-references.
		/// </summary>
		/// <param name="a">RoomStock A</param>
		/// <param name="b">RoomStock B</param>
		/// <returns>False in case of difference</returns>
		public static bool CompareReferences(L2DRoomMatrix a, L2DRoomMatrix b) {
			// Compares rooms by position, using ids and neighbour ids in order; heat flows and psi
			// entries are ignored. An empty a returns false even when b is empty too, and a null
			// argument ends in the catch, which also returns false.
			try {
				if (a.roomList.Count == 0) {		// no room?
					return false;
				}
				if (a.roomList.Count != b.roomList.Count) {
					return false;
				}
				for (int i=0; i<a.roomList.Count; ++i) {
					if (a.roomList[i].RoomID != b.roomList[i].RoomID) {
						return false;
					}
					if (a.roomList[i].NeigIdList.Count != b.roomList[i].NeigIdList.Count) {
						return false;
					}
					for (int k=0; k<a.roomList[i].NeigIdList.Count; ++k) {
						if (a.roomList[i].NeigIdList[k] != b.roomList[i].NeigIdList[k]) {
							return false;
						}
					}
				}
			} catch (Exception) {
				return false;
			}
			return true;
		}
	}

	/// <summary>
	/// One U-value deduction for L2DPsi. Note the field spelling lenght, used also as the
	/// serialization key; tag is neither serialized nor copied.
	/// </summary>
	[Serializable]
	public class L2DUValue:ISerializable, ICloneable {
		public string/*!*/name;
		public double/*!*/uValue;
		public double/*!*/lenght;
		public double/*!*/factor;
		public object/*!*/tag;

		public bool customizeFactor;
		public bool customizeLenght;

		public L2DUValue() {
		}

		public L2DUValue(string name, double uValue, double lenght, double factor) {
			this.name = name;
			this.uValue = uValue;
			this.lenght = lenght;
			this.factor = factor;
		}

		public L2DUValue(L2DUValue src) {
			CopyValuesFrom(src);
		}

		/// <summary>
		/// A single try block: a stream lacking the customize keys, which are read last, still
		/// keeps name, uValue, lenght and factor.
		/// </summary>
		protected L2DUValue(SerializationInfo info, StreamingContext context) {
			try {
				name = info.GetString("name");
				uValue = info.GetDouble("uValue");
				lenght = info.GetDouble("lenght");
				factor = info.GetDouble("factor");
				customizeFactor = info.GetBoolean("customizeFactor");
				customizeLenght = info.GetBoolean("customizeLenght");
			} catch (Exception) {}
		}

		public void GetObjectData(SerializationInfo info, StreamingContext context) {
			info.AddValue("name", name);
			info.AddValue("uValue", uValue);
			info.AddValue("lenght", lenght);
			info.AddValue("factor", factor);
			info.AddValue("customizeFactor", customizeFactor);
			info.AddValue("customizeLenght", customizeLenght);
		}

		public virtual object Clone() {
			return new L2DUValue(this);
		}

		public void CopyValuesFrom(L2DUValue src) {
			name = src.name;
			uValue = src.uValue;
			lenght = src.lenght;
			factor = src.factor;
			customizeFactor = src.customizeFactor;
			customizeLenght = src.customizeLenght;
		}
	}
}
