/*
 * Defines a straight-cut batten beam that hangs on the shared beam base class. Its two creating
 * constructors differ: the first registers the properties, prepares materials and builds solids,
 * while the AutoBeam constructor only creates a bare axis node in a fresh tree. The copy and
 * deserialization paths defer entirely to the base. Context-menu entries are chosen from a kind
 * attribute on the node, and each entry's handler only raises a selection event carrying a task
 * code for subscribers to act on. Transform keeps a purlin under a roof crease seated on the
 * crease, then flags the purlin as manual once the applied matrix turns it.
 */
using System;
using System.Runtime.Serialization;
using System.Windows.Forms;

using Brivelin.PrilaZo;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Tools;

using Brivelin.CyMath;
using Brivelin.CyMath.Collections;

using Brivelin.CyGUI.Base;

using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.Solids;

using Brivelin.CyAEC.Elements;

using Brivelin.AECPlus.BatiRoof;
using Brivelin.AECPlus.Tools;
using Brivelin.AECPlus.Elements.Common;
using Brivelin.AECPlus.Elements.Roof;

namespace Brivelin.AECPlus.Elements.Beams
{
    /// <summary>
    /// BeamPurlin ist die gerade geschnittene Lattung.
    /// </summary>
    [Serializable]
    public class BeamPurlin : BaseNcBeam, ICustomTaskProvider
    {
        /// <summary>
        /// Construktor.
        /// </summary>
        /// <param name="doc"></param>
        public BeamPurlin(Document doc, BaseNcBeamProperties properties)
            : base(doc)
        {
            // The properties are added to objectProps first. Their visualization materials are
            // then cloned or instantiated and pushed into this object's visualizationMaterials,
            // all before ConstructSolidGeometry runs at the end of the constructor.
            int idxPurlinProps = this.objectProps.Add(properties);
            properties.Materials.CloneOrInstantiateVisuMaterials();
            properties.Material.UpdateVisuMaterials(this.visualizationMaterials);

            // The AutoBeam constructor assigns the same type code, so both creating paths tag the
            // node identically.
            this.Bough.Typ = 10008;
            ConstructSolidGeometry();
        }

        /// <summary>
        /// Zur Erstellung von AutoBeams.
        /// </summary>
        /// <param name="doc"></param>
        /// <param name="globalMatrix"></param>
        /// <param name="axisLen"></param>
        /// <param name="properties"></param>
        public BeamPurlin(Document doc, Matrix34 globalMatrix, double axisLen, BaseNcBeamProperties properties)
            : base(doc, properties, false)
        {
            // A fresh NcTree supplies the root under which the beam node is created, with posture
            // Z to Z, the given axis length and the properties' width and height. Unlike the first
            // constructor, no solid geometry is built here.
            NcTree tree = new NcTree();
            this.Bough = tree.Root.CreateBeamNode(true, properties.Name, globalMatrix, eAxisPosture.aPostureZtoZ, axisLen, properties.Width, properties.Height, 1);
            this.Bough.Typ = 10008;
        }

        /// <summary>
        /// BeamLatte Kopierkonstruktor.
        /// </summary>
        /// <param name="src"></param>
        /// <returns></returns>
        public BeamPurlin(BeamPurlin src)
            : base(src)
        {
        }

        /// <summary>
        /// Ctor. für die Deserialisierung.
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        /// <returns></returns>
        public BeamPurlin(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context)
        {
        }

        /// <summary>
        /// GetObjectData für die Serialisierung.
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        /// <returns></returns>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

        /// <summary>
        /// Clone-Pattern.
        /// </summary>
        /// <returns></returns>
        public override object Clone()
        {
            // The copy constructor supplies the state, and a new Guid is then assigned so the
            // clone counts as a separate object. CloneUndo skips the new Guid and returns the
            // copy-constructed object as is.
            BeamPurlin purlin = new BeamPurlin(this);
            purlin.objectGuid = Guid.NewGuid();
            return purlin;
        }

        /// <summary>
        /// CloneUndo-Pattern.
        /// </summary>
        /// <returns></returns>
        public override object CloneUndo()
        {
            return new BeamPurlin(this);
        }

        /// <summary>
        /// Anhängen der Custom-Tasks.
        /// </summary>
        /// <param name="customTasks"></param>
        /// <returns></returns>
        public bool AddCustomTasks(CustomTaskList customTasks)
        {
            // Base entries are added before the purlin-specific ones, so those follow them in the
            // list.
            bool b = base.AddCustomTasks(customTasks);

            // A null list ends in an exception rather than a silent false.
            if (customTasks == null)
                throw new BaseArgumentNullException(A.SL.L(211037));

            // Je nach Lattenart braucht man einen speziellen Kontextmenü-Eintrag.
            NcAttribute purlinKind = Bough.Attributes.Find(A.SL.L(210118));
            // Without the kind attribute on the node, no purlin-specific entry is added.
            if (purlinKind != null) 
            {
                string kind = purlinKind.mVal;
                // The attribute value is compared against localized strings. One kind gets a
                // single support-height entry, and another kind gets two entries, one for the
                // ridge distance and one for the ground distance. Any other value adds nothing.
                if (kind == A.SL.L(210194))
                {
                    customTasks.Add(new CustomTask(ResourceHelper.GetString(A.SL.L(189752)), new EventHandler(this.ChangePurlinSupportHeight), Shortcut.None));
                }
                else if (kind == A.SL.L(210175))
                {
                    customTasks.Add(new CustomTask(ResourceHelper.GetString(A.SL.L(189689)), new EventHandler(this.ChangeRidgeDistance), Shortcut.None));
                    int idx = customTasks.Add(new CustomTask(ResourceHelper.GetString(A.SL.L(189628)), new EventHandler(this.ChangeGroundDistance), Shortcut.None));
                }
            }
            // Always reports true, whatever the base returned and whether or not an entry was
            // added.
            return true;
        }

        /// <summary>
        /// Aktion auslösen um die Stützhöhe zu ändern.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ChangePurlinSupportHeight(object sender, EventArgs e)
        {
            // A purlin outside a document ignores the menu action. Otherwise the selection-change
            // event carries the task code, and the actual edit is left to the event's subscribers.
            if (this.Document == null)
                return;

            AECEvents.FireOnSelectChangeBaseObject(this, new AECEventArgs(eCustomTask.eChangeSuppHeight));
        }

        /// <summary>
        /// Aktion auslösen um die Firstlattung-Öffnung zu ändern.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ChangeRidgeDistance(object sender, EventArgs e)
        {
            if (this.Document == null)
                return;

            AECEvents.FireOnSelectChangeBaseObject(this, new AECEventArgs(eCustomTask.eChangeSuppHeight));
        }

        /// <summary>
        /// Aktion auslösen um den Bodenabstand zu ändern.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ChangeGroundDistance(object sender, EventArgs e)
        {
            if (this.Document == null)
                return;

            AECEvents.FireOnSelectChangeBaseObject(this, new AECEventArgs(eCustomTask.eChangeGroundDis));
        }

        /// <summary>
        /// Lattentyp.
        /// </summary>
        /// <param name="nameCase"></param>
        /// <returns></returns>
        public override string GetTypeName(TypeNameCase nameCase)
        {
            // Only the Lower case has its own resource string; every other case falls through to
            // the default name.
            switch (nameCase)
            {
                case TypeNameCase.Lower:
                    return ResourceHelper.GetString(A.SL.L(192512));
            }
            return ResourceHelper.GetString(A.SL.L(192485));
        }

        /// <summary>
        /// Drehen respektive Spiegeln des Solidobjektes.
        /// </summary>
        /// <param name="matrix"></param>
		public override void Transform(Matrix4 matrix, bool createUndoEntry)
		{
            // Only a purlin with a roof crease among its parents gets special handling. For such a
            // purlin, the caller's matrix may be replaced by one derived from where the crease
            // surface lies under the beam.
            BaseRoofCrease crease = this.FindParent(typeof(BaseRoofCrease)) as BaseRoofCrease;
            if (crease != null) 
            {
                // Alte Lage.
                Matrix34 oldGlobalMatrix = this.Bough.Matrix.Clone() as Matrix34;
                // The new global matrix is the current node matrix multiplied by the requested
                // transform. The points one unit along the local X axis are taken before and
                // after.
                Matrix34 newGlobalMatrix = this.Bough.Matrix * matrix.GetMatrix34();
                Vector3 oldX = oldGlobalMatrix.MultPointX(1.0);
                Vector3 newX = newGlobalMatrix.MultPointX(1.0);
                // Vertical lines through the old origin, the new origin and the new X point are
                // intersected with the crease data. oldPointStart is the old intersection
                // expressed relative to the old origin.
                Vector3 oldPointStart = crease.CreaseProperties.Data.GetIntersectionPoint(oldGlobalMatrix.Origin, oldGlobalMatrix.Origin + new Vector3(0.0, 0.0, 1.0)) - oldGlobalMatrix.Origin;
                Vector3 newPoint1 = crease.CreaseProperties.Data.GetIntersectionPoint(newGlobalMatrix.Origin, newGlobalMatrix.Origin + new Vector3(0.0, 0.0, 1.0));
                Vector3 newPoint2 = crease.CreaseProperties.Data.GetIntersectionPoint(newX, newX + new Vector3(0.0, 0.0, 1.0));
                // The matrix is rebuilt only when the two new intersection points differ in height
                // by more than 1e-5. For example, if both points meet the crease at z = 2.0, the
                // caller's matrix is used unchanged.
                if (Util.Abs(newPoint2.z - newPoint1.z) > 1e-5) 
                {
                    Vector3 newVec = newPoint1 - oldPointStart;
                    Vector3 oldRi = newPoint2 - oldPointStart;
                    // A frame is built from the two difference vectors and made relative to the
                    // old placement through the inverse of the old matrix. It then replaces matrix
                    // for both the base transform and the rotation check below.
                    Matrix34 preiRext = Matrix34.FromTwoPoints(newVec, oldRi);
                    Matrix34 rotMatrix = Matrix34.Invert(oldGlobalMatrix) * preiRext;
                    matrix = new Matrix4(rotMatrix);
                }
            }
            // The base class applies whichever matrix survived the crease adjustment.
            base.Transform(matrix, createUndoEntry);
            
            try 
            {
                // Drehung der Latte prüfen.
                Vector3 lowVec = new Vector3(1.0, 1.0, 0.0);
                // The test vector (1,1,0) is passed through the matrix. If it comes back unchanged
                // within 1e-8 on every axis, the method returns without touching the flags. A 90°
                // turn about Z maps it to (-1,1,0) and therefore falls through.
                lowVec.TransformDirection(matrix);
                if (Util.NearEqual(lowVec.x, 1.0, 1e-8))
                {
                    if (Util.NearEqual(lowVec.y, 1.0, 1e-8))
                    {
                        if (Util.NearEqual(lowVec.z, 0.0, 1e-8)) 
                        {
                            return;
                        }
                    }
                }
                // Latte ist geometrisch und räumlich verdreht worden.
                // Auf manuell setzen.
                this.NcBeamProperties.SetManuelFlag(ComponentManuelFlags.geometrical | ComponentManuelFlags.rotated);
            }
            catch (Exception ex)
            {
                // A failure here is only logged at debug level, and the base transform has already
                // been applied by then.
                Logging.Log(this, ex.StackTrace, LoggingType.Debug);
            }
		}

        /// <summary>
        /// Ist das Balkenobjekt mutierbar.
        /// </summary>
        /// <param name="modification"></param>
        /// <returns></returns>
        public override bool IsMutableBy(Modifications modification)
        {
            // Move, Entry, Rotate, Copy, Delete, Stretch and Screwing each allow the change on
            // their own. A request holding none of these flags is refused.
            if (FlagSet.AnyFlagsSet(modification, Modifications.Move))
            {
                return true;
            }
            if (FlagSet.AnyFlagsSet(modification, Modifications.Entry))
            {
                return true;
            }
            if (FlagSet.AnyFlagsSet(modification, Modifications.Rotate | Modifications.Copy | Modifications.Delete))
            {
                return true;
            }
            if (FlagSet.AnyFlagsSet(modification, Modifications.Stretch | Modifications.Rotate | Modifications.Screwing))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Balkenart.
        /// </summary>
        public override eBeamDrawingType BeamDrawingType
        {
            get { return eBeamDrawingType.eBeamPurlin; }
        }
    }
}
