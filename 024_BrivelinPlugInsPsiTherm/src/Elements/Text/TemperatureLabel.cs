/*
 * Shows a temperature as a label tied to an attachment point, reading the value from the parent
 * PsiDetailElement or from a fixed setting. The label's own position is the translation of its
 * transformation. The attachment point sits in a Poly3 that follows the parent's transforms, while
 * the label refuses its own move, translate and transform. Its text and world size are refreshed
 * through OwnTextLabelProps, then UpdateTextLabelValues, at construction, when data is applied and
 * when the parent changes. Insert2DRep draws an underline, a leader back to the attachment point
 * and the text. TemperatureLabelProperties holds the label-specific settings: auto or fixed
 * temperature, line and fill properties, and item text. It serializes them under named keys and
 * supplies a dialog page and config defaults.
 */
using System;
using System.Text;
using System.Drawing;
using Brivelin.CyCore;
using Brivelin.CyCore.Text;
using Brivelin.CyCore.Collections;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Configuration;

namespace Brivelin.PlugIns.PsiTherm.Elements.Text
{
	/// <summary>
	/// A text label whose string is a temperature sampled at attachmentPoints[0]; its settings live
	/// in a TemperatureLabelProperties found in objectProps.
	/// </summary>
	[Serializable]
	public class TemperatureLabel : BChildText
	{
		#region Member Variables
		/// <summary>
		/// Holds one point, read everywhere as index 0: the spot whose temperature is shown. It
		/// moves only through OnParentTransformed, not with the label's own transformation.
		/// </summary>
		private readonly Poly3 attachmentPoints;
		#endregion
		#region Constructors
		/// <summary>
		/// The caller's labelProperties are cloned, so later edits to that instance do not reach
		/// this label; pos becomes the attachment point.
		/// </summary>
		public TemperatureLabel( Document doc, BaseObject parentObject, IView view, bool viewSpecific,
			TextProperties properties, TemperatureLabelProperties labelProperties, Vector3 pos ) :
			base( doc, parentObject, view, viewSpecific, properties, true, null, 0, 0 )
		{
			attachmentPoints = new Poly3();
			int iIndex = attachmentPoints.Points.Add( new Vector3( pos ) );

			if( labelProperties != null )
				objectProps.Insert( 0, (TemperatureLabelProperties)((TemperatureLabelProperties)labelProperties).Clone() );

			// Fills the text from the temperature and computes rectHeight and rectWidth; with null
			// labelProperties it returns early unless objectProps already holds label properties.
			OwnTextLabelProps();		//	must be after objectProps.insert
		}

		/// <summary>
		/// Used by both Clone and CloneUndo; the attachment Poly3 is built anew from the source's.
		/// </summary>
		public TemperatureLabel( TemperatureLabel source )
			: base( source )
		{
			attachmentPoints = new Poly3( source.attachmentPoints );
		}

		protected TemperatureLabel( System.Runtime.Serialization.SerializationInfo info,
			System.Runtime.Serialization.StreamingContext context )
			: base( info, context )
		{
			// Reads the key written by GetObjectData.
			attachmentPoints = (Poly3)info.GetValue( "attachmentPoints", typeof( Poly3 ) );
		}
		#endregion

		#region BaseObject Overrides
		/// <summary>
		/// Scale flags are tested first, so Scale|Move returns true; Move, Translate or Transform
		/// without a scale flag returns false; any other flag set returns true.
		/// </summary>
		public override bool IsMutableBy( Modifications modification )
		{
			if( FlagSet.AnyFlagsSet( modification, Modifications.Scale ) )
				return true;
			if( FlagSet.AnyFlagsSet( modification, Modifications.NonUniformScale ) )
				return true;

			if( FlagSet.AnyFlagsSet( modification, Modifications.Move | Modifications.Translate | Modifications.Transform ) )
				return false;

			return true;
		}

		protected override void OnAppliedData( AppliedDataEventArgs eventArgs )
		{
			base.OnAppliedData( eventArgs );
			// Recomputes text after the base applies data, so a changed AutoTemp or Temperature
			// shows at once.
			OwnTextLabelProps();
		}
		#endregion

		#region Cloneable Implementation
		public override object Clone()
		{
			TemperatureLabel temperatureLabelClone = new TemperatureLabel( this );
			// A fresh guid and no parent make the clone a separate object; CloneUndo assigns
			// neither and keeps what the copy constructor carried.
			temperatureLabelClone.objectGuid = Guid.NewGuid();
			temperatureLabelClone.Parent = null;
			return temperatureLabelClone;
		}

		public override object CloneUndo()
		{
			TemperatureLabel temperatureLabelClone = new TemperatureLabel( this );
			return temperatureLabelClone;
		}

		#endregion //Cloneable Implementation

		#region BaseObject Implementation

		//
		// UI & CoreObject interfaces
		//

		public override string GetTypeName(TypeNameCase nameCase)
		{
			// Generic, Singular and Plural come from resources; any other case falls to the base.
			switch(nameCase)
			{
				case TypeNameCase.Generic:
					return ResourceHelper.GetString("TemperatureLabel.Generic.TypeName");
				case TypeNameCase.Singular:
					return ResourceHelper.GetString("TemperatureLabel.Singular.TypeName");
				case TypeNameCase.Plural:
					return ResourceHelper.GetString("TemperatureLabel.Plural.TypeName");
				default: 
					return base.GetTypeName(nameCase);
			}
			
		}

		//
		// ISerializable
		//
		public override void GetObjectData( System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context )
		{
			base.GetObjectData( info, context );
			// Same key the serialization constructor reads.
			info.AddValue( "attachmentPoints", attachmentPoints );
		}

		/// <summary>
		/// Builds the 2D display: an underline along the text's bottom edge, a leader line when the
		/// label sits away from its attachment point, and the text. Any exception is logged and not
		/// rethrown, so drawing stops at the failing step.
		/// </summary>
		public override void Insert2DRep( ViewMan2D viewMan )
		{
			try
			{

				// A label that is not view-specific is drawn only in top views.
				if( !IsViewSpecific )
				{
					if( viewMan is ViewManTopView == false )
						return;
				}

				ViewManSection sectionViewMan = viewMan as ViewManSection;
				TemperatureLabelProperties temperatureLabelProps = TextLabelProps ;

				TextProperties textProps = TextProps;

				if( temperatureLabelProps == null || textProps == null )
					return;

				// The label position comes from the transformation, independent of the attachment
				// point, so the two differ once the label is dragged away.
				Vector3 labelPosition = this.transformation.ExtractTranslate();

				Vector3 labelInsertPosition = ( Vector3 )labelPosition.Clone();
				//
				// Adjustment for correct text alignment, based on properties
				//
				Vector3 textShiftPosition = labelPosition.Clone() as Vector3;
				// unitX and unitY are world vectors for one view unit along each axis, taken as
				// differences from the mapped origin so any view offset cancels.
				Vector3 startTextOfset = viewMan.ViewManCtoWC( Vector3.zeroVector );
				Vector3 unitY = viewMan.ViewManCtoWC( Vector3.unitY ) - startTextOfset;
				Vector3 unitX = viewMan.ViewManCtoWC( Vector3.unitX ) - startTextOfset;
				if( ( unitY == null ) || ( unitX == null ) )
					return;

				Color textColor = Color.Empty;

				PsiDetailElement parentDetail = Parent as PsiDetailElement;

				TextProperties textPropsTouse = textProps;
				TemperatureLabelProperties tempLabelPropsTouse = temperatureLabelProps;

				// When the attachment point lies within 1e-3 in 2D of the parent's
				// PosOfMinTempInside and GetFRsiColor is non-empty, text and lines take that
				// color.
				if( parentDetail != null )
				{
					Vector2 pos2;
					pos2 = new Vector2( this.attachmentPoints[0] );
					if( parentDetail.PosOfMinTempInside != null )
					{
						if( pos2.GetDistanceTo( parentDetail.PosOfMinTempInside ) < 1e-3 )
						{
							textColor = parentDetail.GetFRsiColor();
							if (!textColor.IsEmpty)
							{
								// Copies are changed, not the stored properties, so the override
								// lasts only for this drawing.
								textPropsTouse = new TextProperties( textProps ) ;
								textPropsTouse.TextData.Color = textColor ;
								tempLabelPropsTouse = new TemperatureLabelProperties( temperatureLabelProps );
								tempLabelPropsTouse.LineProps.LineColor = textColor ;
							}
						}
					}
				}

				double rHeight, rWidth;
				rHeight = rectHeight;
				rWidth = rectWidth;
				// Unscaled text keeps its size on screen, so its world size grows with the view
				// scale; for example, width 2 at scale 50 gives 100.
				if( !textPropsTouse.TextData.Scaled )
				{
					rHeight *= viewMan.Scale;
					rWidth *= viewMan.Scale;
				}
				// These shifts move textShiftPosition from the anchor to the left bottom corner of
				// the text box. With HCenter and width 100 it moves 50 units along -unitX; Left
				// adds no horizontal shift and Bottom adds no vertical shift.
				if( textPropsTouse.TextData.HAlign == HAlignment.HCenter )
				{
					textShiftPosition -= unitX * ( 0.5 * rWidth );
				}
				else if( textPropsTouse.TextData.HAlign == HAlignment.Right )
				{
					textShiftPosition -= unitX * ( rWidth );
				}

				if( textPropsTouse.TextData.VAlign == VAlignment.VCenter )
				{
					textShiftPosition -= unitY * ( 0.5 * rHeight );
				}
				else if( textPropsTouse.TextData.VAlign == VAlignment.Top )
				{
					textShiftPosition -= unitY * ( rHeight );
				}
				if( rWidth > 1.0e-5 )				//	create if we have width, not length
				{
					// Section views take the no-clip insert; every other view uses
					// InsertLineSegment, with the same endpoints and flags.
					if( sectionViewMan != null )
					{
						sectionViewMan.InsertLineSegmentNoClip( this, textShiftPosition,
						textShiftPosition + unitX * ( rWidth ),
						tempLabelPropsTouse.LineProps, Brivelin.CyCore.V2D.V2DObjectBehaviorFlags.Visible | Brivelin.CyCore.V2D.V2DObjectBehaviorFlags.PickAwareFlags | Brivelin.CyCore.V2D.V2DObjectBehaviorFlags.EditAwareFlag );
					}
					else
					{
						viewMan.InsertLineSegment( this, textShiftPosition,
						textShiftPosition + unitX * ( rWidth ),
						tempLabelPropsTouse.LineProps, Brivelin.CyCore.V2D.V2DObjectBehaviorFlags.Visible | Brivelin.CyCore.V2D.V2DObjectBehaviorFlags.PickAwareFlags | Brivelin.CyCore.V2D.V2DObjectBehaviorFlags.EditAwareFlag );

					}
				}

				if( labelPosition != null )
				{
					// No leader is drawn while the label still sits on its attachment point.
					if( !labelPosition.NearEqual( attachmentPoints[0] ) )
					{
						if( sectionViewMan != null )
						{
							sectionViewMan.InsertLineSegmentNoClip( this,
							attachmentPoints[0],
							labelPosition,
							tempLabelPropsTouse.LineProps,
							Brivelin.CyCore.V2D.V2DObjectBehaviorFlags.Visible | Brivelin.CyCore.V2D.V2DObjectBehaviorFlags.PickAwareFlags | Brivelin.CyCore.V2D.V2DObjectBehaviorFlags.EditAwareFlag,
							17 );
						}
						else
						{
							viewMan.InsertLineSegment( this,
							attachmentPoints[0],
							labelPosition,
							tempLabelPropsTouse.LineProps,
							Brivelin.CyCore.V2D.V2DObjectBehaviorFlags.Visible | Brivelin.CyCore.V2D.V2DObjectBehaviorFlags.PickAwareFlags | Brivelin.CyCore.V2D.V2DObjectBehaviorFlags.EditAwareFlag,
							17 );
						}
					}
				}

				// Empty text gives no text item, though the underline and leader may still be
				// drawn.
				if( textProps.Text.Length > 0 )
				{
					// The text gets the unshifted label position and the stored rectHeight and
					// rectWidth, not the scaled rHeight and rWidth.
					viewMan.InsertText( this, labelInsertPosition,
					textPropsTouse, rectHeight, rectWidth,
					Brivelin.CyCore.V2D.V2DObjectBehaviorFlags.Visible | Brivelin.CyCore.V2D.V2DObjectBehaviorFlags.PickAwareFlags | Brivelin.CyCore.V2D.V2DObjectBehaviorFlags.EditAwareFlag,
					17 );
				}
			}
			catch( Exception ex )
			{
				// Only the stack trace is logged.
				Logging.Log( null, ex.StackTrace, LoggingType.Error );
			}


		}

		//
		// Event dispatching functions
		//

		protected override void OnParentChanged( BaseObjectEventArgs eventArgs )
		{
			base.OnParentChanged( eventArgs );
			// The temperature depends on the parent being a PsiDetailElement, so a new parent
			// means new text.
			OwnTextLabelProps();
		}

		protected override void OnParentTransformed( BaseObjectEventArgs eventArgs )
		{
			// Applies the parent's motion to the attachment point so it stays on the same spot of
			// the parent; the label's own transformation is left to the base.
			base.OnParentTransformed( eventArgs );

			BaseObjectEventDescription eventDesc = eventArgs.Description;

			if( eventDesc == BaseObjectEventDescription.Translated )
			{
				attachmentPoints.Translate( eventArgs.Data as Vector3 );
			}
			else if( eventDesc == BaseObjectEventDescription.Rotated )
			{
				BaseObjectEventDataRotated eventData = eventArgs.Data as BaseObjectEventDataRotated;
				if( eventData != null )
				{
					attachmentPoints.Rotate( eventData.Center, eventData.Axis, eventData.Angle );
				}
			}
			else if( eventDesc == BaseObjectEventDescription.Mirrored )
			{
				BaseObjectEventDataMirrored eventData = eventArgs.Data as BaseObjectEventDataMirrored;
				if( eventData != null )
				{
					// The mirror plane passes through eventData.Center, with the normalized axis
					// as its normal.
					Matrix4 mirrorMatrix =
						Matrix4.Mirror( new Plane( eventData.Axis.Normalized(), eventData.Center ) );
					attachmentPoints.Transform( mirrorMatrix );
				}
			}
			else if( eventDesc == BaseObjectEventDescription.Transformed )
			{
				Matrix4 eventData = eventArgs.Data as Matrix4;
				if( eventData != null )
				{
					attachmentPoints.Transform( eventData );
				}
			}
		}
		#endregion //BaseObject Implementation

		#region Properties
		//
		// Type Specific Properties
		//
		[AssignableProperty( typeof( ResourceHelper ), "strCommonProps" )]
		public TemperatureLabelProperties TextLabelProps
		{
			// Returns null when objectProps holds no TemperatureLabelProperties; callers check for
			// that.
			get
			{
				return objectProps.GetTypedObject( typeof( TemperatureLabelProperties ) ) as TemperatureLabelProperties;
			}
		}
		#endregion

		#region Member Functions
		/// <summary>
		/// The text is updated before the world dimensions because the size is measured from the
		/// new text in the active view.
		/// </summary>
		private void OwnTextLabelProps()
		{
			TemperatureLabelProperties temperatureLabelProps = TextLabelProps;
			TextProperties textProps = TextProps;

			if( textProps == null || temperatureLabelProps == null )
				return;

			UpdateTextLabelValues( Parent, attachmentPoints[0], temperatureLabelProps, textProps );
			textProps.UpdateWorldDimensions( Application.ActiveView, ref rectHeight, ref rectWidth );
		}

		/// <summary>
		/// Update all text which depend on their location.
		/// </summary>
		internal static void OwnTextLabelValues( Document doc, BaseObjectCollList bocList )
		{
			// enabled records whether views were really disabled, so the finally block re-enables
			// only in that case, including the early return below.
			bool enabled = false;
			try
			{
				//
				// First, get all the TemperatureLabels
				//
				BaseObjectCollList tempLabelList = new BaseObjectCollList();
				foreach( BaseObject obj in bocList )
				{
					if( obj is TemperatureLabel )
						tempLabelList.Add( obj );
				}
				// With no temperature labels in the list, views are never disabled.
				if( tempLabelList.Count < 1 )
					return;

				//
				//  These need to be turned off to avoid redrawing while doing parent object change.
				//  Otherwise, we get a crash.  This causes "Update Display" to be done earlier.
				//
				enabled = doc.DisableAllViewMans( ViewManEnableToggleFlags.UpdateDisplay );
				//
				// Here, we assign each of the TemperatureLabels the highest level object in the heirarchy of insertion.
				//
				PsiDetailElement parentDetail = PsiDetailElement.Find( bocList );
				// Each label is reparented, refreshed, then removed and reinserted in the views so
				// its display matches the new text.
				foreach( TemperatureLabel ACTLabel in tempLabelList )
				{
					ACTLabel.Parent = parentDetail;
					ACTLabel.OwnTextLabelProps();
					doc.ViewManRemove( ACTLabel, false );
					doc.ViewManInsert( ACTLabel, false );
				}
			}
			catch( Exception ex )
			{
				Logging.Log( null, ex.StackTrace, LoggingType.Error );
			}
			finally
			{
				if( enabled == true )
					doc.EnableAllViewMans( true );
			}
		}

		/// <summary>
		/// In fixed mode the stored temperature is rounded to 2 decimals and suffixed with the
		/// unit; for example, 21.4567 gives "21.46" plus the unit. ToString uses the current
		/// culture's decimal separator.
		/// </summary>
		internal static void UpdateTextLabelValues( BaseObject parentObject, Vector3 position, TemperatureLabelProperties tempLabelProps, TextProperties textProps  )
		{
			if( !tempLabelProps.AutoTemp )
			{
				double fixedTemp = Math.Round( tempLabelProps.Temperature, 2 );
				textProps.Text = fixedTemp.ToString();
				textProps.Text += ResourceHelper.GetString( "General.MeasurementUnitC" );
				return;
			}

			// Auto mode defaults to the not-assigned string when the parent is not a
			// PsiDetailElement or gives no temperature under the point.
			string temperatureString = ResourceHelper.GetString( "General.NotAssigned" );

			PsiDetailElement parentDetail = parentObject as PsiDetailElement;
			if( parentDetail != null )
			{
				double temp = 0;
				// The position is reduced to 2D for the lookup.
				if( parentDetail.GetTemperatureUnderPoint( new Vector2( position ), ref temp ) )
				{
					// The unrounded sample is stored back, so switching to fixed mode keeps the
					// last value.
					tempLabelProps.Temperature = temp;
					temp = Math.Round( temp, 2 );
					temperatureString = temp.ToString();
					temperatureString += ResourceHelper.GetString( "General.MeasurementUnitC" );
				}
			}

			textProps.Text = temperatureString;
		}


		/// <summary>
		/// Returns null when length or height is near zero. Otherwise it builds a closed outline:
		/// points from one arc, the line midpoint, points from a second arc, and a closing point
		/// one height along arrowAxis above the midpoint.
		/// </summary>
		private static Poly3 getLabeledArrow( Vector3 orgPoint, Vector3 arrowAxis, Vector3 lineAxis, double lineLength, double height )
		{
			if( ( Util.NearZero( lineLength ) ) || ( Util.NearZero( height ) ) )
				return null;
			double htmp = .3 * height;
			// With height 10, htmp is 3: cbase lies 5 along arrowAxis and 3 along lineAxis, and
			// cline lies 3 before the line's end.
			Vector3 cbase = orgPoint + arrowAxis * ( 0.5 * height ) + lineAxis * htmp;
			Vector3 cline = orgPoint + lineAxis * ( lineLength - htmp ) + arrowAxis * ( 0.5 * height );

			Arc2 arcSemiArrowhead = new Arc2( 0.5 * height, 0.5 * height, 0, Math.PI / 2, Math.PI );

			Arc2 arcSemiTailhead = new Arc2( 0.5 * height, 0.5 * height, 0, 3 * Math.PI / 2, Math.PI );
			Poly2 polyArrowhead = arcSemiArrowhead.Discretize( false, 12 );

			Poly2 polyTailhead = arcSemiTailhead.Discretize( false, 12 );

			Poly3 polyArrow = new Poly3();

			foreach( Vector2 vertex in polyArrowhead.Points )
			{
				int iPoint = polyArrow.Points.Add( cbase + lineAxis * vertex.x + arrowAxis * vertex.y );
			}
			int ihead = polyArrow.Points.Add( orgPoint + lineAxis * ( lineLength * 0.5 ) );
			foreach( Vector2 vertex in polyTailhead.Points )
			{
				int iTail = polyArrow.Points.Add( cline + lineAxis * vertex.x + arrowAxis * vertex.y );
			}

			//end of arrow
			int ilast = polyArrow.Points.Add( orgPoint + arrowAxis * height + lineAxis * ( lineLength * 0.5 ) );

			polyArrow.Closed = true;
			return polyArrow;
		}

		/// <summary>
		/// Returns a closed rectangle; with lineLength 20, halfHeight 4 and unit axes, its corners
		/// are (0,0), (20,0), (20,4) and (0,4).
		/// </summary>
		private static Poly3 getLabeledLeader( Vector3 orgPoint, Vector3 arrowAxis, Vector3 lineAxis, double lineLength, double halfHeight )
		{
			Poly3 polyOut = new Poly3();
			polyOut.Closed = true;
			polyOut.Points.Add( ( Vector3 )orgPoint.Clone() );
			int iArrowBase = polyOut.Points.Add( orgPoint + lineAxis * ( lineLength ) );
			int iDoglegBase = polyOut.Points.Add( orgPoint + arrowAxis * halfHeight + lineAxis * ( lineLength ) );
			polyOut.Points.Add( orgPoint + arrowAxis * halfHeight );

			return polyOut;
		}
		#endregion
	}

	/// <summary>
	/// Label-specific settings, stored in the label's objectProps and edited through a dialog page.
	/// </summary>
	[Serializable]
	public class TemperatureLabelProperties : BaseProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		#region Private Member Variables

		private string itemText;
		private ChildTextLabelType labelType;
		private LineProperties lineProps = null;
		private FillProperties fillProps = null;
		/// <summary>
		/// The fixed value in manual mode; in auto mode, the last sampled temperature.
		/// </summary>
		private double temperature;
		/// <summary>
		/// New properties start in auto mode, reading the temperature from the parent.
		/// </summary>
		private bool autoTemp = true;
		#endregion
		public TemperatureLabelProperties()
			: base( typeof( TemperatureLabel ), 0 )
		{
			itemText = String.Empty;
			labelType = ChildTextLabelType.Note;
			lineProps = new LineProperties();
			fillProps = new FillProperties();
		}

		public TemperatureLabelProperties( TemperatureLabelProperties source )
			: base( source )
		{
			// Fields are filled by YourSourceToMe; lineProps and fillProps are null here, so new
			// copies are built rather than shared.
			if( source == null )
				throw new BaseArgumentNullException( "source", "TemperatureLabelProperties.TemperatureLabelProperties" );

			source.YourSourceToMe( this );
		}

		//
		// Serialization Constructor
		//
		protected TemperatureLabelProperties( System.Runtime.Serialization.SerializationInfo info,
			System.Runtime.Serialization.StreamingContext context )
			: base( info, context )
		{
			// Reads the six keys written by GetObjectData.
			itemText = info.GetString( "itemText" );
			labelType = ( ChildTextLabelType )info.GetValue( "labelType", typeof( ChildTextLabelType ) );
			lineProps = ( LineProperties )info.GetValue( "lineProps", typeof( LineProperties ) );
			fillProps = ( FillProperties )info.GetValue( "fillProps", typeof( FillProperties ) );
			temperature = ( double )info.GetValue( "temperature", typeof( double ) );
			autoTemp = ( bool )info.GetValue( "autoTemp", typeof( bool ) );
		}

		#region Public Member Variables

		//
		// Persistable
		//
		[AssignableProperty( typeof( ResourceHelper ), "strLabelItemText", AssignablePropertyType.LabelText )]
		public string ItemText
		{
			get
			{
				return itemText;
			}

			set
			{
				itemText = value;
			}
		}

		[AssignableProperty( typeof( ResourceHelper ), "strLineProperties" )]
		public LineProperties LineProps
		{
			get
			{
				return lineProps;
			}
		}

		[AssignableProperty( typeof( ResourceHelper ), "strFillProperties" )]
		public FillProperties FillProps
		{
			get
			{
				return fillProps;
			}
		}

		[AssignableProperty( typeof( ResourceHelper ), "strTemperature" )]
		public double Temperature
		{
			get
			{
				return temperature;
			}
			set
			{
				temperature = value;
			}
		}

		[AssignableProperty( typeof( ResourceHelper ), "strAutoTemp" )]
		public bool AutoTemp
		{
			get
			{
				return autoTemp;
			}
			set
			{
				autoTemp = value;
			}
		}
		//
		// Nonpersistable
		//
		private BaseObject ParentBaseObject
		{
			// Returns the grandparent when the parent is a BChildTextLabel, else null.
			get
			{
				BChildTextLabel labelParentObject = Parent as BChildTextLabel;
				if( labelParentObject != null )
					return labelParentObject.Parent;
				else
					return null;
			}
		}

		private IItemTextProvider ParentItemTextProvider
		{
			get
			{
				return ParentBaseObject as IItemTextProvider;
			}
		}

		#endregion

		#region CyDialogData Implementation
		public override void CopyValuesTo( CyDialogData destination )
		{
			if( destination == null )
				throw new BaseArgumentNullException( "destination" );

			// Copying onto itself does nothing, and a destination of another type throws.
			if( destination == this )
				return;

			TemperatureLabelProperties dest = destination as TemperatureLabelProperties;

			if( dest == null )
				throw new BaseArgumentException( "Destination type mismatch." );

			YourSourceToMe( dest );
		}
		#endregion

		#region ICyDialogPageProvider Implementation

		/// <summary>
		/// Adds the page under ParentPageNode when given, else at the container's root; icons load
		/// from embedded resources of the PsiTherm assembly.
		/// </summary>
		public bool AddDialogPages( CyDialogPageArgs args )
		{

			if( args == null )
				return false;

			Pages.TemperatureLabelPage page = new Brivelin.PlugIns.PsiTherm.Elements.Pages.TemperatureLabelPage();

			page.ListImage =
			   new Bitmap( typeof( Brivelin.PlugIns.PsiTherm.PsiTherm ),
			   "Brivelin.PlugIns.PsiTherm.Resources.Objects.Labels.LineText.ico"  );
			page.TreeImage =
			   new Bitmap( typeof( Brivelin.PlugIns.PsiTherm.PsiTherm ),
			   "Brivelin.PlugIns.PsiTherm.Resources.Objects.Labels.LineText16x16.ico" );

			page.SetDataReference( this );
			if( args.ParentPageNode != null )
			{
				Brivelin.CyGUI.Base.CyPageNode pageNode = args.ParentPageNode.PageNodes.Add( page );
			}
			else
			{
				Brivelin.CyGUI.Base.CyPageNode pageNode = args.PageContainer.PageNodes.Add( page );
			}

			return true;
		}

		/// <summary>
		/// ItemText is read only when the option and its value exist. The results from the line and
		/// fill properties are ignored, so this returns true whenever a category exists.
		/// </summary>
		public bool ReadDefaults( CyDialogDefaultsEventArgs eventArgs )
		{
			CyConfigCategory category = eventArgs.ConfigCategory;
			if( category == null )
				return false;

			CyConfigOption option = null;

			option = category.Options[ "ItemText" ];
			if( option != null )
			{
				if( option.Value != null )
					itemText = ( string )option.Value;
			}
			//defaults for labelType is done at creation time of parent text label and not here
			lineProps.ReadDefaults( eventArgs );
			bool ret = fillProps.ReadDefaults( eventArgs );

			return true;
		}

		public bool WriteDefaults( CyDialogDefaultsEventArgs eventArgs )
		{
			CyConfigCategory category = eventArgs.ConfigCategory;
			if( category == null )
				return false;

			CyConfigOption option = null;

			option = category.Options["ItemText", true];
			if( option != null )
			{
				option.Value = itemText;
			}

			bool ret1 = lineProps.WriteDefaults( eventArgs );
			bool ret2 = fillProps.WriteDefaults( eventArgs );

			// The result is PersistChanges' result alone; the line and fill results are ignored.
			return category.Configuration.PersistChanges();
		}
		#endregion //ICyDialogPageProvider Implementation

		#region Other Public Functions
		//
		// Cloneable Implementation
		//
		public override object Clone()
		{
			// A deep copy through the copy constructor; the guid and parent are not touched,
			// unlike TemperatureLabel.Clone.
			TemperatureLabelProperties tempLblProps = new TemperatureLabelProperties( this );
			return tempLblProps;
		}

		//
		// Serialization Implementation
		//
		public override void GetObjectData( System.Runtime.Serialization.SerializationInfo info,
			System.Runtime.Serialization.StreamingContext context )
		{
			base.GetObjectData( info, context );
			info.AddValue( "itemText", itemText );
			info.AddValue( "labelType", labelType );
			info.AddValue( "lineProps", lineProps );
			info.AddValue( "fillProps", fillProps );
			info.AddValue( "temperature", temperature );
			info.AddValue( "autoTemp", autoTemp );
		}
		#endregion

		#region Non-Public Member Functions
		/// <summary>
		/// Copies from this instance into dest. Existing line and fill objects in dest are updated
		/// in place, so holders of those references see the new values; missing ones are created.
		/// </summary>
		private void YourSourceToMe( TemperatureLabelProperties dest )
		{
			// Copy this data over (strings are immutable, hence a shallow copy, no need for "Deep Copy")
			dest.itemText = itemText;
			dest.labelType = labelType;
			dest.autoTemp = autoTemp;
			dest.temperature = temperature;
			if( dest.lineProps == null )
				dest.lineProps = new LineProperties( lineProps );
			else
				lineProps.CopyValuesTo( dest.lineProps );

			if( dest.fillProps == null )
				dest.fillProps = new FillProperties( fillProps );
			else
				fillProps.CopyValuesTo( dest.fillProps );
		}
		#endregion
	}
}
