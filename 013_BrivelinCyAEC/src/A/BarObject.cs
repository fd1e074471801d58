/*
 * Wraps an opening-construction bar as a document object so it can be drawn in 2D views, edited
 * through a properties dialog, moved and cloned. The constructor registers a BaseBarProperties
 * entry that holds a clone of the bar. After the dialog applies data, OnAppliedData copies only
 * the start and end positions back onto the live bar. Geometry is recomputed in two places: the
 * bar itself after the object is read, and the bar's parent arrangement in FinalizeUpdate, which
 * also hands that parent to an attached bar editor. 2D drawing and GetPoly2D use the bar contour
 * only once the bar reports IsComputed.
 */
using System;

using Brivelin.CyCore;
using Brivelin.CyCore.V2D;
using Brivelin.PrilaZo;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Controls.OpeningConstruction;



namespace A
{
	internal class BarObject : Brivelin.CyCore.BaseObject
	{
		/// <summary>
		/// The bar is stored as given, while the properties entry added below works on a clone, so
		/// dialog edits reach this bar only through OnAppliedData.
		/// </summary>
		public BarObject( Brivelin.CyCore.Document document, Brivelin.CyAEC.Elements.OpeningConstruction.BarBase bar ) : base( document )
		{
			this.bar = bar;
			int bar_props = this.objectProps.Add( new Brivelin.CyAEC.Controls.OpeningConstruction.BaseBarProperties( bar ) );
		}

		/// <summary>
		/// Copy constructor used by both clone paths; the bar reference is shared with the source,
		/// not copied (Clone then gives the copy its own bar).
		/// </summary>
		public BarObject( BarObject source ) : base (source)
		{
			this.bar = source.bar;
		}
		
		public Brivelin.CyAEC.Elements.OpeningConstruction.BarBase Bar
		{
			get
			{
				return bar;
			}
		}

		internal Brivelin.CyAEC.Controls.OpeningConstruction.BarEditorControl BarEditor
		{
			get
			{
				return barEditor;
			}
			set
			{
				barEditor = value;
			}
		}

		/// <summary>
		/// Returns false whenever the requested modification set includes Delete, even when it is
		/// combined with other flags; any set without Delete is accepted.
		/// </summary>
		public override bool IsMutableBy( Modifications modification )
		{
			if (FlagSet.AnyFlagsSet( modification, Modifications.Delete ))
			{
				return false;
			}

			return true;
		}
		
		/// <summary>
		/// Reacts only to ObjectRead, recomputing the bar's geometry with a null argument after
		/// loading; every other event description is ignored.
		/// </summary>
		public override void UpdateModified(BaseObjectEventArgs eventArgs)
		{
			if (eventArgs.Description == BaseObjectEventDescription.ObjectRead)
			{
				if (bar != null)
					bar.ComputeGeometry( null );
			}
		}
	
		protected override void OnAppliedData( AppliedDataEventArgs eventArgs )
		{
			base.OnAppliedData( eventArgs );

			// The properties entry is looked up by type, and if it is missing nothing is copied.
			// Only StartPos and EndPos are transferred, so other values changed on the cloned bar
			// are not applied here.
			Brivelin.CyAEC.Controls.OpeningConstruction.BaseBarProperties props = this.objectProps.GetTypedObject( typeof( Brivelin.CyAEC.Controls.OpeningConstruction.BaseBarProperties ) ) as Brivelin.CyAEC.Controls.OpeningConstruction.BaseBarProperties;
			if (props != null)
			{
				bar.StartPos.CopyValuesFrom( props.Bar.StartPos );
				bar.EndPos.CopyValuesFrom( props.Bar.EndPos );
			}
		}
		
		public override void Move( Vector3 translation, bool createUndoEntry )
		{
			// Only the x and y parts reach the bar: for a translation of (5, 3, 2) the bar moves
			// by 5 and 3, and the z part is handled only by the base move.
			base.Move( translation, createUndoEntry );
			bar.Translate( translation.x, translation.y );
		}

		public override void Insert2DRep( ViewMan2D viewMan )
		{
			if (bar != null)
			{
				// A bar that is not computed adds nothing to the view, so it cannot be selected
				// there until its geometry exists.
				if (bar.IsComputed)
					viewMan.InsertPoly2( this, bar.Contour, LineProperties.Default, FillProperties.Empty, 
						V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.AccurateSelection );
			}
		}
		
		public override void Insert3DRep( ViewMan3D viewMan )
		{
		}
		
		public override Poly2 GetPoly2D( ViewMan2D viewMan )
		{
			if (bar != null)
			{
				// Returns a new Poly2 built from the contour; with no bar, or a bar that is not
				// computed, the base result is used.
				if (bar.IsComputed)
					return new Poly2(bar.Contour);
			}
			
			return base.GetPoly2D( viewMan );
		}

		public override object Clone()
		{
			BarObject cl = new BarObject( this );
			// A copy gets a fresh identity and its own bar, while CloneUndo keeps the same ones so
			// undo can match the original object.
			cl.objectGuid = Guid.NewGuid();
			if (bar != null)
				cl.bar = (Brivelin.CyAEC.Elements.OpeningConstruction.BarBase)bar.Clone();
			return cl;
		}
				
		public override object CloneUndo()
		{
			return new BarObject( this );
		}
		
		/// <summary>
		/// Only the three listed cases come from resources; any other case falls back to the base
		/// class.
		/// </summary>
		public override string GetTypeName( TypeNameCase nameCase )
		{
			switch (nameCase)
			{
				case TypeNameCase.LowerSingular:
					return Brivelin.CyAEC.ResourceHelper.GetString( PP.L(0x2f4b) );

				case TypeNameCase.UpperSingular:
					return Brivelin.CyAEC.ResourceHelper.GetString( PP.L(0x2f32) );
				
				case TypeNameCase.UpperPlural:
					return Brivelin.CyAEC.ResourceHelper.GetString( PP.L(0x2f15) );
			}

			return base.GetTypeName( nameCase );
		}
		
		/// <summary>
		/// After the base update, the parent arrangement is recomputed and then passed to the
		/// editor, so the editor receives the recomputed parent; a bar without a parent skips both
		/// steps.
		/// </summary>
		public override void FinalizeUpdate(bool initializeResult)
		{
			base.FinalizeUpdate(initializeResult);

			if (bar != null)
			{
				if (bar.Parent != null)
				{
					bar.Parent.ComputeGeometry();

					if (this.barEditor != null)
						this.barEditor.BarArrangement = bar.Parent;
				}
			}
		}

		#region variables
		/// <summary>
		/// Set from outside through BarEditor and may be null, in which case FinalizeUpdate skips
		/// updating it.
		/// </summary>
		private Brivelin.CyAEC.Controls.OpeningConstruction.BarEditorControl barEditor;
		/// <summary>
		/// Shared with the source in the copy constructor; only Clone replaces it with a separate
		/// clone.
		/// </summary>
		protected Brivelin.CyAEC.Elements.OpeningConstruction.BarBase bar;
		#endregion
	}
}
