using System;
using System.Runtime.Serialization;

using Brivelin.CyCore;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Configuration;

namespace Brivelin.CyCore.Text
{
    /// <summary>
    /// Label fuer Child-Objekte
    /// </summary>
    [Serializable]
    public partial class BChildTextLabel : BChildText
    {
        #region Data

        // Attribute
        private readonly Poly3 attachmentPoints;

        #endregion

        #region Construction

        public BChildTextLabel(Document doc, BaseObject parentObject, IView view, bool viewSpecific,
            TextProperties properties, ChildTextLabelProperties labelProperties, Vector3 pos)
            : base(doc, parentObject, view, viewSpecific, properties, true, null, 0, 0)
        {
            // The label keeps its own anchor polygon, seeded with a copy of pos. Parent events
            // then move this polygon, so the label follows the object.
            this.attachmentPoints = new Poly3();
            this.attachmentPoints.Points.Add(new Vector3(pos));

            if (labelProperties != null)
            {
                // A clone is stored so the caller's properties instance is never shared with the
                // label. Index 0 places it first in the object property list.
                this.objectProps.Insert(0, (ChildTextLabelProperties)labelProperties.Clone());
            }

            // This runs after the properties are inserted, so the label text is built from them
            // right away.
            this.UpdateChildTextLabel();
        }

        public BChildTextLabel(BChildTextLabel source)
            : base(source)
        {
            // The anchor points are copied, so moving a copy does not move the source.
            this.attachmentPoints = new Poly3(source.attachmentPoints);
        }

        #endregion

        #region Serialization

        /// <summary>
		/// The special <see cref="System.Runtime.Serialization.ISerializable"/> constructor.
		/// Initializes a new instance of the <see cref="BChildTextLabel"/> class.
		/// </summary>
		/// <param name="info">The <see cref="System.Runtime.Serialization.SerializationInfo"/> to populate with data.</param>
		/// <param name="context">The destination for this serialization.</param>
		protected BChildTextLabel(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			// Deserialize Attribute
            this.attachmentPoints = (Poly3)info.GetValue(Literal.GetPoints, typeof(Poly3));
		}

        #endregion

        #region CyDataObject Members

        /// <summary>
        /// Rotations about the X, Y or Z axis are refused, so the label stays in the drawing plane.
        /// Every other modification is allowed.
        /// </summary>
        public override Boolean IsMutableBy(Modifications modification)
        {
            // Bewegung nur auf der Zeichenebene zulaessig
            if (FlagSet.AnyFlagsSet(modification, Modifications.RotateX | Modifications.RotateY | Modifications.RotateZ))
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Wird ausgeloest nachdem die applyData-Methode aufgerufen wurde.
        /// </summary>
        /// <param name="eventArgs">Ein AppliedDataEventArgs-Objekt mit den Daten zum Event.
        /// </param>
        protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
        {
            // Basisklasse zuerst Behandeln lassen
            base.OnAppliedData(eventArgs);

            // The label text is rebuilt after any applied data, since flags, texts or the
            // separator may have changed.
            this.UpdateChildTextLabel();
        }

        /// <summary>
        /// Creates a deep copy of a <see cref="BChildTextLabel"/> instance.
        /// </summary>
        /// <returns>A deep copy of the specified <see cref="BChildTextLabel"/>.</returns>
        public override Object Clone()
        {
            // A clone is a new object: it gets a new identity and is detached from any parent.
            return new BChildTextLabel(this)
            {
                objectGuid = Guid.NewGuid(),
                Parent = null
            };
        }

        /// <summary>
        /// Creates a deep copy of a <see cref="BChildTextLabel"/> instance.
        /// </summary>
        /// <returns>A deep copy of the specified <see cref="BChildTextLabel"/>.</returns>
        public override Object CloneUndo()
        {
            // An undo copy keeps the identity and parent, so restoring it replaces the same
            // object.
            return new BChildTextLabel(this);
        }

        #region ICyChartObject Members

        public override String GetTypeName(TypeNameCase nameCase)
        {
            switch (nameCase)
            {
                case TypeNameCase.Singular:
                    return ResourceHelper.GetString("Obj_ChildTextLabel");

                case TypeNameCase.Plural:
                    return ResourceHelper.GetString("Msg_ObjChildTextLabelUpper");

                case TypeNameCase.Genitive:
                    return ResourceHelper.GetString("Msg_ObjChildTextLabelFlat");

                default:
                    return base.GetTypeName(nameCase);
            }
        }

        #endregion

        #region ISerializable Members

        /// <summary>
		/// Sets the object data needed for serialization.
		/// </summary>
		/// <param name="info">Represents the destination and data needed to serialize or deserialize an object.</param>
		/// <param name="context">Describes the source and destination of a serialized stream.</param>
        /// <remarks>The <see cref="ISerializable"/> interface must have been
        /// explicitly specified for a type to optimize serialization and
        /// deserialization by implementing the <see cref="ISerializable"/>
        /// interface. There must be a demand to serialize or deserialize an object.
        /// See <see cref="SecurityPermission"/>, <see cref="SecurityException"/>
        /// and <see cref="SecurityPermissionFlag.SerializationFormatter"/>.</remarks>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// The base data must be written first. The key must match the one read in the
			// serialization constructor.
			base.GetObjectData(info, context);

			// Serialize Attributes
            info.AddValue(Literal.GetPoints, attachmentPoints);
		}

        #endregion

        #endregion

        #region BaseObject Members

        /// <summary>
        /// Wird automatisch aufgerufen wenn der Parent dieses ChildObjekts wechselt.
        /// </summary>
        /// <param name="eventArgs">Ein BaseObjectEventArgs-Objekt mit den Daten zum Event.
        /// </param>
        protected override void OnParentChanged(BaseObjectEventArgs eventArgs)
        {
            // Elternklasse Event behandeln lassen
            base.OnParentChanged(eventArgs);

            // The text is rebuilt because auto item text and the auto description come from the
            // new parent.
            this.UpdateChildTextLabel();
        }

		/// <summary>
		/// Wird automatisch aufgerufen wenn sich das Parentobjekt verändert hat.
		/// </summary>
        /// <param name="eventArgs">Ein BaseObjectEventArgs-Objekt mit den Daten zum Event.
        /// </param>
		protected override void OnParentTransformed(BaseObjectEventArgs eventArgs)
		{
			// Elternklasse Event behandeln lassen
			base.OnParentTransformed(eventArgs);

			BaseObjectEventDescription eventDescr = eventArgs.Description;

			switch (eventDescr)
			{
                case BaseObjectEventDescription.ObjectMoved:
					{
						// Moving adds the same offset to every anchor point. A null offset is
						// passed through unchanged.
						this.attachmentPoints.Translate(eventArgs.Data as Vector3);
					}
					break;

                case BaseObjectEventDescription.ObjectRotated:
					{
                        BaseObjectEventDataRotated rotationData = eventArgs.Data as BaseObjectEventDataRotated;

                        // Event data of the wrong type is ignored and the anchor stays where it
                        // is.
                        if (rotationData != null)
                        {
							this.attachmentPoints.Rotate(rotationData.Center, rotationData.Axis, rotationData.Angle);
                        }
					}
					break;

                case BaseObjectEventDescription.ObjectMirrored:
					{
                        BaseObjectEventDataMirrored mirrorData = eventArgs.Data as BaseObjectEventDataMirrored;

                        if (mirrorData != null)
                        {
                            // The axis is normalized before the mirror plane is built through the
                            // center.
                            Matrix4 mirror = Matrix4.Mirror(new Plane(mirrorData.Axis.Normalized(), mirrorData.Center));
                            this.attachmentPoints.Transform(mirror);
                        }
                    }
                    break;

                case BaseObjectEventDescription.ObjectTransformed:
					{
                        Matrix4 transformationData = eventArgs.Data as Matrix4;

                        if (transformationData != null)
                        {
                            // The parent's full matrix is applied to the anchors, keeping them
                            // aligned with the object.
                            this.attachmentPoints.Transform(transformationData);
                        }
					}
					break;
			}
		}

        #endregion

        #region Properties

        /// <summary>
        /// Gets the text label properties of this object as defined in the <see cref="ObjectProperties"/>.
        /// </summary>
        [AssignablePropertyAttribute(typeof(ResourceHelper), "strCommonProps")]
        public ChildTextLabelProperties TextLabelProps
        {
            get { return this.objectProps.GetTypedObject(typeof(ChildTextLabelProperties)) as ChildTextLabelProperties; }
        }

        #endregion

        #region Helper Methods

        /// <summary>
        /// The text is built as item text, then the separator, then the description. The separator
        /// is added only when the item text so far is not empty. Item "P1" with description "Pump"
        /// gives "P1: Pump". With item text hidden the result is just "Pump". An empty description
        /// leaves "P1: ". Missing properties leave the text unchanged.
        /// </summary>
        private void UpdateChildTextLabel()
        {
            UpdateChildTextLabel(this.Parent, this.TextLabelProps, this.TextProps);
        }

        internal static void UpdateChildTextLabel(BaseObject baseObj, ChildTextLabelProperties labelProps, TextProperties textProps)
        {
            // Cast to IItemTextProvider
            IItemTextProvider itemTextProv = baseObj as IItemTextProvider;

            // Alle Parameter vorhanden?
            if (textProps == null || labelProps == null)
            {
                return;
            }

            // Kombinierte Item-Beschriftung setzen.
            String labelText = String.Empty;

            if (labelProps.ShowItemText)
            {
                // Item-Beschriftung abhaengig vom Flag erzeugen
                if (labelProps.AutoItemText && itemTextProv != null)
                {
                    labelText += itemTextProv.ItemText;
                }
                else
                {
                    labelText += labelProps.ItemText;
                }
            }

            // Separator setzen
            if (labelProps.ShowSeparator && !String.IsNullOrEmpty(labelText))
            {
                labelText += labelProps.Separator;
            }

            if (labelProps.ShowItemDescription)
            {
                // Item-Beschreibung abhaengig vom Flag erzeugen.
                if (labelProps.AutoItemDescription)
                {
                    labelText += baseObj.ItemDescription;
                }
                else
                {
                    labelText += labelProps.ItemDescription;
                }
            }

            // Beschriftung setzen
            textProps.Text = labelText;
        }

        /// <summary>
        /// Ermittelt die Eckpunkte des Labels bei Annotationslinie
        /// </summary>
        /// <param name="pos">Anheftungsposition des Labels</param>
        /// <param name="toText">Vektor zum Text</param>
        /// <param name="normal">Normale der Fläche, in der das Label liegt</param>
        /// <param name="length">Länge der Label-Linie</param>
        /// <param name="height">Höhe der Label-Linie</param>
        /// <returns>Liste der Eckpunkte</returns>
        private static Poly3 GetAnnotationLabelPoints(Vector3 pos, Vector3 toText, Vector3 normal, Double length, Double height)
        {
            // A near-zero length or height yields null instead of a degenerate outline, so callers
            // must handle null.
            if (Util.NearZero(length) || Util.NearZero(height))
            {
                return null;
            }

            // UEbergangslaenge in den geraden Teil
            Double transLen = 0.3 * height;

            // Mittelpunkte des Kreisbogens links und rechts
            Vector3 ul = pos + toText * (0.5 * height) + normal * transLen;
            Vector3 ur = pos + normal * (length - transLen) + toText * (0.5 * height);

            // Kreisbogen links und rechts
            Arc2 leftArc = new Arc2(0.5 * height, 0.5 * height, 0, Math.PI / 2, Math.PI);
            Arc2 rightArc = new Arc2(0.5 * height, 0.5 * height, 0, 3 * Math.PI / 2, Math.PI);
            Poly2 lfa = leftArc.Discretize(false, 12);
            Poly2 rta = rightArc.Discretize(false, 12);

            Poly3 txtLinePoly = new Poly3();

            // Linker Kreisbogen, Anfangswinkel 90 Grad
            foreach (Vector2 p2 in lfa.Points)
            {
                txtLinePoly.Points.Add(ul + normal * p2.x + toText * p2.y);
            }

            // Untere Linie
            Int32 lPoint1 = txtLinePoly.Points.Add(pos + normal * (0.5 * length));

            // Rechter Kreisbogen, Anfangswinkel 270 Grad
            foreach (Vector2 p2 in rta.Points)
            {
                Int32 lPoint = txtLinePoly.Points.Add(ur + normal * p2.x + toText * p2.y);
            }

            // Obere Linie
            Int32 lPoint2 = txtLinePoly.Points.Add(pos + toText * height + normal * (0.5 * length));
            txtLinePoly.Closed = true;

            return txtLinePoly;
        }

        /// <summary>
        /// Berechnes die Eckpunkte des Labels bei Basislinie
        /// </summary>
        /// <param name="pos">Anchor of the normal</param>
        /// <param name="toText">Distance to Text</param>
        /// <param name="normal">Normal of the case</param>
        /// <param name="length">length of label line</param>
        /// <param name="height">height of label line</param>
        /// <returns>list of points</returns>
        private static Poly3 GetBaseLineLabelPoints(Vector3 pos, Vector3 toText, Vector3 normal, Double length, Double height)
        {
            // This is a rectangle, length along the normal and height toward the text, starting at
            // a copy of pos so the caller's vector is not shared.
            Poly3 txtLinePoly = new Poly3 { Closed = true };
            txtLinePoly.Points.Add((Vector3)pos.Clone());
            Int32 lPoint1 = txtLinePoly.Points.Add(pos + normal * length);
            Int32 lPoint2 = txtLinePoly.Points.Add(pos + toText * height + normal * length);
            Int32 lPoint3 = txtLinePoly.Points.Add(pos + toText * height);
            return txtLinePoly;
        }

        #endregion
    }
}
