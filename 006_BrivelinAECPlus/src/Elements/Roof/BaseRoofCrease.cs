/*
 * Implements a roof crease element that keeps its crease data in a RoofCreaseProperties entry of
 * objectProps and rebuilds the child elements below it: roof surfaces, purlins, battens, rafters,
 * trimmer joints, tiles, drag contours and openings. ConstructSolidGeometry is the main path. It
 * first sets tempGlobalMatrix and its inverse with CalcCurrentMatrix, then fills the parallel
 * local and global surface lists, and then rebuilds or removes the dependent children. For free
 * timber work it goes on to CreateOrUdatePurlins, CreateOrUdateBattens and ComputeRoofRafters, in
 * that order. Existing children are mostly matched to newly computed axes or surfaces by list
 * position, and elements flagged as manual are kept or only repositioned. Most steps catch their
 * own exceptions and only log a warning, so a failed step leaves earlier results in place.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.Drawing;
using System.Diagnostics;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Tools;
using Brivelin.PrilaZo;

using Brivelin.CyGUI;
using Brivelin.CyGUI.Controls;
using Brivelin.CySolid;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;
using Brivelin.MeltaBex;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Controls;
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyAEC.Materials;

using Brivelin.AECPlus.Elements.Common;
using Brivelin.AECPlus.GeoTools;
using Brivelin.AECPlus.BatiRoof;
using Brivelin.AECPlus.Elements.Beams;

using GarmeZo;
using SL = A.SL;

namespace Brivelin.AECPlus.Elements.Roof
{
	#region class BaseRoofCrease
	/// <summary>
	/// Zusammenfassung für BaseRoof.
	/// </summary>
	[Serializable()]
	public class BaseRoofCrease : AECRoofPartialElement
	{
		#region spezif. members

        // aktuelle Verarbeitungspfade (vorbereitete Balkenachsen) für Tmp.bearb.
        // vorbereitete Pfettenachsen für Verarbeitung
        internal RayXYZArray tempRafterAxisList;
        // vorbereitete Pfettenachsen für Verarbeitung
        internal RayXYZArray tempPurlinAxisList;

        // Koordinatenelemente zm Umschalten zwischen lokalen u. globalen Koordinaten
        internal Matrix34 tempGlobalMatrix;
        /// <summary>
        /// Inverse of tempGlobalMatrix. CalcCurrentMatrix always sets the two together, and
        /// ComputeRoofSurfaceParameters relies on this inverse to map surfaces into crease-local
        /// coordinates, so the pair must be refreshed before that method runs.
        /// </summary>
        internal Matrix34 tempGlobalMatrixInv;
        /// <summary>
        /// The local and global surface lists are kept parallel: entry i of the local list is entry
        /// i of the global list expressed through tempGlobalMatrixInv. Both are replaced together
        /// by ComputeRoofSurfaceParameters and ClearChildSurfaces.
        /// </summary>
        internal Poly3List tempLocalSurfaceList = new Poly3List();
        internal Poly3List tempGlobalSurfaceList = new Poly3List();

        #endregion 

        #region constructor

		/// <summary>
		/// Erstellt einen BaseRoofCrease-Datensatz.
		/// </summary>
        public BaseRoofCrease(Document doc, RoofCreaseProperties props)
            : base(doc)
		{
			// The crease data is stored only through objectProps; the CreaseProperties getter
			// finds it again by type on each access, so every later use of CreaseProperties.Data
			// depends on this entry.
			objectProps.Add(props);

		}

		/// <summary>
		/// BaseCrease-Konstruktor zum Klonen.
		/// </summary>
		/// <param name="src">Quell-Roof-Objekt</param>
		public BaseRoofCrease(BaseRoofCrease src) : base(src)
        {
		}

		/// <summary>
		/// Erstellt einen BaseRoofCrease-Datensatz.
		/// </summary>
        public BaseRoofCrease(SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            : base(info, context)
		{
		}
		#endregion constructor

        #region overrides

        /// <summary>
		/// Serialisieren.
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		public override void GetObjectData(SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
		{
			// Only the base data is written. The temp fields are working state that
			// CalcCurrentMatrix and ComputeRoofSurfaceParameters rebuild on the next geometry
			// construction.
			base.GetObjectData (info, context);
		}

		/// <summary>Rekonstruiert nach dem Laden/Einfügen der Datenstruktur.</summary>
		public override void OnReconstructReferences()
		{
			// The base references are rebuilt before the crease-specific links. An exception from
			// either step is only logged as a warning, so loading continues with possibly unlinked
			// crease data.
			try
			{
				// rekonstruiert eigene Elemente
				base.OnReconstructReferences();

				// rekonstruiert eigene Elemente (Geometrieklasse)
				ReconstructCreaseReferences();

			}
			catch(Exception e)
			{
				Logging.Log(this, SL.L(210040), e, LoggingType.Warning);
			}
		}

		/// <summary>Rekonstruiert nach dem Laden/Einfügen der Datenstruktur.</summary>
		protected void ReconstructCreaseReferences()
		{
			try
			{
				// Without a BaseRoofSection parent (for example while the element is detached),
				// the crease data is left unlinked and the method returns silently.
				BaseRoofSection sectionParent = Parent as BaseRoofSection;
				if(sectionParent == null) 
					return;

				Brivelin.AECPlus.BatiRoof.Section section = sectionParent.SectionProperties.Data;
				Brivelin.AECPlus.BatiRoof.Crease crease = this.CreaseProperties.Data;
				// The crease data is pointed at its section's data and at this element's guid
				// before crease.OnReconstructReferences is called, so that call runs with both
				// links already set.
				crease.ParentSection = section;
				crease.BaseObjectReference = this.ObjectGuid;
				crease.OnReconstructReferences();
			}
			catch(Exception e)
			{
				Logging.Log(this, SL.L(210040), e, LoggingType.Warning);
			}
		}

		/// <summary>
		/// Liest die Klon-Sicht.
		/// </summary>
		/// <returns></returns>
        public override object Clone()
        {
            // Each clone receives a fresh guid, so a clone and its source never share an object
            // identity; CloneUndo below sets no new guid.
            return new BaseRoofCrease(this) { objectGuid = Guid.NewGuid() };
        }

		/// <summary>
		/// Liest die Klon-Sicht.
		/// </summary>
		/// <returns></returns>
		public override object CloneUndo()
		{
            // Goes through CloneWithChildren, so the undo copy takes the child elements along,
            // unlike Clone, which uses only the copy constructor.
            return this.CloneWithChildren(null, true, null, true) as BaseRoofCrease;
        }

        /// <summary>
        /// Fügt Element als Kind-Elemente ein.
        /// \param	childElement	eingefügtes Kind-Element
        /// </summary>
        public override int AddChildElement(IAECElement childElement, bool undoRedo)
        {
            try
            {
                // A drag contour child is given the battens' FirstLathingDistance before it is
                // inserted. Other child types pass straight through to the base.
                BaseRoofDragg roofDragPoly = childElement as BaseRoofDragg;
                if (roofDragPoly != null)
                {
                    roofDragPoly.DraggProps.FirstDistance = CreaseProperties.Data.Battens.FirstLathingDistance;
                }
            }
            catch (Exception e)
            {
                // A failure while setting the distance is only logged; the child is still added by
                // the base call below.
                Logging.Log(this, SL.L(210087), e, LoggingType.Warning);
            }

            return base.AddChildElement(childElement, undoRedo);
        }
        #endregion

        #region private

        /// <summary>
        /// Builds a beam matrix from the placement's Transform and aligns it with rayAxis. When the
        /// ray points against the matrix's local x direction (negative dot product), the ray is
        /// reversed in place: Org moves to the old end and Dir is negated. For example, Org (7,0,0)
        /// with Dir (-5,0,0) against x (1,0,0) becomes Org (2,0,0) with Dir (5,0,0), the same
        /// segment. The caller's ray is therefore changed. The matrix is then combined with a
        /// translation of lambda along local x, where lambda comes from GetLambdaPlumb on the
        /// matrix origin, its x=1 point and the ray origin.
        /// </summary>
        private Matrix34 CalcBeamMatrix(RayXYZ rayAxis, A.PurlinPlacement statInfo)
        {
            Matrix34 matrix = new Matrix34(statInfo.Transform);
            // globale Orientierung der Balkenachse
            Vector3 beamDir = matrix.MultNormalNotNormalize(new Vector3(1.0, 0.0, 0.0));

            // ist evtl. die Balkenachse gedreht (wegen Geometrie)
            double angle = Vector3.DotProduct(Vector3.Normalize(rayAxis.Dir), beamDir);
            // The dot product uses the normalized ray direction against the raw matrix x vector,
            // so only its sign decides the flip; a value of exactly 0 keeps the ray as it is.
            if (angle < 0.0)
            {
                rayAxis.Org = rayAxis.Org + rayAxis.Dir;
                rayAxis.Dir *= -1.0;
            }

            // Basismatrix korrigieren und horizontal verschieben
            Vector3 posBase = matrix.Origin;    // Koordinaten aus BaseMatrix
            Vector3 dirBase = matrix.MultPointX(1.0);   // Koordinaten aus BaseMatrix
            Vector3 posRay = rayAxis.Org;       // Koordinaten aus BeamMatrix
            double lambda = Vector3.GetLambdaPlumb(posBase, dirBase, posRay);   // Lot fällen
            matrix = Matrix34.Translation(lambda, 0.0, 0.0) * matrix;
            return matrix;
        }

        /// <summary>
        /// Repositions an existing purlin without resetting its length or end processing. It copies
        /// the cross section and name from the placement, then shifts baseMatrix along its own x
        /// axis by the plumb lambda of the beam's current origin, so the beam keeps its place along
        /// the axis while taking the base orientation. It then transforms the Bough and rebuilds
        /// the solid. It returns false only when an exception was caught and logged.
        /// </summary>
        private bool ComputeBeamMatrix(BeamPurlin bp, Matrix34 baseMatrix, A.PurlinPlacement statInfo)
        {
            try
            {
                // Querschnitt ermitteln
                BaseNcBeamProperties beamProps = bp.BeamProperties;
                beamProps.Width = statInfo.Purlin.Size.x;      // Breite
                beamProps.Height = statInfo.Purlin.Size.y;     // Höhe
                beamProps.Name = statInfo.Purlin.Name;	// Name

                // Matrix korrigieren u. horizontal verschieben
                Matrix34 currBMatrix = bp.Bough.Matrix;
                // The lambda is measured from the Bough's current origin, not from a ray origin,
                // which is what keeps a manually edited beam's position along the axis.
                Matrix34 beamMatrix = Matrix34.Translation(Vector3.GetLambdaPlumb(baseMatrix.Origin, baseMatrix.MultPointX(1.0), currBMatrix.Origin), 0.0, 0.0) * baseMatrix;

                // KON transformieren, AufmEle ermitteln & Geometrie erstellen
                bool res = bp.Bough.TransformCoordinates(true, beamMatrix);
                bp.ConstructSolidGeometry();

                // The result of TransformCoordinates is not examined; success here only means that
                // no exception occurred.
                return true;
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Warning);
                return false;
            }
        }

        /// <summary>
        /// Places the purlin for axis rayFix. It reuses the bEList entry at the same index when one
        /// exists and otherwise creates and adds a new purlin. It returns null only when an edited
        /// beam cannot be repositioned. Precondition: the ray Tag is a PurlinPlacement.
        /// </summary>
        private BeamPurlin ComputePurlin(RayXYZArray rayAxisArray, int rayFix, BaseObjectCollList bEList)
        {
            BeamPurlin bp = null;

            // The cast requires every entry of Rays to be a RayXYZ, and the placement comes from
            // the ray's Tag; CalcBeamMatrix below may reverse this ray inside the array.
            RayXYZ rayAxis = (RayXYZ)rayAxisArray.Rays[rayFix];
            A.PurlinPlacement statInfo = rayAxis.Tag as A.PurlinPlacement;

            // BalkenMatrix ermitteln
            Matrix34 matrix = CalcBeamMatrix(rayAxis, statInfo);

            // Material ermitteln
            Brivelin.CyAEC.Materials.AECMaterial currMaterial = null;

            // The material is taken from the nearest AECRoofElement ancestor. Without one, or for
            // a placement Kind other than 1, 2 or 3, currMaterial stays null and is passed as null
            // to CopyMaterialFrom.
            AECRoofElement parRoof = FindParent(typeof(AECRoofElement)) as AECRoofElement;
            if (parRoof != null)
            {
                int matIndex = -1;
                // Kind is mapped to a fixed slot in the roof's Materials list; the slot numbers
                // are used as given.
                switch (statInfo.Kind)
                {
                    case 1:
                        matIndex = 4;
                        break;
                    case 2:
                        matIndex = 0;
                        break;
                    case 3:
                        matIndex = 8;
                        break;
                    default:
                        break;
                }
                if (matIndex >= 0)
                {
                    currMaterial = parRoof.RoofProps.Materials[matIndex] as Brivelin.CyAEC.Materials.AECMaterial;
                }
            }

            // Balken ermitteln
            if (rayFix < bEList.Count)
            {
                // Existing beams are paired with axes by index, not by geometry, so the beam at
                // position rayFix in bEList is reused for the axis at position rayFix.
                bp = bEList[rayFix] as BeamPurlin;

                // Geometrie ist manuell bzw. korrigiert -> nur transformieren u. Min/Maxpunkte
                if (bp.IsManuel(ComponentManuelFlags.geometrical))
                {
                    // A geometrically manual beam keeps its length, material and end processing
                    // and is only re-placed through ComputeBeamMatrix; its ray and placement are
                    // not linked back to it in this branch.
                    if (!ComputeBeamMatrix(bp, matrix, statInfo))
                        return null;
                }
                else
                {
                    // Querschnitt ermitteln
                    BaseNcBeamProperties beamProps = bp.BeamProperties;
                    // A beam that is not manual is fully reset: its section, material and length
                    // are taken from the placement and the ray length, and its clients are cleared
                    // before CNC_InitBeamEnds reinitializes the ends.
                    beamProps.Width = statInfo.Purlin.Size.x;      // Breite
                    beamProps.Height = statInfo.Purlin.Size.y;     // Höhe
                    beamProps.Name = statInfo.Purlin.Name;	// Name

                    // Holzart übernehmen
                    bp.CopyMaterialFrom(currMaterial);

                    // mit Standard-Länge setzen
                    bp.Bough.SetParaDouble(SL.L(199092), rayAxis.Dir.Length);
                    bp.Bough.Clients.Clear();
                    bp.Bough.CNC_InitBeamEnds();

                    // KON transformieren, AufmEle ermitteln & Geometrie erstellen
                    bool res = bp.Bough.TransformCoordinates(true, matrix);
                    bp.ConstructSolidGeometry();

                    // Links the ray's origin to the beam's Bough and the placement to the beam, so
                    // later users of the axis list can reach the created element.
                    rayAxis.Org.Tag = bp.Bough;

                    // Referenz merken
                    statInfo.NodeElement = bp;
                }
	        }
	        else
	        {            // neue Pfette erstellen

                // Querschnitt ermitteln
                BaseNcBeamProperties beamProps = new BaseNcBeamProperties(typeof(BeamPurlin),
                                              eNcBeamTypes.FreeTimber, true /* braucht Z-Zugabe */);
                beamProps.Width = statInfo.Purlin.Size.x;      // Breite
                beamProps.Height = statInfo.Purlin.Size.y;     // Höhe
                beamProps.Name = statInfo.Purlin.Name;	// Name

                // A new purlin's length is the length of the ray direction vector, because after
                // CalcBeamMatrix the ray's Dir spans the whole axis from Org.
                bp = new BeamPurlin(Document, matrix, rayAxis.Dir.Length, beamProps);

                // Holzart übernehmen
                bp.CopyMaterialFrom(currMaterial);

                // Geometrie nur lokal erstellen (OK für Übergabe und Visualisierung)
                bp.ConstructSolidGeometry();

                // Referenz merken
                rayAxis.Org.Tag = bp.Bough;
                statInfo.NodeElement = bp;

                // The new purlin is inserted as a child of this crease with undoRedo false; it is
                // also the value returned to the caller.
                AddChildElement(bp, false);
	        }

	        return bp;
        }


        /// <summary>
        /// Returns true when a plumb point from either end of one axis onto the other axis is
        /// reported by GetPlumbPoint as crossing, with tolerance 0.0001. For each direction it
        /// tests Org first and tests End only when the Org call succeeded without crossing. The
        /// computed lambdas and plumb point are not used for the result.
        /// </summary>
        private bool   comparePlumbPointPar(RayXYZ Axis1, RayXYZ Axis2)
	    {
		    double  plumbEps=0.0001;            // Geometrie-Eps
		    double  plumbLam1=0.0, plumbLam2=0.0;
		    bool    plumbCross1=false, plumbCross2=false;
		    Vector3 plumbAxis = null;

		
		    if(RayXYZ.GetPlumbPoint(Axis1, Axis2.Org, plumbEps, ref plumbAxis, ref plumbLam1, ref plumbCross1))
		    {
			   if(plumbCross1 == true)		
				   return true;		
			
			    if(RayXYZ.GetPlumbPoint(Axis1, Axis2.End, plumbEps, ref plumbAxis, ref plumbLam2, ref plumbCross2))
			    {		
				   if(plumbCross2 == true)		
					   return true;
			    }
		    }
		
		    // The same test is repeated the other way round, with Axis1's end points dropped onto
		    // Axis2, so the result does not depend on the order of the arguments.
		    if (RayXYZ.GetPlumbPoint(Axis2, Axis1.Org, plumbEps, ref plumbAxis, ref plumbLam1, ref plumbCross1))
		    {
			   if(plumbCross1 == true)     return true;		
			
			    if(RayXYZ.GetPlumbPoint(Axis2, Axis1.End, plumbEps, ref plumbAxis, ref plumbLam2, ref plumbCross2))
			    {
				   if(plumbCross2 == true)		return true;
			    }
		    }

		
		    return false;
	    }

        /// <summary>
        /// Matches the existing purlins of one axis group (text attribute axisText, height
        /// attribute axisHeight) to the planned axes of kind axisType with Flag set and Index equal
        /// to axisHeight. Each purlin that is kept or created is added to ExElement; the caller
        /// uses that list to spare these beams from removal. Existing purlins that are not manual
        /// and are beyond the number of axes are left out of ExElement.
        /// </summary>
        private void TempAdaptPurlins(int axisType, string axisText, int axisHeight, BaseObjectCollList BEList, ref BaseObjectCollList ExElement)
        {
            try
            {
                // Without planned purlin axes nothing is matched or kept.
                if (tempPurlinAxisList == null)
                    return;

                // zsgestellten Achsenauswahl (Traufe, First, Kehle, Pfette ohne bzw. mit best. Höhe)
                int ax_Height = -1;

                // bisher synchronisierte Balken
                BaseObjectCollList axisElList = new BaseObjectCollList();


                // sichten welche Elemente passen (Auswahl von Achsen)
                foreach (BeamPurlin bp in BEList)
                {
                    // The text attribute is compared case-insensitively with axisText. The height
                    // attribute must also parse and be equal to axisHeight, so a beam that lacks
                    // either attribute never joins axisElList.
                    NcAttribute attr = bp.Bough.Attributes.Find(SL.L(210118));
                    if (attr != null)
                    {
                        if (String.Compare(axisText, attr.mVal, true) == 0)
                        {
                            // gleiche Achse -> Pfette mit best. Höhe prüfen
                            if (bp.Bough.Attributes.GetValue(SL.L(210131), ref ax_Height))
                            {
                                if (axisHeight == ax_Height)
                                {
                                    axisElList.Add(bp);
                                }
                            }
                        }
                    }
                }


                // gültige Pfettenachsen (Traufe, First, Kehle, Pfette mit best. Höhe) ermitteln
                RayXYZArray axisList = new RayXYZArray();
                foreach (RayXYZ ray in tempPurlinAxisList.Rays)
                {
                    A.PurlinPlacement nl = ray.Tag as A.PurlinPlacement;

                    // Rays are filtered by placement Kind, Flag and Index. A Tag that is not a
                    // PurlinPlacement makes nl null and the resulting exception ends the whole
                    // method in the catch below.
                    if (nl.Kind == axisType && true == nl.Flag)
                    {
                        // gleiche Achse -> Pfette mit best. Höhe prüfen
                        if (nl.Index == axisHeight)
                        {
                            axisList.Add(ray);
                        }
                    }
                }
                

                // vorhandene Pfetten anpassen -> maximalwerte übernehmen
                if (axisElList.Count > 0)
                {
                    // The remapping below runs only when there are more axes than existing beams
                    // and at least one of those beams is geometrically manual.
                    if (axisList.Rays.Count > axisElList.Count)
                    {
                        // es gibt vorhandene Balken große Überstände --> Modifizieren
                        bool modify = false;
                        
                        foreach (BeamPurlin bp in axisElList)
                        {
                            if(bp.IsManuel(ComponentManuelFlags.geometrical))
                            {
                                modify = true;
                                break;
                            }
                        }
                        // Each existing beam gets a ray built from its matrix origin and its local
                        // x direction scaled by its stored length parameter, and the first axis
                        // that comparePlumbPointPar matches is kept. For example, with 3 axes and
                        // 2 beams of which one is manual, axisList shrinks to at most 2 rays. Two
                        // beams can select the same axis, and a beam that matches no axis adds
                        // nothing.
                        if (modify)
                        {
                            // alle vorhandenen BalkenLängen ermitteln
                            RayXYZArray rayArray = new RayXYZArray();
                            double  longLength = 0.0;
                            foreach (BeamPurlin bp in axisElList)
                            {
                                Matrix34 bMatrix = bp.Bough.Matrix;
                                longLength = bp.Bough.Parameter.FindDouble(SL.L(199092));
                                RayXYZ ray = new RayXYZ(false, bMatrix.Origin, bMatrix.MultNormalNotNormalize(Vector3.unitX * longLength));

                                foreach (RayXYZ trdAxis in axisList.Rays)
                                {
                                    if(comparePlumbPointPar(ray, trdAxis))
                                    {
                                        rayArray.Add(trdAxis);
                                        break;
                                    }
                                }                                
                            }
                            // Achsen übernehmen
                            axisList = rayArray;
                        }                        
                    }
                }

                // Pfetten anlegen
                BaseObjectCollList newPurlins = new BaseObjectCollList();
                for(int idx=0; idx < axisList.Count; idx++)
                {
                    A.PurlinPlacement nl = axisList.Item(idx).Tag as A.PurlinPlacement;
                    // Positions below the count of existing beams first check for manual beams; a
                    // geometrically manual or rotated beam is kept as it is, re-tagged, and the
                    // index continues without calling ComputePurlin.
                    if (idx < axisElList.Count)
                    {
                        // Pfette ggf. rotieren
                        BeamPurlin bp = axisElList[idx] as BeamPurlin;
                        if (bp.IsManuel(ComponentManuelFlags.geometrical) || bp.IsManuel(ComponentManuelFlags.rotated))
                        {
                            int exElIdx = ExElement.Add(bp);
                            int newPrIdx = newPurlins.Add(bp);

                            bp.Bough.Attributes.Set(new NcAttribute(SL.L(210118), axisText, false));
                            NcAttribute attrHeight = bp.Bough.Attributes.Set(new NcAttribute(SL.L(210131), nl.Index.ToString(), false));

                            // A beam that is only geometrically manual is repositioned against the
                            // first axis of the group (index 0), not against the axis at idx. A
                            // rotated beam only gets its solid rebuilt, so its orientation is
                            // kept.
                            if (!bp.IsManuel(ComponentManuelFlags.rotated))
                            {
                                // RotationsWert berechnen
                                RayXYZ axis = axisList.Item(0) as RayXYZ;
                                A.PurlinPlacement nlFirst = axis.Tag as A.PurlinPlacement;
                                ComputeBeamMatrix(bp, CalcBeamMatrix(axis, nlFirst), nlFirst);
                            } 
                            else
                            {
                                // nur Visu erzeugen
                                bp.ConstructSolidGeometry();
                            }
                            continue;
                        }
                    }

                    // Beams that are not manual, and axes beyond the existing beams, go through
                    // ComputePurlin, which reuses axisElList[idx] or creates and adds a new
                    // purlin.
                    BeamPurlin pBP = ComputePurlin(axisList, idx, axisElList);
                    if (pBP != null)
                    {
                        int exElIdx = ExElement.Add(pBP);
                        int newPrIdx = newPurlins.Add(pBP);
                        // The axis text and height attributes are written on every placed purlin,
                        // so the filter at the top of this method finds it again on the next run.
                        NcAttribute attr = pBP.Bough.Attributes.Set(new NcAttribute(SL.L(210118), axisText, false));
                        NcAttribute attrHeight = pBP.Bough.Attributes.Set(new NcAttribute(SL.L(210131), nl.Index.ToString(), false));
                    }

                }

                // Existing beams beyond the number placed are handled here. Manual ones are kept
                // and tagged with the first axis's Index. Ones that are not manual are left out of
                // ExElement, so the caller removes them. For example, 1 axis and 2 beams that are
                // not manual: index 0 is reused and index 1 is removed.
                if (newPurlins.Count < axisElList.Count)
                {
                    for (int idx = newPurlins.Count; idx < axisElList.Count; idx++)
                    {
                        BeamPurlin bp = axisElList[idx] as BeamPurlin;
                        if(bp != null)
                        {
                            if (bp.IsManuel(ComponentManuelFlags.geometrical) || bp.IsManuel(ComponentManuelFlags.rotated))
                            {
                                RayXYZ rayFirstAxis = axisList.Item(0) as RayXYZ;
                                A.PurlinPlacement nlFirst = rayFirstAxis.Tag as A.PurlinPlacement;
                                bool ok=false;

                                if (bp.IsManuel(ComponentManuelFlags.rotated))
                                {
                                    // nur Visu erzeugen
                                    ok = true;
                                    bp.ConstructSolidGeometry();
                                }
                                else
                                {
                                    // RotationsWert berechnen
                                    ok = ComputeBeamMatrix(bp, CalcBeamMatrix(rayFirstAxis, nlFirst), nlFirst);
                                }
                                // A manual leftover beam is kept only when repositioning succeeded
                                // or it is rotated; if ComputeBeamMatrix fails, the beam is not
                                // added to ExElement.
                                if (ok)
                                {
                                    NcAttribute attr = bp.Bough.Attributes.Set(new NcAttribute(SL.L(210118), axisText, false));
                                    NcAttribute attrHeight = bp.Bough.Attributes.Set(new NcAttribute(SL.L(210131), nlFirst.Index.ToString(), false));
                                    int pos = ExElement.Add(bp);
                                }
                            }
                        }
                    }
                }
            }
            catch(Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Warning);
            }
        }
        
        private void TempAdaptEavesPurlins(BaseObjectCollList ExElement, ref BaseObjectCollList NewElement)
        {
            // Eaves group: placement kind 1 with height index 0.
            TempAdaptPurlins(1, SL.L(210150), 0, ExElement, ref NewElement);
        }

        private void TempAdaptIntermediatePurlins(BaseObjectCollList ExElement, ref BaseObjectCollList NewElement)
        {
            // One call for each entry in the crease's Purlins list; the loop index is the height
            // value that must match both the beam attribute and the placement Index.
            for (int idx = 0; idx < CreaseProperties.Data.Purlins.Count; idx++)
            {
                TempAdaptPurlins(2, SL.L(210175), idx, ExElement, ref NewElement);
            }
        }

        private void TempAdaptRidgePurlins(BaseObjectCollList ExElement, ref BaseObjectCollList NewElement)
        {
            // Ridge group: placement kind 3 with height index 0.
            TempAdaptPurlins(3, SL.L(210194), 0, ExElement, ref NewElement);
        }


        /// <summary>
        /// Synchronizes the BeamPurlin children with tempPurlinAxisList and does nothing while that
        /// list is null. In the verge case it removes every purlin, manual ones included.
        /// </summary>
        internal void CreateOrUdatePurlins()
        {
            try
            {
                if (tempPurlinAxisList == null)
                    return;

                BaseObjectCollList newPurlins = new BaseObjectCollList();

                // vorhandene Felemente
                BaseObjectCollList exElement = FindChildren(typeof(BeamPurlin), false);

                
                if (CreaseProperties.Data.IsVerge)
                {
                    // bei Ortgang keine Pfetten einfügen -> löschen vorhandener
                    foreach (CyCore.BaseObject bo in exElement)
                    {
                        RemoveChildElement(bo as AECElement, false);
                    }
                }
                else
                {
                    // With planned axes, every existing purlin starts out as a candidate for
                    // removal. The three adapt passes fill deletedElements with the beams they
                    // kept or created, and those are taken off newPurlins. Whatever no pass
                    // claimed is then removed; for example, 4 existing purlins of which the passes
                    // keep 3 leaves 1 to remove.
                    if (tempPurlinAxisList.Count > 0)
                    {
                        // feste Achsen (Traufe, First, Kehle, Pfette mit Höhe) Balken übergeben
                        newPurlins.AddRange(exElement);

                        if (CreaseProperties.Data.IsVerge == false)
                        {
                            // ungenutzte Balken löschen
                            BaseObjectCollList deletedElements = new BaseObjectCollList();
                            Line3 refEdge = (this.FindParent(typeof(BaseRoofSection)) as BaseRoofSection).SectionProperties.Data.ReferenceEdge;
                            // The passes run in a fixed order (eaves, intermediate rows, ridge),
                            // all against the same exElement list taken before any change; each
                            // pass filters it by its own axis attributes.
                            TempAdaptEavesPurlins(exElement, ref deletedElements); // Traufe
                            TempAdaptIntermediatePurlins(exElement, ref deletedElements);  // Pfetten
                            TempAdaptRidgePurlins(exElement, ref deletedElements);  // First
                            foreach (CyCore.BaseObject bo in deletedElements)
                            {
                                newPurlins.Remove(bo);
                            }
                        }

                        // verwerfen der überzähligen Gespäre
                        if (newPurlins.Count > 0)
                        {
                            foreach (CyCore.BaseObject bo in newPurlins)
                            {
                                RemoveChildElement(bo as AECElement, false);
                            }
                        }
                    }
                    else
                    {
                        // Pfetten löschen, außer individuelle
                        foreach (BeamPurlin bp in exElement)
                        {
                            if (!bp.IsManuel(ComponentManuelFlags.geometrical))
                            {
                                RemoveChildElement(bp, false);
                            }
                        }
                    }
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Warning);
            }
        }

        /// <summary>
        /// Only empties the crease's RoofWindowList when it exists; nothing is added to it here.
        /// </summary>
        internal void UpdateOpeningList()
        {
            try
            {
                BaseObjectCollList release = CreaseProperties.Data.RoofWindowList;
                if (release != null)
                {
                    release.Clear();
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Warning);
            }
        }

        /// <summary>
        /// Removes points from the surface in two cases. A point with a later point within 0.0001
        /// of it is removed, so of a group of near-equal points the last copy stays. A point that
        /// lies on the segment between its cyclic neighbours is also removed; index 0 uses the last
        /// point as predecessor and the last index uses point 0 as successor. Removal happens only
        /// after the scan, so neighbours are always taken from the unchanged list, and two
        /// collinear points in a row can both be dropped. Returns false only after a caught
        /// exception.
        /// </summary>
        private bool RemoveIncompleteCutPoints(GarmeZo.GarmeZoSurface roofSurface)
        {
            try
            {
                List<GarmeZo.GarmeZoEdge> eliminationPoints = new List<GarmeZo.GarmeZoEdge>();

                // mehrfach vorkommende Punkte entfernen
                for (int idx = 0; idx < roofSurface.PointCount; idx++)
                {
                    GarmeZo.GarmeZoEdge edge = roofSurface.Points[idx] as GarmeZo.GarmeZoEdge;
                    for (int dblIdx = idx + 1; dblIdx < roofSurface.PointCount; dblIdx++)
                    {
                        GarmeZo.GarmeZoEdge edgeDbl = roofSurface.Points[dblIdx] as GarmeZo.GarmeZoEdge;
                        if (edge.NearEqual(edgeDbl, 0.0001))
                        {
                            eliminationPoints.Add(edge);
                            break;
                        }
                    }
                    if (eliminationPoints.IndexOf(edge) < 0)
                    {
                        // Punkt liegt auf Verbindungslinie 
                        GarmeZo.GarmeZoEdge prev = null;
                        if (idx == 0)
                        {
                            prev = roofSurface.Points[roofSurface.PointCount - 1] as GarmeZo.GarmeZoEdge;
                        }
                        else
                        {
                            prev = roofSurface.Points[idx - 1] as GarmeZo.GarmeZoEdge;
                        }

                        GarmeZo.GarmeZoEdge succ = null;
                        if (idx == roofSurface.PointCount - 1)
                        {
                            succ = roofSurface.Points[0] as GarmeZo.GarmeZoEdge;
                        }
                        else
                        {
                            succ = roofSurface.Points[idx + 1] as GarmeZo.GarmeZoEdge;
                        }

                        if (edge.OnLineSegment(prev, succ))
                        {
                            eliminationPoints.Add(edge);
                        }
                    }
                }

                // Torkanten entfernen
                foreach (GarmeZo.GarmeZoEdge edge in eliminationPoints)
                {
                    roofSurface.Points.Remove(edge);
                }

                return true;
            }
            catch(Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Warning);
                return false;
            }
        }

        /// <summary>
        /// ruft alle vorh./abh. Dachflächen und korrigiert Koordinaten.
        /// </summary>
        internal virtual void CreateOrUpdateRoofSurfaces()
        {
            // Forwards with BaseRoofSurface as the child type; the overloads below are virtual, so
            // derived creases can supply another surface type.
            this.CreateOrUpdateRoofSurfaces(typeof(BaseRoofSurface));
        }

        internal virtual BaseRoofSurface CreateRoofSurface(GarmeZo.GarmeZoSurface targetSurface)
        {
            // Factory hook for new surfaces; each new surface gets fresh RoofSurfaceProperties
            // with 0 as second argument.
            return new BaseRoofSurface(this.Document, new RoofSurfaceProperties(typeof(BaseRoofSurface), 0), targetSurface);
        }

        internal virtual Brivelin.AECPlus.Elements.Beams.BeamRafter CreateRafter(Document document, Matrix34 matrix, double length, Brivelin.AECPlus.Elements.Beams.BaseNcBeamProperties beamProps)
        {
            return new Brivelin.AECPlus.Elements.Beams.BeamRafter(document, matrix, length, beamProps);
        }

        internal virtual Brivelin.AECPlus.Elements.Beams.BeamRafter CreateRafter(Document document, Brivelin.AECPlus.Elements.Beams.BaseNcBeamProperties beamProps)
        {
            return new Brivelin.AECPlus.Elements.Beams.BeamRafter(document, beamProps);
        }

        /// <summary>
        /// Pairs the crease's computed surfaces with the existing surface children, which come from
        /// ComponentBaseUtils.FindChildrenOnlyNotGeometricManuel, by index. Existing element i
        /// receives surface i and rebuilds its solid, extra surfaces become new children, and
        /// surplus elements are removed. For example, 2 elements and 3 surfaces give 2 updates and
        /// 1 new child; 4 elements and 1 surface give 1 update and 3 removals.
        /// </summary>
        internal void CreateOrUpdateRoofSurfaces(Type childType)
        {
            try
            {
                // aktuell vorhandene Dachflächen erfassen
                BaseObjectCollList existsSurfaceElements = ComponentBaseUtils.FindChildrenOnlyNotGeometricManuel(this, childType, false);

                // die aktuelle Elementanzahl
                int curSurfNum = 0;

                if (this.CreaseProperties.Data.IsVerge == true)
                {
                    // hier: nur ein Surface Element
                    this.InsertRoofSurfacesOnVerge(existsSurfaceElements);
                    // For a verge, only index 0 is kept, so the loop below removes every other
                    // existing surface element.
                    curSurfNum = 1;
                }
                else
                {
                    // "Fremd"-/Unterkonstruktion bzw. temporärer Bearbeitungsbereich
                    Poly3List actRoofSurfaces = this.GetRoofSurfaces();
                    if (actRoofSurfaces != null)
                    {
                        for (int expIdx = 0; expIdx < actRoofSurfaces.Count; expIdx++)
                        {
                            // überprüfung/anpassung der vorhandenen Elemente
                            if (expIdx < existsSurfaceElements.Count)
                            {
                                // (evtl. vorhandene) Negativ-Öffnungen beachten
                                BaseRoofSurface baseRoofSurface = existsSurfaceElements[expIdx] as BaseRoofSurface;
                                baseRoofSurface.RoofSurface = actRoofSurfaces[expIdx] as GarmeZo.GarmeZoSurface;
                                baseRoofSurface.ConstructSolidGeometry();
                                continue;
                            }

                            BaseRoofSurface newSurface = this.CreateRoofSurface(actRoofSurfaces[expIdx] as GarmeZo.GarmeZoSurface);
                            int pos = this.AddChildElement(newSurface, false);
                            newSurface.ConstructSolidGeometry();
                        }
                    }

                    curSurfNum = actRoofSurfaces.Count;
                }

                // zu viele vorhandene Flächen entfernen
                for (int expIdx = curSurfNum; expIdx < existsSurfaceElements.Count; expIdx++)
                {
                    this.RemoveChildElement(existsSurfaceElements[expIdx] as AECElement, false);
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Warning);
            }
        }

        /// <summary>
        /// Takes the surfaces from the lower double-roof crease reference when the crease has a
        /// double roof and that reference is set, skipping null surfaces. Otherwise it takes the
        /// crease's own GetSurfaces. When a double roof has no bottom reference, only a trace line
        /// is written and the own surfaces are used.
        /// </summary>
        internal virtual Poly3List GetRoofSurfaces()
        {
            try
            {
                Brivelin.AECPlus.BatiRoof.Crease crease = this.CreaseProperties.Data;

                if (crease.WithDoubleRoof)
                {
                    // Grate und Lattung auf unterer Konterlattung
                    if (crease.DoubleRoofCreaseReferenceBottom != null)
                    {
                        GarmeZoCreaseBase drBottomC1Crease = crease.DoubleRoofCreaseReferenceBottom;

                        Poly3List l_SurfaceList = new Poly3List();
                        int maxSurface = drBottomC1Crease.GetSurfaceCount();
                        for (int curSurface = 0; curSurface < maxSurface; curSurface++)
                        {
                            GarmeZoSurface c1Surface = drBottomC1Crease.GetSurface(curSurface);
                            if (c1Surface != null)
                            {
                                l_SurfaceList.Add(c1Surface);
                            }
                        }

                        return l_SurfaceList;
                    }
                    else
                    {
                        Trace.WriteLine(SL.L(210223));
                    }
                }

                // ohne Unterdach
                return crease.GetSurfaces();
            }
            catch
            {
                // Any exception while reading the double-roof surfaces also falls back to the
                // crease's own surfaces.
                return this.CreaseProperties.Data.GetSurfaces();
            }
        }

        /// <summary>
        /// A verge has exactly one surface element, and its RoofSurface is null: a new one is
        /// created with null, or the first existing one is reset to null. Other existing elements
        /// are left to the caller's removal loop.
        /// </summary>
        protected void InsertRoofSurfacesOnVerge(BaseObjectCollList existsSurfaceElements)
        {
            try
            {
                // Ortgang hat nur eine Dachfläche
                if (existsSurfaceElements.Count < 1)
                {
                    // neue einfügen

                    // fester Kennung für die Auswertungsbearbeitung
                    BaseRoofSurface roof2Dsurface = new BaseRoofSurface(this.Document, new RoofSurfaceProperties(typeof(BaseRoofSurface), 0), null);
                    this.AddChildElement(roof2Dsurface, false);
                    roof2Dsurface.ConstructSolidGeometry();
                }
                else
                {
                    // (evtl. vorhandene) Öffnungen versorgen - nicht unterstützt!
                    BaseRoofSurface baseRoofSurface = existsSurfaceElements[0] as BaseRoofSurface;
                    baseRoofSurface.RoofSurface = null;
                    baseRoofSurface.ConstructSolidGeometry();
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Warning);
            }
        }

        /// <summary>
		/// ruft alle vorh./abh. Elemente auf Dachlatten und passt ggf. geometr. Parameter an.
		/// </summary>
        internal void CreateOrUdateBattens()
        {
            try
            {
                Brivelin.AECPlus.BatiRoof.Crease crease = this.CreaseProperties.Data;

                // stippt-/sichtbereite einstellungsfreie Bauteile
                if (crease.Typ == eCreaseTyp.NotUsed || crease.Typ == eCreaseTyp.Linear)
                    return;

                int curRoofBattensNum = 0;

                BaseObjectCollList existsBattensElements = this.FindChildren(typeof(BeamBattens), false);
                BaseObjectCollList existsDachfElements = this.FindChildren(typeof(BaseRoofSurface), false);

                // Lattungen und Konterlatten ?
                if (crease.Battens.CreateBattens)
                {
                    if (!crease.IsVerge)
                    {
                        // Dachfläche vorhanden -> Lattung/-en erstellen
                        if (existsDachfElements.Count > 0)
                        {
                            if (existsBattensElements.Count < 1)
                            {
                                // neue einfügen
                                BaseNcBeamProperties battenBeamProps = new BaseNcBeamProperties(typeof(BeamBattens),
                                                                                           eNcBeamTypes.RoofBattens, true);
                                // A new battens beam takes its section from the crease's lath
                                // width and height and its name from a resource string.
                                battenBeamProps.Width = crease.Battens.LathWidth;
                                battenBeamProps.Height = crease.Battens.LathHeight;
                                battenBeamProps.Name = ResourceHelper.GetString(SL.L(192102));

                                BeamBattens battens = new BeamBattens(this.Document, battenBeamProps);
                                this.AddChildElement(battens, false);
                                battens.ConstructSolidGeometry();

                                // eine Latte/Konterlatte angelegt
                                curRoofBattensNum = 1;

                            }
                            else
                            {
                                (existsBattensElements[0] as BeamBattens).ConstructSolidGeometry();
                                curRoofBattensNum = 1;
                            }
                        }
                    }
                }

                // überflüssige Bauteile rauswerfen
                for (int idx = existsBattensElements.Count - 1; idx >= curRoofBattensNum; idx--)
                {
                    this.RemoveChildElement(existsBattensElements[idx] as AECElement, false);
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Warning);
            }
        }

        internal virtual RayXYZArray ClippAxisList(RayXYZArray axisList, GarmeZoSurface roof2Dsurface)
        {
            // Virtual hook so derived creases can replace the clipping; here it forwards to
            // AxisClipping.
            return AxisClipping.ClippAxisList(axisList, roof2Dsurface);
        }

        /// <summary>
        /// Matches existing rafters to the computed axes. A copy of rafterElements serves as a pool
        /// so that removals do not change the caller's list. Each axis takes the first pooled
        /// rafter whose Parent equals the Parent of the placement's Rafter, which means matching is
        /// by parent and by pool order, not by geometry. A matched rafter leaves the pool, so each
        /// existing rafter serves at most one axis.
        /// </summary>
        private void FixRafter(RayXYZArray axisList, BaseObjectCollList rafterElements)
        {
            BaseObjectCollList staticRafterElements = new BaseObjectCollList(rafterElements);

            // vorh. Kantholze anpassen
            for (int axisNum = 0; axisNum < axisList.Count; axisNum++)
            {
                A.RafterPlacement statInfo = axisList.Item(axisNum).Tag as A.RafterPlacement;

                BeamRafter matchRafter = null;

                // If the placement or its rafter has no usable Parent, the exception is swallowed
                // and the axis is treated as unmatched.
                try
                {
                    // muss an ein Dach gehören
                    foreach (BeamRafter birTemp in staticRafterElements)
                    {
                        if (statInfo.Rafter.Parent.Equals(birTemp.Parent))
                        {
                            matchRafter = birTemp;
                            break;
                        }
                    }
                }
                catch
                {
                    matchRafter = null;
                }

                if (matchRafter != null)
                {

                    BeamRafter bRafter = matchRafter as BeamRafter;

                    // Balken vorhanden
                    if (bRafter.Equals(statInfo.Rafter) == false)
                    {
                        // Eigenschaften übergeben
                        bRafter.BeamProperties.CopyValuesFrom(statInfo.Rafter.BeamProperties);

                        // lokale Transformationsmatrix
                        NcTree nctree = new NcTree();
                        bRafter.Bough = nctree.Root.AddClient(statInfo.Node);
                        // Achsenfelder, anhand derer gebaut wurde
                        statInfo.Rafter = bRafter;
                    }
                    else
                    {
                        // neue lokale Transformationsmatrix
                        NcTree nctree = new NcTree();
                        bRafter.Bough = nctree.Root.AddClient(statInfo.Node);
                    }


                    // als verwendet kennzeichnen
                    staticRafterElements.Remove(matchRafter);
                }
                else
                {
                    // Material übernehmen / create new rafter
                    BaseNcBeamProperties beamProps = new BaseNcBeamProperties(statInfo.Rafter.BeamProperties,
                                                                            statInfo.Node);
                    BeamRafter matchNewRafter = this.CreateRafter(Document, beamProps);
                    matchNewRafter.Document = Document;
                    int pos = (statInfo.Rafter.Parent as AECElement).AddChildElement(matchNewRafter, false);
                }
            }
        }

        internal BaseNcBeamProperties GetTrimmerJointBeamProperties(Builders.RoofJointFlags flags)
        {
            // Default trimmer joint properties come from the flags' beam assembly and jointing
            // type only.
            return BeamTrimmerJoint.GetDefaultProperties(flags.currentBeamAssembly, flags.jointingType);
        }

        private void DeleteUnUsedRafters(RayXYZArray globPointList, BaseObjectCollList rafterElements)
        {
            RoofStaticalStructure.DeleteUnUsedRafters(this, globPointList, rafterElements);
        }

        public BaseRoofShape ParentRoofShape
        {
            // The ancestor search runs on every access; callers that use it repeatedly search
            // repeatedly.
            get { return this.FindParent(typeof(BaseRoofShape)) as BaseRoofShape; }
        }

        /// <summary>
        /// Returns null when there is no roof shape ancestor. Otherwise it merges the geometrically
        /// manual rafters (searched recursively) into the shape's rafter axes. Each tagged axis
        /// that has a collinear ray within dTol, itself tagged and lying on the axis per
        /// LineAboutLine, has its placement's rafter collected and its Tag cleared. Cleared axes
        /// are the ones that later processing in the roof no longer handles.
        /// </summary>
        public BaseObjectCollList GetDoubleRaftersManuel(double dTol)
        {
            if (ParentRoofShape == null)
                return null;

            // alle vorhandenen AECBaseObjekte der Dachgeometrie
            BaseObjectCollList actRafters = this.FindChildren(typeof(BeamRafter), true);
            BaseObjectCollList geomRafters = new BaseObjectCollList();
            foreach (BeamRafter rafter in actRafters)
            {
                if (rafter.IsManuel( ComponentManuelFlags.geometrical) == true)
                {
                    geomRafters.Add(rafter);
                }
            }
            RoofStaticalStructure rs = new RoofStaticalStructure(ParentRoofShape);

            // liefert alle Balkenachsen der Pfannendeckung
            RayXYZArray axisList = rs.ComputeMergedRoofRafter(this, geomRafters);

            BaseObjectCollList fixGRList = new BaseObjectCollList();
            // die ermittelten Balkenachsen adaptieren
            foreach (RayXYZ rayAxis in axisList.Rays)
            {
                if (rayAxis.Tag != null)
                {
                    RayXYZ ray = rs.FindCollinearRay(rayAxis, axisList, dTol);
                    if (ray != null && ray.Tag != null)
                    {
                        if (RayXYZ.LineAboutLine(ray, rayAxis, dTol))
                        {
                            // genau bzw. übereinstimmend mit einem Raferkern
                            A.RafterPlacement statInfo = rayAxis.Tag as A.RafterPlacement;
                            if (statInfo != null && statInfo.Rafter != null)
                            {
                                int pos = fixGRList.Add(statInfo.Rafter);
                            }

                            // die Achse (Sparrenkern) wird im Dachprozess nicht mehr bearbeitet
                            rayAxis.Tag = null;
                        }
                    }
                }
            }

            return fixGRList;
        }

        internal virtual BaseObjectCollList ChildRafterElements(bool recursive, Type type)
        {
            // The type argument is passed to FindChildren as its third argument; the rafter type
            // is fixed.
            return this.FindChildren(typeof(BeamRafter), recursive, type);
        }

        /// <summary>
        /// fügt anhand den vorhandenen Dachf.-Kanten Sparrenkerne ein.
        /// </summary>
        internal void ComputeRoofRafters()
        {
            // Berechnung der Struktur erfolgt im Dachgeometrieelement
            tempRafterAxisList = new RayXYZArray();

            // vorhandene löschen
            BaseObjectCollList funcDoubleRafters = this.ChildRafterElements(true, typeof(BaseDoubleRoofCrease));

            BaseObjectCollList actFunctionalRafters = new BaseObjectCollList();
            BaseObjectCollList geomRafters = new BaseObjectCollList();

            // die für die statischen Analysen haben ggf. eine statisch wirkende Achse
            foreach (BeamRafter birTemp in funcDoubleRafters)
            {
                if (birTemp.IsManuel(ComponentManuelFlags.geometrical))
                {
                    int pos = geomRafters.Add(birTemp);
                    continue;
                }

                int pos2 = actFunctionalRafters.Add(birTemp);
            }

            // vorhandene Ortgangsteine
            BaseObjectCollList cutElements = ComponentBaseUtils.FindChildrenOnlyNotGeometricManuel(this, typeof(BeamTrimmerJoint), true);
            BaseObjectCollList cutPointList = new BaseObjectCollList();
            foreach (BeamTrimmerJoint btrimmer in cutElements)
            {
                // unterscheidung gebogen u. abgeschnitten
                if (btrimmer.IsTiePieceTrimmer == false)
                {
                    int pos = cutPointList.Add(btrimmer);
                }
            }

            // vorhandene Hilfen
            RoofStaticalStructure staticStructure = new RoofStaticalStructure(this.FindParent(typeof(BaseRoofShape)) as AECRoofElement);
            // vorhandene Sparren-Punkte
            RayXYZArray globPointList = new RayXYZArray();      // StartPunkte = globalen Koordinaten
            // Stat. Berechnung vorbereiten
            RayXYZArray axisList = staticStructure.ComputeRoofRafter(this, actFunctionalRafters, geomRafters, cutPointList,
                                           globPointList);


            if (axisList != null)
            {
                // vorhandene Elemente anpassen
                FixRafter(axisList, actFunctionalRafters);
            }
            else
            {
                // A null result is treated as no axes, so every functional rafter is removed by
                // the loop below.
                axisList = new RayXYZArray();
            }

            // default kann noch erkannt werden, wenn alle vorh. Balken übernommen u. angepasst wurden
            tempRafterAxisList = axisList;


            // sparetage Balken entfernen
            for (int idx = axisList.Count; idx < actFunctionalRafters.Count; idx++)
            {
                AECElement ae = actFunctionalRafters[idx] as AECElement;
                AECElement parElement = ae.Parent as AECElement;
                if (parElement != null)
                {
                    parElement.RemoveChildElement(ae, false);
                }
            }

            // vorhandene überflüssige Balken entfernen
            if (globPointList != null)
            {
                DeleteUnUsedRafters(globPointList, cutPointList);
            }
            else
            {
                globPointList = new RayXYZArray();
            }

            // sparetage Balken entfernen
            for (int idx = globPointList.Count; idx < cutPointList.Count; idx++)
            {
                AECElement ae = cutPointList[idx] as AECElement;
                AECElement parElement = ae.Parent as AECElement;
                if (parElement != null)
                {
                    parElement.RemoveChildElement(ae, false);
                }
            }
        }

        internal void UpdateBeamArea()
        {
            // Every beam area below this crease, searched recursively, rebuilds its solid.
            BaseObjectCollList beamAreaList = this.FindChildren(typeof(BaseBeamArea), true);
            foreach (BaseBeamArea beamarea in beamAreaList)
            {
                // Geomtrie erstellen
                beamarea.ConstructSolidGeometry();
            }
        }

        internal virtual BaseObjectCollList ChildSurfaceElements(bool recursive)
        {
            // Virtual so derived creases can choose which surfaces feed the temp lists.
            return this.FindChildren(typeof(BaseRoofSurface), recursive);
        }

        /// <summary>
		/// erstellt alle Dachflächen und berechnet die anderen temp. Felder.
		/// </summary>
        internal void ComputeRoofSurfaceParameters()
        {
            tempLocalSurfaceList = new Poly3List();
            tempGlobalSurfaceList = new Poly3List();

            foreach (BaseRoofSurface roofSurface in this.ChildSurfaceElements(true))
            {
                if (roofSurface.RoofSurface != null)
                {
                    GarmeZoSurface surfaceLocal = roofSurface.GetRoofSurface(this.tempGlobalMatrixInv);
                    if(surfaceLocal!=null)
                    {
                        int nLoc = this.tempLocalSurfaceList.Add(surfaceLocal);
                        int nGlob = this.tempGlobalSurfaceList.Add(roofSurface.RoofSurface);
                    }
                }
            }
        }

        /// <summary>
        /// Drops the crease's temporary surface lists before its surfaces are made anew.
        /// </summary>
        internal void ClearChildSurfaces()
        {
            // Replaces the lists instead of clearing them, so any holder of the old list objects
            // keeps the previous contents.
            tempLocalSurfaceList = new Poly3List();
            tempGlobalSurfaceList = new Poly3List();
        }

        /// <summary>
        /// Takes the temporary surface lists again from the child surfaces, in the crease's
        /// current matrix.
        /// </summary>
        internal void UpdateSurfaceChildren()
        {
            // The matrix must be recomputed before the surface lists, because the local conversion
            // uses its inverse.
            this.CalcCurrentMatrix();
            this.ComputeRoofSurfaceParameters();
        }

        /// <summary>
        /// Sets the global matrix and its inverse together from GetGlobalMatrix; it has to be
        /// repeated whenever the crease matrix or the roof level changes, otherwise the temp
        /// surface lists are computed in outdated coordinates.
        /// </summary>
        internal void CalcCurrentMatrix()
        {
            // zur Umrechnung alle Dachflächenelemente in einheitliche Koordinaten zum "Ausschneiden"
            this.tempGlobalMatrix = this.GetGlobalMatrix();
            this.tempGlobalMatrixInv = Matrix34.Invert(this.tempGlobalMatrix);
        }

        public RayXYZArray GetEdges(bool withHoles)
        {
            RayXYZArray rayArray = new RayXYZArray();

            // Reads the live RoofSurface of direct surface children only and passes withHoles
            // through; surfaces without geometry or without edges add nothing.
            foreach (BaseRoofSurface roofSurface in this.FindChildren(typeof(BaseRoofSurface), false))
            {
                if (roofSurface.RoofSurface != null)
                {
                    RayXYZArray rayRoofSurface = roofSurface.RoofSurface.GetEdges(withHoles);
                    if (rayRoofSurface != null)
                        rayArray.AddRange(rayRoofSurface);
                }
            }

            return rayArray;
        }

        /// <summary>
        /// ermitteln und übergeben aller Dachflächenkanten (  in 'globalen Koordinaten', C1 erwartet 'lokale' ).
        /// </summary>
        internal RayXYZArray DachflaechenKantenToC1_lokCoordAlt(bool withHoles)
        {
            // Unlike GetEdges, this reads tempGlobalSurfaceList, so it reflects the last
            // ComputeRoofSurfaceParameters run, including surfaces found recursively.
            RayXYZArray rayArray = new RayXYZArray();

            foreach (GarmeZoSurface roofSurface in this.tempGlobalSurfaceList)
            {
                RayXYZArray rayRoofSurface = roofSurface.GetEdges(withHoles);
                if (rayRoofSurface != null)
                    rayArray.AddRange(rayRoofSurface);
            }

            return rayArray;
        }

        #endregion

        #region Ab hier übernommene Methoden

        // Daten einholen bzw. überprüfen

        public Brivelin.CyCore.Collections.BaseObjectCollList GetSurfaceElements()
        {
            // Only direct surface children are returned.
            return this.FindChildren(typeof(BaseRoofSurface), false);
        }

        /// <summary>
        /// Erstellt die Geometrie der Dachfläche und ihrer abhängigen Elemente.
        /// </summary>
        public override void ConstructSolidGeometry()
        {
            try
            {
                this.ClearSolidGeometry();
                this.CalcCurrentMatrix();
                this.ComputeRoofSurfaceParameters();

                // abhängige Elemente (Ziegel, Traufen, Öffnungen) sammeln
                BaseObjectCollList childElements = new BaseObjectCollList();
                childElements.AddRange(this.FindChildren(typeof(BaseRoofTileSeperate), false));
                childElements.AddRange(this.FindChildren(typeof(BaseRoofDragg), false));
                childElements.AddRange(this.FindChildren(typeof(RoofOpening), false));

                // A verge keeps no tile, drag or opening children; they are removed from this
                // element without undo.
                if (CreaseProperties.Data.IsVerge)
                {
                    // Ortgang hat keine abhängigen Elemente
                    foreach (AECElement element in childElements)
                    {
                        this.RemoveChildElement(element, false);
                    }
                }
                else
                {
                    foreach (AECElement element in childElements)
                    {
                        element.ConstructSolidGeometry();
                    }
                }

                // Abbund: Pfetten, Lattung und Sparren aktualisieren
                BaseRoofShape roofShape = this.FindParent(typeof(BaseRoofShape)) as BaseRoofShape;
                if (roofShape != null && roofShape.ShapeProps.IsFreeTimberWork)
                {
                    this.CreateOrUdatePurlins();
                    this.CreateOrUdateBattens();
                    this.ComputeRoofRafters();
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Warning);
            }
        }

        protected override void OnBaseObjectNotification(BaseObjectEventArgs eventArgs)
        {
            // Adds nothing to the base notification handling.
            base.OnBaseObjectNotification(eventArgs);
        }

        /// <summary>
        /// Acts only inside a BaseRoofShape and only when data is a BaseBeamArea, which is then
        /// rebuilt; sender is not used.
        /// </summary>
        public override void RebuildTree(AECElement sender, object data)
        {
            try
            {
                if (this.FindParent(typeof(BaseRoofShape)) is BaseRoofShape)
                {
                    BaseBeamArea beamArea = data as BaseBeamArea;
                    if (beamArea != null)
                    {
                        beamArea.RebuildTree(null, null);
                    }
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, SL.L(210316), e, LoggingType.Warning);
            }
        }

        // Methoden für Unterkonstruktion !

        /// <summary>
		/// ermittelt umschließende Punkte aller Dachpolygone inkl. Eps.
		/// </summary>
        private Brivelin.CyMath.Collections.Vector3List FirstCalcEaveDragPoints()
        {
            Vector3List eavesDragVectors = new Vector3List();
            Poly3List dragPolies = new Poly3List();

            BaseObjectCollList raw2DDragList = FindChildren(typeof(BaseRoofDragg), false);
            if (raw2DDragList.Count < 1)
                return eavesDragVectors;

            foreach (BaseRoofDragg crd in raw2DDragList)
            {
                Poly2 dPoly = BaseRoofDragg.GetContourPoly(crd.DraggProps, this, false);
                if (dPoly != null)
                {
                    int pos = dragPolies.Add(new Poly3(dPoly));
                }
            }
            // The union is only computed for two or more contours; a single contour is used as it
            // is.
            if (dragPolies.Count > 1)
            {
                // Fläche durch Überschneidung beliebiger Form

                Poly3List pl2 = C1Poly3W.Union(dragPolies);
                dragPolies = pl2;
            }

            // Half-width of the clipping rectangle. With Overhang 0.5 the corners are
            // (-10000,-0.5), (-10000,10000), (10000,10000) and (10000,-0.5), so the difference
            // keeps only what lies below y = -0.5 (or outside the x range).
            double xMinMax = 10000.0;

            // DummyPoly-Punkte definieren
            double yDrgPoly = -(CreaseProperties.Data.Overhang);

            // Polygon definieren, geringes Übermass vorsehen
            Poly3 clipPoly = new Poly3();
            int pos1 = clipPoly.Points.Add(new Vector3(-xMinMax, yDrgPoly, 0.0));
            int pos2 = clipPoly.Points.Add(new Vector3(-xMinMax, xMinMax, 0.0));
            int pos3 = clipPoly.Points.Add(new Vector3(xMinMax, xMinMax, 0.0));
            int pos4 = clipPoly.Points.Add(new Vector3(xMinMax, yDrgPoly, 0.0));

            Poly3List clipPolySet = new Poly3List();
            int posClip = clipPolySet.Add(clipPoly);
            Poly3List clippPl3 = new Poly3List();

            foreach (Poly3 pl3 in dragPolies)
            {
                Poly3List clippPolyList = C1Poly3W.Difference(pl3, clipPolySet);
                foreach (Poly3 finPoly in clippPolyList)
                {
                    // Pieces with fewer than 3 points are discarded as degenerate.
                    if (finPoly.Points.Count > 2)
                    {
                        int pos5 = clippPl3.Add(finPoly);
                    }
                }
            }
            if (clippPl3.Count < 1)
            {
                return eavesDragVectors;
            }

            // lokales System Dachflächenpolygone = globales; -(CreaseSkirtDist) nach unten verschoben, Ausschnitt finden
            foreach (Poly3 pl3 in clippPl3)
            {
                // linkesten Punkt an den Anfang
                double minDistance = 1.0e+99;
                Vector3 cutperp = null;

                foreach (Vector3 pos in pl3.Points)
                {
                    // Points count as lying on the cut line within 0.00001 in y; among them the
                    // smallest x wins.
                    if ((Util.Abs((pos.y) - yDrgPoly) < 0.00001) &&
                        (pos.x < minDistance))
                    {
                        minDistance = pos.x;
                        cutperp = pos;
                    }
                }

                // One piece without a point on the cut line ends the whole method with the still
                // empty list, even if other pieces are valid.
                if (cutperp == null)
                {
                    return eavesDragVectors;
                }

                // Punktliste mit neuem Beginn aufbauen
                ReorderAndMoveHead(pl3, cutperp);

            }

            // Polygone sortieren (Shellsort) links -> rechts
            if (clippPl3.Count > 1)
            {
                // Array für die zu sortierenden Punkte
                Vector2[] vDrgPoly = new Vector2[clippPl3.Count];

                // zu sortierende Daten ergänzen
                for (int idx = 0; idx < vDrgPoly.Length; idx++)
                {
                    // Each sort key is the x of a piece's first point, with the piece carried in
                    // the Vector2 Tag so it can be rebuilt in order afterwards.
                    vDrgPoly[idx] = new Vector2(clippPl3[idx].Points[0].x, 0.0, clippPl3[idx]);
                }

                // Temporäres Element
                Vector2 actTempVector2 = new Vector2();
                object tempObject = null;

                int size = clippPl3.Count;
                // Shell sort with gaps size/2, size/4 down to 1. A swap copies the coordinates
                // through actTempVector2 and swaps the Tags separately, because CopyValuesFrom is
                // used for the values. First points at x 5, -2 and 3 end up in the order -2, 3, 5.
                for (int inc = size / 2; inc > 0; inc /= 2)
                    for (int i = inc; i < size; i++)
                        for (int j = i - inc; j >= 0 && vDrgPoly[j].x > vDrgPoly[j + inc].x; j -= inc)
                        {
                            int j3 = j + inc;
                            tempObject = vDrgPoly[j].Tag;
                            actTempVector2.CopyValuesFrom(vDrgPoly[j]);
                            vDrgPoly[j].CopyValuesFrom(vDrgPoly[j3]);
                            vDrgPoly[j3].CopyValuesFrom(actTempVector2);
                            // die Klassen-Daten tauschen
                            vDrgPoly[j].Tag = vDrgPoly[j3].Tag;
                            vDrgPoly[j3].Tag = tempObject;
                        }

                // sortierten Poly3list gem. Vector2-Array neu aufbauen
                clippPl3 = new Poly3List();
                for (int idx = 0; idx < size; idx++)
                {
                    int posSorted = clippPl3.Add((vDrgPoly[idx].Tag as Poly3));
                }
            }

            // orientierte - untereinander liegende Punkte in Array einbauen
            foreach (Poly3 pl3 in clippPl3)
            {
                foreach (Vector3 pos in pl3.Points)
                {
                    int dummy = eavesDragVectors.Add(pos);
                }
            }

            return eavesDragVectors;
        }


        /// <summary>
        /// fügt die abhängigen Dachpolygone und Aussparungen dem zu haltenden Polygon zu
        /// und übergibt diese relativen Polygone an die entsprechende C1-geometrische
        /// Dachflächen-Klasse.
        /// In jedem Fall ist eine vollständige Neuerzeugung aller Dachflächen erforderlich!
        /// </summary>
        internal void CreateRoofArea(GarmeZoCreaseBase crease)
        {
            Crease data = CreaseProperties.Data;
            if (data.IsVerge)
                return;

            crease.Height = data.GetCutPointHeight;

            // Traufkonturen 
            foreach (BaseRoofDragg crd in FindChildren(typeof(BaseRoofDragg), false))
            {
                // Each drag's overhang is recomputed from the crease data before its contour is
                // used in FirstCalcEaveDragPoints.
                BaseRoofDragg.ComputeOverhang(data, crd.DraggProps, eChangeType.Overhang);
            }

            Vector3List eavesDragVectors = FirstCalcEaveDragPoints();

            // ermittelte Eaves holen u. C1 übergeben
            if (eavesDragVectors.Count > 2)
            {
                // Only a list of at least 3 points is passed on; each point's y is negated and
                // typed as Ausschnitt. With fewer points the crease receives null instead of an
                // empty list.
                crease.EavesDragPoints = new Vector3List();
                foreach (Vector3 pos in eavesDragVectors)
                {
                    // umwandeln +/- y-Wert !!!
                    GarmeZoDragPoint roofdp = new GarmeZoDragPoint(pos.x, -pos.y, 0.0, eGarmeZoDragPointType.Ausschnitt);
                    int posTemp = crease.EavesDragPoints.Add(roofdp);
                }
            }
            else
            {
                crease.EavesDragPoints = null;
            }

            // vorhandene Öffnungen übergeben (neu berechnen)
            foreach (RoofOpening windows in FindChildren(typeof(RoofOpening), false))
            {
                try
                {
                    // The opening polygon is copied, cleaned of duplicate and unnecessary points
                    // and given positive winding; only results with at least 3 points are added.
                    // An exception for one opening skips only that opening.
                    Poly2 poly2 = new Poly2(windows.OpeningProps.InputPolygon);
                    poly2.RemoveDuplicates();
                    poly2.RemoveUnnecessaryPoints();
                    poly2.Winding = Util.WindingRule.POSITIVE;

                    if (poly2.Points.Count > 2)
                    {
                        crease.AddOpening(poly2);
                    }
                }
                catch
                {
                    continue;
                }
            }
        }

        /// <summary>
        /// Combines the crease data's matrix with a z translation by the level of the nearest
        /// AECRoofElement ancestor. A missing ancestor raises inside the try and, like any other
        /// failure, ends in a logged warning and a null result; a null data matrix also gives null.
        /// </summary>
        public Matrix34 GetGlobalMatrix()
        {
            try
            {
                Brivelin.CyAEC.Elements.Roof.AECRoofElement roofShape = this.FindParent(typeof(Brivelin.CyAEC.Elements.Roof.AECRoofElement)) as Brivelin.CyAEC.Elements.Roof.AECRoofElement;
                if (roofShape == null)
                {
                    throw new Exception(SL.L(210339));
                }

                Matrix34 currMatrix = CreaseProperties.Data.GetMatrix();
                if (currMatrix == null)
                    return null;

                // lokale Transformationsmatrix der Dachfläche mit
                // globalem Z-Wert der Vater-Dachform bestuecken
                return currMatrix * Matrix34.Translation(0.0, 0.0, roofShape.GetLevelZ());
            }
            catch (Exception e)
            {
                Logging.Log(this, SL.L(210408), e, LoggingType.Warning);
                return null;
            }
        }

        
        // für Visualisierung

        public Poly3List CalcVertialProjectionPolygon(Poly3 poly, bool localCoords)
        {
            try
            {
                Matrix34 currMatrix = GetGlobalMatrix();
                Poly3List retPolyList = new Poly3List();
                Poly3 outPoly = new Poly3();

                // schneidet die Orthgonale das Polygon in den Dachflächen ?
                Vector3 currZAxis = currMatrix.MultNormalNotNormalize(new Vector3(0.0, 0.0, 1.0));

                foreach (Vector3 pos in poly.Points)
                {
                    Vector3 outPos = Vector3.PiercingVertialWidthPlane(pos, currMatrix.Origin, currZAxis);
                    if (outPos != null)
                    {
                        int dummy = outPoly.Points.Add(outPos);
                    }
                }

                outPoly.RemoveDuplicates();

                // Normalisation entfernt überflüssige Linien - bestes Ergebnis ?
                outPoly.RemoveUnnecessaryPoints();

                if (outPoly.Points.Count > 2)
                {
                    if (localCoords == true)
                    {
                        // in lokale Koordinaten umrechnen
                        Matrix34 invMatrix = Matrix34.Invert(currMatrix);
                        outPoly.Transform(new Matrix4(invMatrix));
                    }

                    int position = retPolyList.Add(outPoly);
                }

                return retPolyList;
            }
            catch (Exception e)
            {
                Logging.Log(this, SL.L(210439), e, LoggingType.Warning);
                return null;
            }
        }

        public void RemoveRoofSurfaceElements()
        {
            try
            {
                // Each surface is taken out of this element and also out of the document, not only
                // detached.
                foreach (BaseRoofSurface bRoofSurface in this.FindChildren(typeof(BaseRoofSurface), false ))
                {
                    this.RemoveChildElement(bRoofSurface, false );
                    this.Document.Remove(bRoofSurface);
                }
            }
            catch(Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Warning);
            }
        }

        /// <summary>
        /// Copies creaseData into this crease's own data, then aligns the double-roof child with
        /// it. When a double roof is wanted and there is none, one child is created with this
        /// element's own RoofCreaseProperties instance. When one exists, its data is copied over
        /// only if it differs. Without a double roof, every such child is removed. Returns false
        /// only after a caught exception.
        /// </summary>
        public bool ChangeCreaseStructure(Brivelin.AECPlus.BatiRoof.Crease creaseData)
        {
            try
            {
                RoofCreaseProperties crease = this.CreaseProperties;
                crease.Data.CopyValuesFrom(creaseData);

                BaseObjectCollList doubleCreases = this.FindChildren(typeof(Brivelin.AECPlus.Elements.Roof.BaseDoubleRoofCrease), false);
                if (creaseData.WithDoubleRoof)
                {
                    if (doubleCreases.Count == 0)
                    {
                        Brivelin.AECPlus.Elements.Roof.BaseDoubleRoofCrease drCrease = new Brivelin.AECPlus.Elements.Roof.BaseDoubleRoofCrease(this.Document, crease);
                        int pos = this.AddChildElement(drCrease, false);
                    }
                    else
                    {
                        Brivelin.AECPlus.Elements.Roof.BaseDoubleRoofCrease drCrease = doubleCreases[0] as Brivelin.AECPlus.Elements.Roof.BaseDoubleRoofCrease;
                        if (crease.Data.Equals(drCrease.CreaseProperties.Data) == false)
                        {
                            drCrease.CreaseProperties.Data.CopyValuesFrom(creaseData);
                        }
                    }
                }
                else
                {
                    // überfl. Element löschen
                    foreach (AECElement crElement in doubleCreases)
                    {
                        this.RemoveChildElement(crElement, false);
                    }
                }

                return true;
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Warning);
                return false;
            }
        }
        
        #endregion 

        #region private Methods

        /// <summary>
        /// verschiebt alle Punkte links des Kopfpunktes an das Ende
        /// </summary>
        private static void ReorderAndMoveHead(Poly3 pl3, Vector3 cutperp)
        {
            int findidx = pl3.Points.IndexOf(cutperp);
            if (findidx < 1) return;        // nichts zu tun

            Poly3 pl3TEMP = new Poly3();

            // rechten Punkte hinunter kopieren
            for (int idx = findidx; idx < pl3.Points.Count; idx++)
            {
                int cntVect2 = pl3TEMP.Points.Add(pl3.Points[idx].Clone() as Vector3);
            }
            // linke Punkte dahinter kopieren von klein nach groß
            for (int idx = 0; idx < findidx; idx++)
            {
                pl3TEMP.Points.Add(pl3.Points[idx].Clone() as Vector3);
            }


            // jetzt zurückkopieren
            for (int idx = 0; idx < pl3.Points.Count; idx++)
            {
                pl3.Points[idx].CopyValuesFrom(pl3TEMP.Points[idx]);
            }
        }

        #endregion

        // Methoden für C1

        #region accessed

        public RoofCreaseProperties CreaseProperties
        {
            // Looks up the properties by type in objectProps on every access; the constructor that
            // takes props is what puts the entry there.
            get { return this.objectProps.GetTypedObject(typeof(RoofCreaseProperties)) as RoofCreaseProperties; }
        }

        public BaseRoofSection ParentSectionElement
        {
            get { return this.FindParent(typeof(BaseRoofSection)) as BaseRoofSection; }
        }

        public BaseRoofSurface IsPosInside(Vector3 pos)
        {
            // Returns the first direct surface child whose RoofSurface contains pos, passing both
            // flags as true, or null when none does or none has a surface.
            foreach (BaseRoofSurface roofSurface in FindChildren(typeof(BaseRoofSurface),false))
            {
                if (roofSurface.RoofSurface != null)
                {
                    if (roofSurface.RoofSurface.IsPointInside(pos, true, true))
                        return roofSurface;
                }
            }

            return null;
        }

        internal BaseDoubleRoofCrease DoubleRoofCrease
        {
            get 
            {
                // The first direct BaseDoubleRoofCrease child, or null; ChangeCreaseStructure
                // keeps at most one when it creates it.
                BaseObjectCollList boList = FindChildren(typeof(BaseDoubleRoofCrease), false);
                if(boList.Count > 0)
                {
                   return boList[0] as BaseDoubleRoofCrease;
                }
                return null;
            }
        }
        #endregion

        
    }

    #endregion

}
