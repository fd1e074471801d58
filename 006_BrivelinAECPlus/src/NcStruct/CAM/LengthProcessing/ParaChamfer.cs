/*
 * Builds an NC node that describes a chamfering operation over a length, and hangs a solid model
 * of the cutter under it as a child node. New_CNC reads the edge flags and feed mode held in this
 * class's public fields, together with the length, depth and radial position inherited from
 * ParaBaseLengthProcessing. It writes these as parameters of a fresh node and derives a shortened
 * length from the feed mode. It then fills a child node with subtracted solids, one group per
 * selected edge, placed by expression strings that refer to Para names the child declares at its
 * end. Set the fields before calling New_CNC, which builds a new node on each call.
 */
using System;
using Brivelin.CyGUI;
using Brivelin.CyNcStruct;  
namespace Brivelin.AECPlus.NcStruct.CAM.LengthProcessing
{ 
    /// <summary>
    /// Holds the chamfer settings as public fields, which New_CNC reads directly when it builds the
    /// node.
    /// </summary>
    public class ParaChamfer :ParaBaseLengthProcessing
    {
        /// <summary>
        /// An edge is processed only when its flag is exactly 1; 0 or any other value skips that
        /// edge's solids. All four default to 1, so a fresh instance chamfers every edge. The flags
        /// are written unchanged as node parameters whatever their value.
        /// </summary>
        public int iEdge12 = 1, iEdge23 = 1, iEdge34 = 1, iEdge41 = 1;
        /// <summary>
        /// Feed mode. Only 0 and 1 shorten the derived length and add end solids; any other value
        /// leaves the length as entered and adds just the cross bricks. The default of 1 selects
        /// the angled variant.
        /// </summary>
        public int iFeed = 1;
        /// <summary>
        /// Leaves the flags and feed mode at their declared defaults; everything else is set up by
        /// the base constructor.
        /// </summary>
        public ParaChamfer()
            : base()
        {
        }

        /// <summary>
        /// Returns the configured node with its cutter child attached, or null if any step throws,
        /// so callers must check for null before using the result.
        /// </summary>
        public Brivelin.CyNcStruct.NcNode New_CNC()
        {

            try
            {
                // Starts from the node produced by the CncBase factory, so any defaults it sets
                // are kept; this method only changes the name, parameters, type and clients.
                Brivelin.CyNcStruct.NcNode n = Brivelin.CyNcStruct.CAM.CncBase.New_CNC();
                n.Name = "X4: Chamfer ";
                // dLaenge starts as the processing length and is reduced below according to the
                // feed mode; only this derived value goes into the Dornlänge parameter.
                double dLaenge = dProcessingLength;

                // Feed 0 subtracts the full depth at both ends, and feed 1 subtracts its
                // projection at 45 degrees. For example, length 100 and depth 5 give 100 - 10 = 90
                // for feed 0, or 100 - 10·0.7071 ≈ 92.93 for feed 1. No clamp is applied, so a
                // depth over half the length gives a negative value.
                if ((int)iFeed == 0)
                    dLaenge -= 2 * dDepth;
                if ((int)iFeed == 1)
                    dLaenge -= 2 * dDepth * Math.Cos(45.0 * Math.PI / 180);

                // The nine parameters are appended in a fixed order. The cutter node further down
                // repeats the same nine labels in the same order and adds two more.
                n.Parameter.Add(new NcPara("Radiale Maschinenposition [mm / 1/10 GradIK]", RL));

                n.Parameter.Add(new NcPara("Bearbeitung Kante 1-2 [ja/nein]", iEdge12));
                n.Parameter.Add(new NcPara("Bearbeitung Kante 2-3 [ja/nein]", iEdge23));
                n.Parameter.Add(new NcPara("Bearbeitung Kante 3-4 [ja/nein]", iEdge34));
                n.Parameter.Add(new NcPara("Bearbeitung Kante 4-1 [ja/nein]", iEdge41));
                // The processing length is stored as entered, while the next entry carries the
                // shortened value computed above.
                n.Parameter.Add(new NcPara("Bearbeitungslänge [mm]", dProcessingLength));
                int iPLen = n.Parameter.Add(new NcPara("Dornlänge [mm]", dLaenge));
                int iDepth = n.Parameter.Add(new NcPara("Tiefe [mm]", dDepth));
                // The feed mode is stored as a double, like the other numeric parameters.
                int iFeedY = n.Parameter.Add(new NcPara("Vorschubynge [0=parallel/1=rechtwinkelig]", (double)iFeed));

                n.Typ = 1502;

                // The child node is created from n and collects every solid built below; it
                // becomes a client of n only at the end, after all its solids and parameters are
                // set.
                NcNode oClientK = new NcNode(n);
                oClientK.Name = "__Cutter_Depict";

                // Edge 1-2 group. A cross brick is always added, then end solids chosen by feed
                // mode. Its movements run in order: rotate by Winkel1, shift by RL, two
                // translations, then mirror by Winkel2. The two translations carry y offsets of
                // opposite sign and the same z offset.
                if (iEdge12 == 1)
                {
                    //Kreuz
                    Brivelin.CyNcStruct.Solids.SolidBrick oBrickKreuz = new Brivelin.CyNcStruct.Solids.SolidBrick(oClientK, "ChamferF_K", "ParaWid*10", "ParaHigh*10", "0");
                    oBrickKreuz.Movements.Add(new NcMovementRotationGRAD("Winkel1 [1/10 Grad]", "0", "0"));
                    oBrickKreuz.Movements.Add(new NcMovementTranslation("RL [mm]", "0", "0"));
                    // The z term ParaFeed*(ParaDepth-100)/2 + 100, read as plain arithmetic, is
                    // 100 when ParaFeed is 0. When ParaFeed is 1 it is ParaDepth/2 + 50; ParaDepth
                    // 20 gives -40 + 100 = 60, so z = -(ParaHigh/2 + 60)*10.
                    oBrickKreuz.Movements.Add(new NcMovementTranslation("0", "-(ParaDepth + ParaWid - ParaProcessingLength/2) *10", "-(ParaHigh/2 + ParaFeed*(ParaDepth-100)/2 +100)*10"));
                    oBrickKreuz.Movements.Add(new NcMovementTranslation("0", "(ParaDepth + ParaWid - ParaProcessingLength/2) *10",  "-(ParaHigh/2 + ParaFeed*(ParaDepth-100)/2 +100)*10"));
                    oBrickKreuz.Movements.Add(new NcMovementMirrow("Winkel2 [1/10 Grad]", "0", "0"));
                    // Every solid in this method is set to difference, and the child node itself
                    // is set the same way before it is attached.
                    oBrickKreuz.BooleanOperation = eBooleanOperation.eDifference;
                    int iKreuz1 = oClientK.Solids.Add(oBrickKreuz);

                    // End solids are added only for a positive length. A length of zero or below,
                    // within 1e-05, leaves just the cross brick for this edge.
                    if (iFeed == 0 && dProcessingLength > 1e-05)
                    {
                        // Parallel feed adds two cylinders. They differ only in the x offset of
                        // their second movement, ParaDepth*10 for this one and ParaDepth*10 +
                        // ParaWid + ParaProcessingLength for its partner, so the second sits
                        // further along x by ParaWid + ParaProcessingLength. Both go into the
                        // child node's solids.
                        Solids.SolidZylinder oZPlus = new Solids.SolidZylinder(n, "ParaFeed=0", "0", "ParaDepth*10", "1");
                        oZPlus.Movements.Add(new NcMovementRotationGRAD("Winkel1 [1/10 Grad]", "0", "0"));
                        oZPlus.Movements.Add(new NcMovementTranslation("ParaDepth*10", " ParaDepth + ParaWid \n-(ParaProcessingLength + ParaDepth)/2", "-(ParaHigh + ParaDepth)*10 /2 - 0.5"));
                        oZPlus.Movements.Add(new NcMovementTranslation("0", "(ParaDepth + ParaWid - ParaProcessingLength/2) *10",  "-(ParaHigh/2 + ParaFeed*(ParaDepth-100)/2 +100)*10"));
                        oZPlus.Movements.Add(new NcMovementMirrow("Winkel2 [1/10 Grad]", "0", "0"));
                        oZPlus.BooleanOperation = eBooleanOperation.eDifference;
                        oClientK.Solids.Add(oZPlus); 

                        Solids.SolidZylinder oZMinus = new Solids.SolidZylinder(n, "ParaFeed=0", "0", "ParaDepth*10", "1"); 
                        oZMinus.Movements.Add(new NcMovementRotationGRAD("Winkel1 [1/10 Grad]", "0", "0"));
                        oZMinus.Movements.Add(new NcMovementTranslation("ParaDepth*10 + ParaWid +\nParaProcessingLength", " ParaDepth + ParaWid \n-(ParaProcessingLength + ParaDepth)/2", "-(ParaHigh + ParaDepth)*10 /2 - 0.5"));
                        oZMinus.Movements.Add(new NcMovementTranslation("0", "(ParaDepth + ParaWid - ParaProcessingLength/2) *10",  "-(ParaHigh/2 + ParaFeed*(ParaDepth-100)/2 +100)*10"));
                        oZMinus.Movements.Add(new NcMovementMirrow("Winkel2 [1/10 Grad]", "0", "0"));
                        oZMinus.BooleanOperation = eBooleanOperation.eDifference;
                        oClientK.Solids.Add(oZMinus);
                    }
                    // The angled feed replaces the cylinders with two tilted bricks. The width
                    // 10*SQRT(2)*ParaFeed is about 14.14 when ParaFeed is 1, and the depth
                    // ParaDepth*SQRT(2)*10/2 is about 35.36 for depth 5.
                    if (iFeed == 1 && dProcessingLength > 1e-05)
                    {
                        Brivelin.CyNcStruct.Solids.SolidBrick oBrickD1 = new Brivelin.CyNcStruct.Solids.SolidBrick(oClientK, "ChamferF_K", "10*SQRT(2)*ParaFeed", "ParaHigh*10", "ParaDepth  *SQRT(2)*10/2");
                        // The brick is shifted, rotated by Winkel1 about the second axis, shifted
                        // again, and then given a fixed rotation of -450 about the first axis.
                        // This fixed rotation is the step that differs between the four edges,
                        // with -450, Winkel1, 1800 and 900.
                        oBrickD1.Movements.Add(new NcMovementTranslation("0", "-10*10*SQRT(2) *ParaDepth/2", "0"));
                        oBrickD1.Movements.Add(new NcMovementRotationGRAD("0", "Winkel1 [1/10 Grad]", "0"));
                        oBrickD1.Movements.Add(new NcMovementTranslation("0", "10*SQRT(2) *50", "-10*10*SQRT(2) *ParaDepth/2"));
                        oBrickD1.Movements.Add(new NcMovementRotationGRAD("-450", "0", "0"));
                        oBrickD1.Movements.Add(new NcMovementTranslation("0", "(ParaDepth + ParaWid - ParaProcessingLength/2) *10",  "-(ParaHigh/2 + ParaFeed*(ParaDepth-100)/2 +100)*10"));
                        oBrickD1.Movements.Add(new NcMovementMirrow("Winkel2 [1/10 Grad]", "0", "0"));
                        oBrickD1.BooleanOperation = eBooleanOperation.eDifference;
                        oClientK.Solids.Add(oBrickD1);
                          
                        Brivelin.CyNcStruct.Solids.SolidBrick oBrickD2 = new Brivelin.CyNcStruct.Solids.SolidBrick(oClientK, "ChamferF_K", "10*SQRT(2)*ParaFeed", "ParaHigh*10", "ParaDepth  *SQRT(2)*10/2");
                        oBrickD2.Movements.Add(new NcMovementTranslation("0", "-10*10*SQRT(2) *ParaDepth/2", "0"));
                        oBrickD2.Movements.Add(new NcMovementRotationGRAD("0", "Winkel1 [1/10 Grad]", "0"));
                        oBrickD2.Movements.Add(new NcMovementTranslation("0", "10*SQRT(2) *50", "-10*10*SQRT(2) *ParaDepth/2"));
                        oBrickD2.Movements.Add(new NcMovementRotationGRAD("-450", "0", "0"));
                        // The second diagonal brick repeats the first except for this placement,
                        // whose x offset matches the far cylinder's offset in the parallel branch.
                        oBrickD2.Movements.Add(new NcMovementTranslation("ParaDepth*10 + ParaWid +\nParaProcessingLength", "(ParaDepth + ParaWid - ParaProcessingLength/2) *10",  "-(ParaHigh/2 + ParaFeed*(ParaDepth-100)/2 +100)*10"));
                        oBrickD2.Movements.Add(new NcMovementMirrow("Winkel2 [1/10 Grad]", "0", "0"));
                        oBrickD2.BooleanOperation = eBooleanOperation.eDifference;
                        oClientK.Solids.Add(oBrickD2);
                    }
                }
                // Edge 2-3 group. It has the same structure as edge 1-2 but places its solids by
                // the y expression (ParaWid+ParaDepth)*10 + ParaHigh/2 + ParaDepth*10 instead of
                // edge 1-2's expression.
                if (iEdge23 == 1)
                {
                    Brivelin.CyNcStruct.Solids.SolidBrick oBrickKreuz = new Brivelin.CyNcStruct.Solids.SolidBrick(oClientK, "ChamferF_K", "ParaWid*10", "ParaHigh*10", "0");
                    oBrickKreuz.Movements.Add(new NcMovementRotationGRAD("Winkel1 [1/10 Grad]", "0", "0"));
                    oBrickKreuz.Movements.Add(new NcMovementTranslation("RL [mm]", "0", "0"));
                    // Here the two translations are built from different expressions rather than
                    // one expression with opposite signs, so they do not cancel in y.
                    oBrickKreuz.Movements.Add(new NcMovementTranslation("0", "-(ParaDepth+ParaWid)*10 - ParaHigh/2 -ParaProcessingLength/2*10", "-(ParaHigh/2 + ParaFeed*(ParaDepth-100)/2 +100)*10" ));
                    oBrickKreuz.Movements.Add(new NcMovementTranslation("0",  "(ParaWid+ParaDepth)*10 + (ParaHigh)/2+ParaDepth*10", "-(ParaHigh/2 + ParaFeed*(ParaDepth-100)/2 +100)*10" ));
                    oBrickKreuz.Movements.Add(new NcMovementMirrow("Winkel2 [1/10 Grad]", "0", "0"));
                    oBrickKreuz.BooleanOperation = eBooleanOperation.eDifference;
                    int iKreuz2 = oClientK.Solids.Add(oBrickKreuz);

                    if (iFeed == 0 && dProcessingLength > 1e-05)
                    {
                        Solids.SolidZylinder oXPlus = new Solids.SolidZylinder(n, "ParaFeed=0", "0", "ParaDepth*10", "1");
                        // The cylinders for this edge use a fixed rotation of -450 instead of
                        // Winkel1, and their y offset depends on ParaHigh rather than on the
                        // processing length.
                        oXPlus.Movements.Add(new NcMovementRotationGRAD("-450", "0", "0"));
                        oXPlus.Movements.Add(new NcMovementTranslation("ParaDepth*10", "-10*(ParaHigh/2 + ParaDepth) -0.5*10", "-(ParaHigh + ParaDepth)*10 /2 - 0.5"));
                        oXPlus.Movements.Add(new NcMovementTranslation("0",  "(ParaWid+ParaDepth)*10 + (ParaHigh)/2+ParaDepth*10", "-(ParaHigh/2 + ParaFeed*(ParaDepth-100)/2 +100)*10"));
                        oXPlus.Movements.Add(new NcMovementMirrow("Winkel2 [1/10 Grad]", "0", "0"));
                        oXPlus.BooleanOperation = eBooleanOperation.eDifference;
                        oClientK.Solids.Add(oXPlus);

                        Solids.SolidZylinder oXMinus = new Solids.SolidZylinder(n, "ParaFeed=0", "0", "ParaDepth*10", "1"); 
                        oXMinus.Movements.Add(new NcMovementRotationGRAD("-450", "0", "0"));
                        oXMinus.Movements.Add(new NcMovementTranslation("ParaDepth*10 + ParaWid +\nParaProcessingLength", "-10*(ParaHigh/2 + ParaDepth) -0.5*10", "-(ParaHigh + ParaDepth)*10 /2 - 0.5"));
                        oXMinus.Movements.Add(new NcMovementTranslation("0", "(ParaWid+ParaDepth)*10 + (ParaHigh)/2+ParaDepth*10", "-(ParaHigh/2 + ParaFeed*(ParaDepth-100)/2 +100)*10"));
                        oXMinus.Movements.Add(new NcMovementMirrow("Winkel2 [1/10 Grad]", "0", "0"));
                        oXMinus.BooleanOperation = eBooleanOperation.eDifference;
                        oClientK.Solids.Add(oXMinus);
                    }
                    if (iFeed == 1 && dProcessingLength > 1e-05)
                    {
                        Brivelin.CyNcStruct.Solids.SolidBrick oBrickD1 = new Brivelin.CyNcStruct.Solids.SolidBrick(oClientK, "ChamferF_K", "10*SQRT(2)*ParaFeed", "ParaHigh*10", "ParaDepth  *SQRT(2)*10/2");
                        oBrickD1.Movements.Add(new NcMovementTranslation("0", "-10*10*SQRT(2) *ParaDepth/2", "0"));
                        oBrickD1.Movements.Add(new NcMovementRotationGRAD("0", "Winkel1 [1/10 Grad]", "0"));
                        oBrickD1.Movements.Add(new NcMovementTranslation("0", "10*SQRT(2) *50", "-10*10*SQRT(2) *ParaDepth/2"));
                        // For this edge the fixed second rotation of the diagonal bricks is
                        // Winkel1, where edge 1-2 uses -450.
                        oBrickD1.Movements.Add(new NcMovementRotationGRAD("Winkel1 [1/10 Grad]", "0", "0"));
                        oBrickD1.Movements.Add(new NcMovementTranslation("0", "(ParaWid+ParaDepth)*10 + (ParaHigh)/2+ParaDepth*10", "-(ParaHigh/2 + ParaFeed*(ParaDepth-100)/2 +100)*10"));
                        oBrickD1.Movements.Add(new NcMovementMirrow("Winkel2 [1/10 Grad]", "0", "0"));
                        oBrickD1.BooleanOperation = eBooleanOperation.eDifference;
                        oClientK.Solids.Add(oBrickD1);

                        Brivelin.CyNcStruct.Solids.SolidBrick oBrickD2 = new Brivelin.CyNcStruct.Solids.SolidBrick(oClientK, "ChamferF_K", "10*SQRT(2)*ParaFeed", "ParaHigh*10", "ParaDepth  *SQRT(2)*10/2");
                        oBrickD2.Movements.Add(new NcMovementTranslation("0", "-10*10*SQRT(2) *ParaDepth/2", "0"));
                        oBrickD2.Movements.Add(new NcMovementRotationGRAD("0", "Winkel1 [1/10 Grad]", "0"));
                        oBrickD2.Movements.Add(new NcMovementTranslation("0", "10*SQRT(2) *50", "-10*10*SQRT(2) *ParaDepth/2"));
                        oBrickD2.Movements.Add(new NcMovementRotationGRAD("Winkel1 [1/10 Grad]", "0", "0"));
                        oBrickD2.Movements.Add(new NcMovementTranslation("ParaDepth*10 + ParaWid +\nParaProcessingLength", "(ParaWid+ParaDepth)*10 + (ParaHigh)/2+ParaDepth*10", "-(ParaHigh/2 + ParaFeed*(ParaDepth-100)/2 +100)*10" ));
                        oBrickD2.Movements.Add(new NcMovementMirrow("Winkel2 [1/10 Grad]", "0", "0"));
                        oBrickD2.BooleanOperation = eBooleanOperation.eDifference;
                        oClientK.Solids.Add(oBrickD2);
                    }
                }
                // Edge 3-4 group. It uses the same y placement as edge 2-3, but its z offsets use
                // ParaWid/2 where edges 1-2 and 2-3 use ParaHigh/2.
                if (iEdge34 == 1)
                {
                    Brivelin.CyNcStruct.Solids.SolidBrick oBrickKreuz = new Brivelin.CyNcStruct.Solids.SolidBrick(oClientK, "ChamferF_K", "ParaWid*10", "ParaHigh*10", "0");
                    oBrickKreuz.Movements.Add(new NcMovementRotationGRAD("Winkel1 [1/10 Grad]", "0", "0"));
                    oBrickKreuz.Movements.Add(new NcMovementTranslation("RL [mm]", "0", "0"));
                    // With ParaFeed 0 the z offset becomes -(ParaWid/2 + 100)*10. For example,
                    // ParaWid 40 gives -(20 + 100)*10 = -1200.
                    oBrickKreuz.Movements.Add(new NcMovementTranslation("0", "-(ParaDepth+ParaWid)*10 - ParaHigh/2 -ParaProcessingLength/2*10", "-(ParaWid/2 + ParaFeed*(ParaDepth-100)/2 + 100)*10"));
                    oBrickKreuz.Movements.Add(new NcMovementTranslation("0", "(ParaWid+ParaDepth)*10 + (ParaHigh)/2+ParaDepth*10", "-(ParaWid/2 + ParaFeed*(ParaDepth-100)/2 + 100)*10"));
                    oBrickKreuz.Movements.Add(new NcMovementMirrow("Winkel2 [1/10 Grad]", "0", "0"));
                    oBrickKreuz.BooleanOperation = eBooleanOperation.eDifference;
                    int iKreuz3 = oClientK.Solids.Add(oBrickKreuz);

                    if (iFeed == 0 && dProcessingLength > 1e-05)
                    {
                        Solids.SolidZylinder oYPlus = new Solids.SolidZylinder(n, "ParaFeed=0", "0", "ParaDepth*10", "1");
                        oYPlus.Movements.Add(new NcMovementRotationGRAD("Winkel1 [1/10 Grad]", "0", "0"));
                        // These cylinders have a z offset of 0 in their own placement step, and
                        // they rely on the following translation for their height.
                        oYPlus.Movements.Add(new NcMovementTranslation("ParaDepth*10", "-10*(ParaHigh/2 + ParaDepth) -0.5*10", "0"));
                        oYPlus.Movements.Add(new NcMovementTranslation("0", "(ParaWid+ParaDepth)*10 + (ParaHigh)/2+ParaDepth*10", "-(ParaWid/2 + ParaFeed*(ParaDepth-100)/2 + 100)*10"));
                        oYPlus.Movements.Add(new NcMovementMirrow("Winkel2 [1/10 Grad]", "0", "0"));
                        oYPlus.BooleanOperation = eBooleanOperation.eDifference;
                        oClientK.Solids.Add(oYPlus);

                        Solids.SolidZylinder oYMinus = new Solids.SolidZylinder(n, "ParaFeed=0", "0", "ParaDepth*10", "1"); 
                        oYMinus.Movements.Add(new NcMovementRotationGRAD("Winkel1 [1/10 Grad]", "0", "0"));
                        oYMinus.Movements.Add(new NcMovementTranslation("ParaDepth*10 + ParaWid +\nParaProcessingLength", "-10*(ParaHigh/2 + ParaDepth) -0.5*10", "0"));
                        oYMinus.Movements.Add(new NcMovementTranslation("0", "(ParaWid+ParaDepth)*10 + (ParaHigh)/2+ParaDepth*10", "-(ParaWid/2 + ParaFeed*(ParaDepth-100)/2 + 100)*10"));
                        oYMinus.Movements.Add(new NcMovementMirrow("Winkel2 [1/10 Grad]", "0", "0"));
                        oYMinus.BooleanOperation = eBooleanOperation.eDifference;
                        oClientK.Solids.Add(oYMinus);
                    }
                    if (iFeed == 1 && dProcessingLength > 1e-05)
                    {
                        Brivelin.CyNcStruct.Solids.SolidBrick oBrickD1 = new Brivelin.CyNcStruct.Solids.SolidBrick(oClientK, "ChamferF_K", "10*SQRT(2)*ParaFeed", "ParaHigh*10", "ParaDepth  *SQRT(2)*10/2");
                        oBrickD1.Movements.Add(new NcMovementTranslation("0", "-10*10*SQRT(2) *ParaDepth/2", "0"));
                        oBrickD1.Movements.Add(new NcMovementRotationGRAD("0", "Winkel1 [1/10 Grad]", "0"));
                        oBrickD1.Movements.Add(new NcMovementTranslation("0", "10*SQRT(2) *50", "-10*10*SQRT(2) *ParaDepth/2"));
                        // A fixed rotation of 1800 sets the tilt of the diagonal bricks for this
                        // edge.
                        oBrickD1.Movements.Add(new NcMovementRotationGRAD("1800", "0", "0"));
                        oBrickD1.Movements.Add(new NcMovementTranslation("0", "(ParaWid+ParaDepth)*10 + (ParaHigh)/2+ParaDepth*10", "-(ParaWid/2 + ParaFeed*(ParaDepth-100)/2 + 100)*10"));
                        oBrickD1.Movements.Add(new NcMovementMirrow("Winkel2 [1/10 Grad]", "0", "0"));
                        oBrickD1.BooleanOperation = eBooleanOperation.eDifference;
                        oClientK.Solids.Add(oBrickD1);

                        Brivelin.CyNcStruct.Solids.SolidBrick oBrickD2 = new Brivelin.CyNcStruct.Solids.SolidBrick(oClientK, "ChamferF_K", "10*SQRT(2)*ParaFeed", "ParaHigh*10", "ParaDepth  *SQRT(2)*10/2");
                        oBrickD2.Movements.Add(new NcMovementTranslation("0", "-10*10*SQRT(2) *ParaDepth/2", "0"));
                        oBrickD2.Movements.Add(new NcMovementRotationGRAD("0", "Winkel1 [1/10 Grad]", "0"));
                        oBrickD2.Movements.Add(new NcMovementTranslation("0", "10*SQRT(2) *50", "-10*10*SQRT(2) *ParaDepth/2"));
                        oBrickD2.Movements.Add(new NcMovementRotationGRAD("1800", "0", "0"));
                        oBrickD2.Movements.Add(new NcMovementTranslation("ParaDepth*10 + ParaWid +\nParaProcessingLength", "(ParaWid+ParaDepth)*10 + (ParaHigh)/2+ParaDepth*10", "-(ParaWid/2 + ParaFeed*(ParaDepth-100)/2 + 100)*10"));
                        oBrickD2.Movements.Add(new NcMovementMirrow("Winkel2 [1/10 Grad]", "0", "0"));
                        oBrickD2.BooleanOperation = eBooleanOperation.eDifference;
                        oClientK.Solids.Add(oBrickD2);
                    }
                }
                // Edge 4-1 group. It takes edge 1-2's y expression and edge 3-4's z expression,
                // built on ParaWid/2.
                if (iEdge41 == 1)
                {
                    Brivelin.CyNcStruct.Solids.SolidBrick oBrickKreuz = new Brivelin.CyNcStruct.Solids.SolidBrick(oClientK, "ChamferF_K", "ParaWid*10", "ParaHigh*10", "0");
                    oBrickKreuz.Movements.Add(new NcMovementRotationGRAD("Winkel1 [1/10 Grad]", "0", "0"));
                    oBrickKreuz.Movements.Add(new NcMovementTranslation("RL [mm]", "0", "0"));
                    oBrickKreuz.Movements.Add(new NcMovementTranslation("0", "-(ParaDepth + ParaWid - ParaProcessingLength/2) *10", "-(ParaWid/2 + ParaFeed*(ParaDepth-100)/2 + 100)*10" ));
                    oBrickKreuz.Movements.Add(new NcMovementTranslation("0", "(ParaDepth + ParaWid - ParaProcessingLength/2) *10", "-(ParaWid/2 + ParaFeed*(ParaDepth-100)/2 + 100)*10"));
                    oBrickKreuz.Movements.Add(new NcMovementMirrow("Winkel2 [1/10 Grad]", "0", "0"));
                    oBrickKreuz.BooleanOperation = eBooleanOperation.eDifference;
                    int iKreuz4 = oClientK.Solids.Add(oBrickKreuz);

                    if (iFeed == 0 && dProcessingLength > 1e-05)
                    {
                        Solids.SolidZylinder oMinusX = new Solids.SolidZylinder(n, "ParaFeed=0", "0", "ParaDepth*10", "1");
                        // As with edge 2-3, the cylinders use a fixed rotation of -450, and their
                        // z offset of 0 is left to the following translation.
                        oMinusX.Movements.Add(new NcMovementRotationGRAD("-450", "0", "0"));
                        oMinusX.Movements.Add(new NcMovementTranslation("ParaDepth*10", " ParaDepth + ParaWid \n-(ParaProcessingLength + ParaDepth)/2", "0" ));
                        oMinusX.Movements.Add(new NcMovementTranslation("0", "(ParaDepth + ParaWid - ParaProcessingLength/2) *10", "-(ParaWid/2 + ParaFeed*(ParaDepth-100)/2 + 100)*10" ));
                        oMinusX.Movements.Add(new NcMovementMirrow("Winkel2 [1/10 Grad]", "0", "0"));
                        oMinusX.BooleanOperation = eBooleanOperation.eDifference;
                        oClientK.Solids.Add(oMinusX);

                        Solids.SolidZylinder oPlusX = new Solids.SolidZylinder(n, "ParaFeed=0", "0", "ParaDepth*10", "1"); 
                        oPlusX.Movements.Add(new NcMovementRotationGRAD("-450", "0", "0"));
                        oPlusX.Movements.Add(new NcMovementTranslation("ParaDepth*10 + ParaWid +\nParaProcessingLength", " ParaDepth + ParaWid \n-(ParaProcessingLength + ParaDepth)/2", "0"));
                        oPlusX.Movements.Add(new NcMovementTranslation("0", "(ParaDepth + ParaWid - ParaProcessingLength/2) *10", "-(ParaWid/2 + ParaFeed*(ParaDepth-100)/2 + 100)*10"  ));
                        oPlusX.Movements.Add(new NcMovementMirrow("Winkel2 [1/10 Grad]", "0", "0"));
                        oPlusX.BooleanOperation = eBooleanOperation.eDifference;
                        oClientK.Solids.Add(oPlusX);
                    }
                    if (iFeed == 1 && dProcessingLength > 1e-05)
                    {
                        Brivelin.CyNcStruct.Solids.SolidBrick oBrickD1 = new Brivelin.CyNcStruct.Solids.SolidBrick(oClientK, "ChamferF_K", "10*SQRT(2)*ParaFeed", "ParaHigh*10", "ParaDepth  *SQRT(2)*10/2");
                        oBrickD1.Movements.Add(new NcMovementTranslation("0", "-10*10*SQRT(2) *ParaDepth/2", "0"));
                        oBrickD1.Movements.Add(new NcMovementRotationGRAD("0", "Winkel1 [1/10 Grad]", "0"));
                        oBrickD1.Movements.Add(new NcMovementTranslation("0", "10*SQRT(2) *50", "-10*10*SQRT(2) *ParaDepth/2"));
                        // A fixed rotation of 900 sets the tilt of the diagonal bricks for this
                        // edge.
                        oBrickD1.Movements.Add(new NcMovementRotationGRAD("900", "0", "0"));
                        oBrickD1.Movements.Add(new NcMovementTranslation("0", "(ParaDepth + ParaWid - ParaProcessingLength/2) *10", "-(ParaWid/2 + ParaFeed*(ParaDepth-100)/2 + 100)*10"));
                        oBrickD1.Movements.Add(new NcMovementMirrow("Winkel2 [1/10 Grad]", "0", "0"));
                        oBrickD1.BooleanOperation = eBooleanOperation.eDifference;
                        oClientK.Solids.Add(oBrickD1);

                        Brivelin.CyNcStruct.Solids.SolidBrick oBrickD2 = new Brivelin.CyNcStruct.Solids.SolidBrick(oClientK, "ChamferF_K", "10*SQRT(2)*ParaFeed", "ParaHigh*10", "ParaDepth  *SQRT(2)*10/2");
                        oBrickD2.Movements.Add(new NcMovementTranslation("0", "-10*10*SQRT(2) *ParaDepth/2", "0"));
                        oBrickD2.Movements.Add(new NcMovementRotationGRAD("0", "Winkel1 [1/10 Grad]", "0"));
                        oBrickD2.Movements.Add(new NcMovementTranslation("0", "10*SQRT(2) *50", "-10*10*SQRT(2) *ParaDepth/2"));
                        oBrickD2.Movements.Add(new NcMovementRotationGRAD("900", "0", "0"));
                        oBrickD2.Movements.Add(new NcMovementTranslation("ParaDepth*10 + ParaWid +\nParaProcessingLength", "(ParaDepth + ParaWid - ParaProcessingLength/2) *10", "-(ParaWid/2 + ParaFeed*(ParaDepth-100)/2 + 100)*10"));
                        oBrickD2.Movements.Add(new NcMovementMirrow("Winkel2 [1/10 Grad]", "0", "0"));
                        oBrickD2.BooleanOperation = eBooleanOperation.eDifference;
                        oClientK.Solids.Add(oBrickD2);
                    }
                }

                // Declares the child's parameters. Each reuses a label from n, starts at 0, and
                // carries a Para name; names such as ParaProcessingLength and ParaFeed are the
                // ones the solid expressions above refer to.
                int iPLen2 = oClientK.Parameter.Add(new NcPara("Radiale Maschinenposition [mm / 1/10 GradIK]", 0, "ParaRL"));
                oClientK.Parameter.Add(new NcPara("Bearbeitung Kante 1-2 [ja/nein]", 0, "ParaEdge12"));
                int iEdge122 = oClientK.Parameter.Add(new NcPara("Bearbeitung Kante 2-3 [ja/nein]", 0, "ParaEdge23"));
                int iEdge232 = oClientK.Parameter.Add(new NcPara("Bearbeitung Kante 3-4 [ja/nein]", 0, "ParaEdge34"));
                int iDepth2 = oClientK.Parameter.Add(new NcPara("Bearbeitung Kante 4-1 [ja/nein]", 0, "ParaEdge41"));
                int iPLen3 = oClientK.Parameter.Add(new NcPara("Bearbeitungslänge [mm]", 0, "ParaProcessingLength"));
                oClientK.Parameter.Add(new NcPara("Dornlänge [mm]", 0, "ParaDim"));
                // Unlike the other entries, the depth entry's third argument is the expression
                // ParaDepth*10 rather than a bare name.
                int idepth22 = oClientK.Parameter.Add(new NcPara("Tiefe [mm]", 0, "ParaDepth*10"));
                int iFeedY2 = oClientK.Parameter.Add(new NcPara("Vorschubynge [0=parallel/1=rechtwinkelig]", 0, "ParaFeed"));
                // These last two entries have no counterpart among n's parameters.
                oClientK.Parameter.Add(new NcPara("Zwischenwertwert P1", 0, "ParaP1"));
                oClientK.Parameter.Add(new NcPara("Reserve", 0, "ParaReserve"));

                // The whole cutter child is set to difference, matching the solids it contains.
                oClientK.BooleanOperation = eBooleanOperation.eDifference;
                // The cutter is attached only after all its solids and parameters exist, so n is
                // complete by the time it is returned.
                int iClientK = n.Clients.Add(oClientK);


                return n;
            }
            catch
            {
                // Any exception during construction discards the partly built node and returns
                // null, so callers cannot tell which step failed.
                return null;
            }
        }
    }
}
