/*
 * Builds the NC node for a beveled drilling as a main node that holds the parameters and a header
 * child that holds the solids. The header always gets one cylinder. When dCSDepth exceeds 1e-5 it
 * also gets two more cylinders marked eDifference. It then gets three movements, is set to eUnion
 * and is added to the main node's Clients. For iCSType 1 or 2 the depth field is zeroed before it
 * is recorded, so calling New_CNC changes this object.
 */
using System.Windows.Forms;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.AECPlus.NcStruct.Solids;
using SL = A.SL;

namespace Brivelin.AECPlus.NcStruct.CAM.Drilling
{
    public class ParaBeveledDrilling : ParaBaseDrilling
    {
        public int iCSType;
        public double dCSDrillDia = 0.020;
        public double dCSDepth = 0.010;
        public double dAngle = 20.0;
        public double dBevel = 10.0;

        public ParaBeveledDrilling()
        {
        }

        public NcNode New_CNC()
        {
            try
            {
                NcNode C_TrmpBhrg = CncBase.New_CNC();
                C_TrmpBhrg.Name = SL.L(188279);
                // The header is created with the main node passed in and is also added to the main
                // node's Clients at the end. The solids below are built against the header, not
                // against the main node.
                NcNode C_TrmpBhrgHeader = new NcNode(C_TrmpBhrg);
                C_TrmpBhrgHeader.Name = SL.L(199170);
                SolidZylinder TrmpBhrg_C_Zyld = new SolidZylinder(C_TrmpBhrgHeader, SL.L(201373), SL.L(205449), SL.L(205470), SL.L(204188));
                TrmpBhrg_C_Zyld.Movements.Add(new NcMovementRotationGRAD(SL.L(199122), SL.L(199256), SL.L(199122)));
                TrmpBhrg_C_Zyld.Movements.Add(new NcMovementTranslation(SL.L(205489), SL.L(199122), SL.L(199122)));
                TrmpBhrg_C_Zyld.Movements.Add(new NcMovementRotationGRAD(SL.L(199122), SL.L(199256), SL.L(199122)));
                int i4 = C_TrmpBhrgHeader.Solids.Add(TrmpBhrg_C_Zyld);
                // The 1e-5 value is the threshold below which no countersink solid is built. With
                // dCSDepth at 0.0 neither extra cylinder is added, and with the default 0.010 both
                // are.
                if (dCSDepth > 1e-005)
                {
                    SolidZylinder TrmpBhrgHeader_C_Zyld = new SolidZylinder(C_TrmpBhrgHeader, SL.L(201373), SL.L(205544), SL.L(205581), SL.L(204188));
                    TrmpBhrgHeader_C_Zyld.Movements.Add(new NcMovementRotationGRAD(SL.L(199122), SL.L(199256), SL.L(199122)));
                    TrmpBhrgHeader_C_Zyld.Movements.Add(new NcMovementTranslation(SL.L(205620), SL.L(199122), SL.L(199122)));
                    TrmpBhrgHeader_C_Zyld.Movements.Add(new NcMovementRotationGRAD(SL.L(199122), SL.L(199256), SL.L(199122)));
                    TrmpBhrgHeader_C_Zyld.BooleanOperation = eBooleanOperation.eDifference;
                    C_TrmpBhrgHeader.Solids.Add(TrmpBhrgHeader_C_Zyld);
                }
                if (dCSDepth > 1e-005)
                {
                    // This block uses the same condition as the one above, so the two extra
                    // cylinders are always added together or both skipped. This one carries two
                    // translations instead of one.
                    SolidZylinder TrmpBhrg_C_Zyld2 = new SolidZylinder(C_TrmpBhrgHeader, SL.L(201373), SL.L(205544), SL.L(205641), SL.L(204188));
                    TrmpBhrg_C_Zyld2.Movements.Add(new NcMovementRotationGRAD(SL.L(199122), SL.L(199256), SL.L(199122)));
                    TrmpBhrg_C_Zyld2.Movements.Add(new NcMovementTranslation(SL.L(205680), SL.L(199122), SL.L(199122)));
                    TrmpBhrg_C_Zyld2.Movements.Add(new NcMovementTranslation(SL.L(205713), SL.L(199122), SL.L(199122)));
                    TrmpBhrg_C_Zyld2.Movements.Add(new NcMovementRotationGRAD(SL.L(199122), SL.L(199256), SL.L(199122)));
                    TrmpBhrg_C_Zyld2.BooleanOperation = eBooleanOperation.eDifference;
                    int i3 = C_TrmpBhrgHeader.Solids.Add(TrmpBhrg_C_Zyld2);
                }
                // This runs before the parameters are written, so for iCSType 1 or 2 the recorded
                // depth is 0.0. The field also stays 0.0 for later calls unless it is set again.
                if ((iCSType == 2) || (iCSType == 1))
                {
                    dDepth = 0.0;
                }
                int i6 = C_TrmpBhrg.Parameter.Add(new NcPara(SL.L(200558), dDrillDia, null));
                int i7 = C_TrmpBhrg.Parameter.Add(new NcPara(SL.L(205728), dCSDrillDia, null));
                int i8 = C_TrmpBhrg.Parameter.Add(new NcPara(SL.L(205416), dDepth, null));
                int i9 = C_TrmpBhrg.Parameter.Add(new NcPara(SL.L(205735), dCSDepth, null));
                C_TrmpBhrg.Parameter.Add(new NcPara(SL.L(205740), iCSType, null));
                int i11 = C_TrmpBhrg.Parameter.Add(new NcPara(SL.L(199084), dAngle, null));
                C_TrmpBhrg.Parameter.Add(new NcPara(SL.L(200640), dBevel, null));
                // crossZ reads locPt.z, so the z of the inherited position is stored as a
                // parameter here.
                int i13 = C_TrmpBhrg.Parameter.Add(new NcPara(SL.L(205749), crossZ, null));
                C_TrmpBhrg.Typ = (int)eCncTyp.typ_ParaBeveledDrilling;
                C_TrmpBhrg.RefPageTyp = refPage;

                // Each header parameter starts at 0.0 with an extra SL string as its third
                // argument. Three of the names (205740, 205728, 205749) reuse keys from the main
                // node's list.
                C_TrmpBhrgHeader.Parameter.Add(new NcPara(SL.L(205756), 0.0, SL.L(205763)));
                int i14 = C_TrmpBhrgHeader.Parameter.Add(new NcPara(SL.L(205820), 0.0, SL.L(205829)));
                int i15 = C_TrmpBhrgHeader.Parameter.Add(new NcPara(SL.L(205838), 0.0, SL.L(205845)));
                int i16 = C_TrmpBhrgHeader.Parameter.Add(new NcPara(SL.L(205740), 0.0, SL.L(205852)));
                int i17 = C_TrmpBhrgHeader.Parameter.Add(new NcPara(SL.L(205863), 0.0, SL.L(205870)));
                int i18 = C_TrmpBhrgHeader.Parameter.Add(new NcPara(SL.L(205728), 0.0, SL.L(205877)));
                int i19 = C_TrmpBhrgHeader.Parameter.Add(new NcPara(SL.L(205886), 0.0, SL.L(205895)));
                int i20 = C_TrmpBhrgHeader.Parameter.Add(new NcPara(SL.L(205749), 0.0, SL.L(205944)));

                C_TrmpBhrgHeader.Movements.Add(new NcMovementRotationGRAD(SL.L(200992), SL.L(199122), SL.L(199122)));
                C_TrmpBhrgHeader.Movements.Add(new NcMovementRotationGRAD(SL.L(199122), SL.L(199228), SL.L(199122)));
                int i21 = C_TrmpBhrgHeader.Movements.Add(new NcMovementTranslation(SL.L(199122), SL.L(201096), SL.L(199122)));
                // The header combines as a union, while the two countersink cylinders inside it
                // are differences.
                C_TrmpBhrgHeader.BooleanOperation = eBooleanOperation.eUnion;
                int i2 = C_TrmpBhrg.Clients.Add(C_TrmpBhrgHeader);
                return C_TrmpBhrg;
            }
            catch
            {
                // Exceptions are swallowed, and callers receive null rather than a partial node.
                return null;
            }
        }
    }
}
