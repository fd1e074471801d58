using System;
using System.Runtime.Serialization;
using NineRays.Obfuscator;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.MeltaBex;

namespace Brivelin.PlugIns.PsiTherm.Elements.SuperElements
{
    /// <summary>
    /// Summary description for SuperCrossSecElement.
    /// </summary>
    [Serializable]
    [NotObfuscate]
    public class SuperCrossSecElement : SuperElementPoly, IToggleOffsetProvider
    {
        private Brivelin.CyCore.Text.TextProperties txtProps;

        #region Ctor's

        /// <summary>
        /// Initializes a new instance of the <see cref="SuperCrossSecElement"/> class.
        /// </summary>
        /// <param name="doc">The doc.</param>
        /// <param name="viewSpecific">if set to <c>true</c> [view specific].</param>
        /// <param name="poly">The poly.</param>
        /// <param name="properties2D">The properties2 D.</param>
        /// <param name="superProps">The super props.</param>
        /// <param name="shapeProps">The shape props.</param>
        public SuperCrossSecElement(Document doc, bool viewSpecific,
		Poly3 poly, Filled2DProperties properties2D, SuperElementBaseProperties superProps,
		Shape2DProperties shapeProps) : base(doc, viewSpecific, poly, properties2D, superProps)
        {			
            // The base constructor leaves the base properties at index 0; when more entries
            // follow, the shape properties go to index 1 so they come right after them.
            if (Properties.Count > 1)
            {
                // A clone is stored so later edits to the caller's shapeProps do not reach this
                // element.
                Properties.Insert(1, shapeProps.Clone() as Shape2DProperties);
            }
            else
            {
                Properties.Add(shapeProps.Clone() as Shape2DProperties);
            }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="SuperCrossSecElement"/> class.
        /// </summary>
        /// <param name="source">The source.</param>
        public SuperCrossSecElement(SuperCrossSecElement source)
            : base(source)
        {
            // Copies nothing extra today, since CopyValuesTo has an empty body; the base
            // constructor does the copying.
            source.CopyValuesTo(this);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="SuperCrossSecElement"/> class.
        /// </summary>
        /// <param name="info">The info.</param>
        /// <param name="context">The context.</param>
        protected SuperCrossSecElement(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
        #endregion

        #region AECElement Member

        /// <summary>
        /// Copies the values to.
        /// </summary>
        /// <param name="des">Des.</param>
        public void CopyValuesTo(SuperCrossSecElement des)
        {}

        #endregion

        #region IToggleOffsetProvider Members

        /// <summary>
        /// Adds the toggle offsets.
        /// </summary>
        /// <param name="toggleOffsets">The toggle offsets.</param>
        /// <param name="modification">The modification.</param>
        /// <returns></returns>
        public bool AddToggleOffsets(Vector3List toggleOffsets, Modifications modification)
        {
            // Any exception from the shape properties, including a missing Shape2DProperties
            // entry, is reported as false rather than thrown.
            try
            {
                Shape2DProps.AddToggleOffsets(toggleOffsets);
            }
            catch
            {
                return false;
            }
            return true;
        }

        #endregion

        /// <summary>
        /// Responses to notifications of other objects.
        /// </summary>
        /// <param name="eventArgs">Current object event.</param>
        protected override void OnBaseObjectNotification(BaseObjectEventArgs eventArgs)
        {
            base.OnBaseObjectNotification(eventArgs);
        }

        /// <summary>
        /// Called by document management on validation (validate references after loading the document) of
        /// objects.
        /// </summary>
        /// <remarks>Should be overloaded in derived class by necessary actions.</remarks>
        public override void OnReconstructReferences()
        {
            base.OnReconstructReferences();
            // The parent is looked up again after loading because object references are rebuilt
            // only after the document has been read.
            ParentObj = PsiDetailElement.Find(Foil);
        }

        /// <summary>
        /// Updates the modified.
        /// </summary>
        /// <param name="eventArgs">The <see cref="Brivelin.CyCore.BaseObjectEventArgs"/> instance containing the event data.</param>
        public override void UpdateModified(BaseObjectEventArgs eventArgs)
        {
            base.UpdateModified(eventArgs);
        }

        #region Transformable Member

        /// <summary>
        /// Adds a given translation to this object.
        /// </summary>
        /// <param name="translation">The translation to apply to this object.</param>
        /// <param name="createUndoEntry">
        /// <b>true</b> indicates that an undo-entry has to be created.
        /// </param>
        public override void Move(Vector3 translation, bool createUndoEntry)
        {
            base.Move(translation, createUndoEntry);
        }

        /// <summary>
        /// Rotates this object around a given center.
        /// </summary>
        /// <param name="center">The origin about that to rotate the object.</param>
        /// <param name="axis">The direction of the rotation axis.</param>
        /// <param name="angle">Specifies the rotation angle in degree.</param>
        /// <param name="createUndoEntry">
        /// <b>true</b> indicates that an undo-entry has to be created.
        /// </param>
        public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
        {
            base.Rotate(center, axis, angle, createUndoEntry);
        }

        /// <summary>
        /// Transforms this object.
        /// </summary>
        /// <param name="matrix">The transformation matrix.</param>
        /// <param name="createUndoEntry">
        /// <b>true</b> indicates that an undo-entry is created.
        /// </param>
        public override void Transform(Matrix4 matrix, bool createUndoEntry)
        {
            base.Transform(matrix, createUndoEntry);
        }

        #endregion

        /// <summary>
        /// Gets the shape2 D props.
        /// </summary>
        /// <value>The shape2 D props.</value>
        [AssignablePropertyAttribute(typeof(ResourceHelper), "strSuperCrossProperties", AssignablePropertyType.String)]
        public Shape2DProperties Shape2DProps
        {
            get
            {
                // Returns the first Shape2DProperties in the list, or null when there is none.
                foreach (BaseProperties properties in Properties)
                {
                    if (properties is Shape2DProperties)
                    {
                        return properties as Shape2DProperties;
                    }
                }
                return null;
            }
        }

        /// <summary>
        /// Inserts the 2D viewRep into the viewMan2D.
        /// </summary>
        /// <param name="viewMan">The <see cref="Brivelin.CyCore.ViewMan2D"/> instance containing the viewMan.</param>
        public override void Insert2DRep(ViewMan2D viewMan)
        {
            base.Insert2DRep(viewMan);
        }

        /// <summary>
        /// Inserts the 3D viewRep into the viewMan3D.
        /// </summary>
        /// <param name="viewMan">The <see cref="Brivelin.CyCore.ViewMan3D"/> instance containing the viewMan.</param>
        public override void Insert3DRep(ViewMan3D viewMan)
        {}

        /// <summary>
        /// Responses the applied data.
        /// </summary>
        /// <param name="eventArgs">The <see cref="Brivelin.CyCore.AppliedDataEventArgs"/> instance containing the event data.</param>
        protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
        {
            try
            {
                // The outline is rebuilt from the shape properties and then placed with the
                // element transformation; the shape comes in local coordinates.
                poly = Shape2DProps.GetShapePoly();
                // If either step throws, the previous poly is kept and the base handler still
                // runs.
                poly.Transform(transformation.Matrix);
            }
            catch { }

            base.OnAppliedData(eventArgs);
        }

        /// <summary>
        /// Creates a clone of this AECElement.
        /// </summary>
        /// <returns></returns>
        public override object Clone()
        {
            // Clone gets a fresh Guid so the copy is a separate document object.
            return new SuperCrossSecElement(this) {objectGuid = Guid.NewGuid()};
        }

        /// <summary>
        /// Similar to Clone().
        /// </summary>
        /// <returns>
        /// Returns a copy of this object.
        /// </returns>
        public override object CloneUndo()
        {
            // CloneUndo keeps the Guid so the undo copy stands for the same object.
            return new SuperCrossSecElement(this);
        }

        /// <summary>
        /// Gets the Type-name of this object.
        /// </summary>
        /// <param name="nameCase">The name case.</param>
        /// <returns></returns>
        public override string GetTypeName(TypeNameCase nameCase)
        {
            switch (nameCase)
            {
                case TypeNameCase.OneSingle:
                    return ResourceHelper.GetString("strSuperCrossSecTypeSingle");
                case TypeNameCase.AllPlural:
                    return ResourceHelper.GetString("strSuperCrossSecTypePlural");
                case TypeNameCase.OneMultiple:
                    return ResourceHelper.GetString("strSuperCrossSecTypeMultiple");
                default:
                    // Any other case falls back to the base type name.
                    return base.GetTypeName(nameCase);
            }
        }

        #region ISerializable Members

        /// <summary>
        /// Gets the object data.
        /// </summary>
        /// <param name="info">The info.</param>
        /// <param name="context">The context.</param>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

        #endregion
    }
}
