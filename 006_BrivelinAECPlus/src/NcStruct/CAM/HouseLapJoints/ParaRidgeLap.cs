/*
 * Builds the NC node for a ridge lap as a main node with parameters and a header child holding two
 * brick solids. The first brick is placed by a translation, a rotation, a mirror and a rotation.
 * The second brick is marked as a difference and placed by a translation and two rotations. The
 * header is itself a difference and goes into the main node's Clients. RL, dHouseLength,
 * splinterFree and refPage come from the base class.
 */
using System;
using System.Windows.Forms;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Solids;
using SL = A.SL;

namespace Brivelin.AECPlus.NcStruct.CAM.HouseLapJoints
{
    public class ParaRidgeLap : ParaBaseHouseLapJoints
    {
        public int iLocation;
        public double dBevel=30.0;
        public double dOppPitch=30.0;
        public double dBackCut=0.010;
        /// <summary>
        /// This class declares its own drill diameter, and that value is written into the main
        /// node's parameters.
        /// </summary>
        public double dDrillDia=0.010;

        public ParaRidgeLap()
        {
        }

        public NcNode New_CNC()
        {
            try
            {
                NcNode C_Beli = CncBase.New_CNC();
                C_Beli.Name = SL.L(190389);
                NcNode C_BeliHeader = new NcNode(C_Beli);
                C_BeliHeader.Name = SL.L(199170);
                // The brick is built against the header, so both bricks belong to the header node
                // and not to C_Beli directly.
                SolidBrick C_Para = new SolidBrick(C_BeliHeader, SL.L(199820), SL.L(199831), SL.L(199831), SL.L(199831));
                C_Para.Movements.Add(new NcMovementTranslation(SL.L(205251), SL.L(200776), SL.L(199122)));
                C_Para.Movements.Add(new NcMovementRotationGRAD(SL.L(199122), SL.L(205282), SL.L(199122)));
                C_Para.Movements.Add(new NcMovementMirrow(SL.L(199122), SL.L(201085), SL.L(199122)));
                C_Para.Movements.Add(new NcMovementRotationGRAD(SL.L(199122), SL.L(199122), SL.L(205309)));
                int i = C_BeliHeader.Solids.Add(C_Para);
                SolidBrick C_Para1 = new SolidBrick(C_BeliHeader, SL.L(199820), SL.L(199831), SL.L(199831), SL.L(199831));
                C_Para1.Movements.Add(new NcMovementTranslation(SL.L(205324), SL.L(199122), SL.L(199122)));
                C_Para1.Movements.Add(new NcMovementRotationGRAD(SL.L(199122), SL.L(205282), SL.L(199122)));
                C_Para1.Movements.Add(new NcMovementRotationGRAD(SL.L(199122), SL.L(199122), SL.L(205309)));
                // Only the second brick is set to eDifference. The first keeps the operation it
                // was constructed with.
                C_Para1.BooleanOperation = eBooleanOperation.eDifference;
                C_BeliHeader.Solids.Add(C_Para1);
                int i1 = C_Beli.Parameter.Add(new NcPara(SL.L(199787), RL, null));
                C_Beli.Parameter.Add(new NcPara(SL.L(200647), iLocation, null));
                int i2 = C_Beli.Parameter.Add(new NcPara(SL.L(205353), dHouseLength, null));
                int i3 = C_Beli.Parameter.Add(new NcPara(SL.L(200640), dBevel, null));
                int i4 = C_Beli.Parameter.Add(new NcPara(SL.L(202648), dOppPitch, null));
                int i5 = C_Beli.Parameter.Add(new NcPara(SL.L(205360), dBackCut, null));
                int i6 = C_Beli.Parameter.Add(new NcPara(SL.L(200558), dDrillDia, null));
                int i7 = C_Beli.Parameter.Add(new NcPara(SL.L(199804), splinterFree, null));
                C_Beli.Typ = (int)eCncTyp.typ_ParaHouseLapRidge;
                C_Beli.RefPageTyp = refPage;

                // The header's six parameters reuse the names of the first six main parameters,
                // each with value 0.0 and an extra SL string as its third argument. dDrillDia and
                // splinterFree have no header entry.
                C_BeliHeader.Parameter.Add(new NcPara(SL.L(199787), 0.0, SL.L(199296)));
                int i8 = C_BeliHeader.Parameter.Add(new NcPara(SL.L(200647), 0.0, SL.L(201085)));
                int i9 = C_BeliHeader.Parameter.Add(new NcPara(SL.L(205353), 0.0, SL.L(205365)));
                int i10 = C_BeliHeader.Parameter.Add(new NcPara(SL.L(200640), 0.0, SL.L(200992)));
                int i11 = C_BeliHeader.Parameter.Add(new NcPara(SL.L(202648), 0.0, SL.L(202778)));
                int i12 = C_BeliHeader.Parameter.Add(new NcPara(SL.L(205360), 0.0, SL.L(205374)));
                C_BeliHeader.BooleanOperation = eBooleanOperation.eDifference;
                C_Beli.Clients.Add(C_BeliHeader);
                return C_Beli;
            }
            catch (Exception)
            {
                // Any exception yields null, so callers never get a partial node.
                return null;
            }
        }
    }
}
