using System;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyCore.V2D;
using Brivelin.CyCore.Text;
using System.Runtime.Serialization;

namespace Brivelin.CyCore.Measurement
{
	/// <summary>
	/// BMeasurementText derives from the base class BChildText and holds specific properties of the text.
	/// </summary>
	[Serializable]
	public class BMeasureText : BChildText
	{

		 #region Constructors/Destructor
		/// <summary>
		/// Standard constructor
		/// </summary>
		/// <param name="doc">The document this object is created for.</param>
		/// <param name="parentObject">The owning parent object.</param>
		/// <param name="view">The view in which all the information is to be evaluated.</param>
        /// <param name="properties">The dimension text properties that are defined.</param>
		public BMeasureText(Document doc, BaseObject parentObject, IView view, TextProperties properties, int childTextIndex) 
            : base(doc, parentObject, view, parentObject.IsViewSpecific, properties, true, typeof(BMeasureText), 0, childTextIndex)
		{
		}
		/// <summary>
		/// Copy constructor for the undo, clone operations.
		/// </summary>
		/// <param name="source">The object to copy from.</param>
		public BMeasureText(BMeasureText source) : base(source)
		{
		}
		/// <summary>
		/// Serializable constructor.
		/// </summary>
        /// <param name="info">The SerializationInfo object.</param>
		/// <param name="context">The StreamingContext object.</param>
		protected BMeasureText(SerializationInfo info, StreamingContext context)
            : base(info, context)
		{
		}
		//---------------------------------------------------------------------
		#endregion
		
		#region Public methods and properties
		//---------------------------------------------------------------------
		#endregion
		
		#region Private/Internal members and properties
		//---------------------------------------------------------------------
        /// <summary>
        /// Called from the text modification procedure on each object modification.
        /// </summary>
        protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
        {
            // The base class must apply the data first, so that TextProps already holds the edited
            // values before they are copied to the measure.
            base.OnAppliedData(eventArgs); // IMPORTANT
            BMeasure par = ParentMeasure;
            if (par == null)
                return;
            MeasureProperties dp = par.Props;
            if (dp != null)
            {
                if (dp.TextProps != null)
                    dp.TextProps.CopyValuesFrom(TextProps);
            }
        }
		//---------------------------------------------------------------------
		/// <summary>
		/// Returns a copy of this MeasureText.
		/// </summary>
		public override object Clone()
		{
			BMeasureText copy = new BMeasureText(this);
			copy.objectGuid = Guid.NewGuid();
            // The clone starts detached; the owning line class reassigns its parent.
            copy.Parent = null; // Line class will take care of this
			return copy;
		}
		//---------------------------------------------------------------------
		
		public override object CloneUndo()
		{
			BMeasureText undo = new BMeasureText(this);
			return undo;
		}

		public override string GetTypeName(TypeNameCase nameCase)
		{
			switch(nameCase)
			{
				case TypeNameCase.Plural:
					return ResourceHelper.GetString("CyCoreTexts");
				case TypeNameCase.Genitive:
					return ResourceHelper.GetString("CyCoreLabels");
				case TypeNameCase.Singular:
					return ResourceHelper.GetString("CyCoreLabel");
				default:
					return base.GetTypeName(nameCase);
			}
		}

		public override void Insert2DRep(ViewMan2D viewMan)
		{
            // Labels that are not view specific are drawn only in top views.
            if (!IsViewSpecific && !(viewMan is ViewManTopView))
                return; // this type is intended for the ToPview only
            TextProperties tp = this.TextProps;
            if (tp != null)
            {
                V2DTextModifier modifier = null;
                // The text modifier comes from the owning line's own properties. Cumulative
                // measures choose a modifier per text index, and plain measures use their shared
                // properties. When there is no modifier, standard text is inserted.
                BMeasureLine line = this.Parent as BMeasureLine;
                if (line != null)
                    modifier = line.OwnProps.TextModifier;
                else 
                {
                    BMeasure measure = this.Parent as BMeasure;
                    BMeasureCumulative measurecum = measure as BMeasureCumulative;
                    if (measurecum != null)
                        modifier = measurecum.GetAutoModifier(ChildTextIndex);
                    else if (measure != null)
                        modifier = measure.Props.TextModifier;
                }                
                if (modifier != null)
                {
                    // Modified Text
                    V2DText t = new V2DText(new Vector2(viewMan.WCtoViewManC(this.transformation.Matrix.Origin)), tp.Text, tp.Font,
                        rectHeight, rectWidth, tp.TextData.Scaled, tp.Angle, tp.Color, tp.LineCount, 
                        tp.TextData.HAlign, tp.TextData.VAlign, 
                        V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable, 10);
                    t.TextModifier = modifier;
                    viewMan.InsertV2DObject(this, t);
                }
                else
                {
                    // standard text
                    viewMan.InsertText(this, this.transformation.Matrix.Origin, tp, rectHeight, rectWidth, 
                        V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable);
                }
            }
		}

        private BMeasure ParentMeasure
        {
            get
            {
                // A label may belong directly to a measure or to one of its lines. In the second
                // case the measure is reached through that line's parent.
                BMeasure par = Parent as BMeasure;
                if (par != null)
                    return par;
                BMeasureLine line = Parent as BMeasureLine;
                if (line != null)
                    par = line.Parent as BMeasure;
                return par;
            }
        }
		#endregion
	}
}
