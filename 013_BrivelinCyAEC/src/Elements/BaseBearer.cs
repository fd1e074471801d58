using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;

using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Elements.Layer;
using Brivelin.CyAEC.Elements.Wall;
using Brivelin.CyAEC.Materials;
using Brivelin.CyAEC.Model;
using Brivelin.CyCore;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Public;
using Brivelin.CySolid;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI;

using System.Runtime.Serialization;

namespace Brivelin.CyAEC.Elements
{
	/// <summary>
	/// AEC base bearer.
	/// </summary>
  [Serializable]
  public class BaseBearer : BaseWall
	{
		#region Constructors
		/// <summary>
		/// Construct a bearer from start and end point in 2D
		/// </summary>
		/// <param name="doc"></param>
		/// <param name="parentNode"></param>
    /// <param name="p1">Start point</param>
    /// <param name="p2">End point</param>
		/// <param name="ll">Lower level</param>
		/// <param name="ul">Upper level</param>
		/// <param name="propsList"></param>
    public BaseBearer( Document doc, IAECModelNode parentNode, Vector3 p1, Vector3 p2,
      double ll, double ul, IList propsList ) :
			base( doc, parentNode, p1, p2, ll, ul, propsList )
		{
		}

		// For internal use
		internal BaseBearer( Vector3 p1, Vector3 p2, double ll, double ul,
      BaseWallProperties wallProps, BaseLayoutProperties layoutProps ) :
			base( p1, p2, ll, ul, wallProps, layoutProps )
		{
		}

    /// <summary>
    /// Copy constructor.
    /// </summary>
    public BaseBearer( BaseBearer source )
      : base( source )
    {
    }



		/// <summary>
		/// Constructor for serialization.
		/// </summary>
		protected BaseBearer( SerializationInfo info, StreamingContext context ) :
			base( info, context )
		{
		}
		#endregion

		#region Overrides - AECObject

		/// <summary>
		/// Get item description.
		/// </summary>
		public override string ItemDescription
    {
      get
      {
        // Index 1 of the unit table is taken as the length unit; with no unit the plain base
        // description is returned.
        Unit unitLength = Brivelin.CyCore.Application.Settings.Unit.Units[1];
        if( unitLength != null )
        {
          // Thickness and height are formatted in that unit and placed after the base description.
          return String.Format( ResourceHelper.GetString( "BaseBearerLengthString" ),
            base.ItemDescription, unitLength.FormatValue( Thickness, false ), unitLength.FormatValue( Height, false ) );
        }

        return base.ItemDescription;
      }
    }

		/// <summary>
		/// Override to update properties.
		/// </summary>
		/// <param name="eventArgs">Used to determine what needs to be updated</param>
		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			base.OnAppliedData(eventArgs);

			// Load all materials...
      foreach( AECMaterial m in this.Props.Materials )
      {
        // Materials are pushed into the visualization list before any geometry or scene node is
        // rebuilt, so the new object picks them up.
        m.UpdateVisuMaterials( this.visualizationMaterials );
      }

			// No data given, update everything...
			if( eventArgs == null || eventArgs.EventArgs == null )
			{
				// Update the object itself...
				Update( true );
				// The solid is rebuilt after Update so that it follows the refreshed parameters.
				ConstructSolidGeometry();

        if( Props.WallType == WallType.UnderBeam )
        {
          // An under-beam bearer is hung from the unfinished ceiling of its story, so its top
          // meets the ceiling.
          BStory story = AECManager.GetStoryFromFoil( Document, Foil );
          Vector2 thisLocation = new Vector2( transformation.ExtractTranslate() );
          double beamLevel = transformation.ExtractTranslate().z;
          double ceilingLevel = story.LevelAtPos( thisLocation, StoryLevelType.UnfinishedCeiling, false );

          // Shifts vertically so the base sits at ceiling minus height. For example, with ceiling
          // 2.60, height 0.40 and current level 2.00, the move is 0.20 and the new base is 2.20.
          Move( new Vector3( 0, 0, ceilingLevel - Props.Height - beamLevel ), false );
        }

        // Create the visualization object or rebuild it if necessary.

        visualizationObject = CreateVisualizationObject();
      }
			else
			{
        switch( eventArgs.EventArgs.Reason )
        {
          default:
            // Other reasons need no update here.
            return;

          case DialogChangeReason.Appearance:
            // Appearance changes only refresh materials on the existing scene nodes and leave the
            // geometry unchanged.
            OnAppliedDataAppearance();
            return;

          case DialogChangeReason.Geometry:
            // A geometry change updates the element but does not rebuild the solid or the
            // visualization object here.
            Update( true );
            break;

          case DialogChangeReason.DataFile:
            break;
        }
			}
    }
    #endregion

    #region Overrides - BaseObject

    /// <summary>
    /// Get type name.
    /// </summary>
    public override string GetTypeName( TypeNameCase nameCase )
    {
      if( nameCase == TypeNameCase.Word )
      {
        // An under-beam bearer gets its own type word; other cases are left to the base class.
        if( Props.WallType == WallType.UnderBeam )
        {
          return ResourceHelper.GetString( "TypeNameUnderBeam" );
        }

        return ResourceHelper.GetString( "TypeNameBearer" );
        
      }
      else
      {
        return base.GetTypeName( nameCase );
      }
    }

    #endregion

    #region Overrides - CyCore.Interface.IUserInterface

    /// <summary>
    /// Prepare dialog pages.
    /// </summary>
    public override IList PreparePageDialog( CyDialogPageArgs args )
    {
      if( args == null )
      {
        return null;
      }

      // Title
      if( Props.WallType == WallType.UnderBeam )
      {
        args.PageDialog.Text = ResourceHelper.GetString( "TypeNameUnderBeam" );
      }
      else
      {
        args.PageDialog.Text = ResourceHelper.GetString( "TypeNameBearer" );
      }

      // Add pages all pages
      IList pages = AddDialogPages( args );

      // Setup page dialog events
      args.PageDialog.DataEventHandling = PageEventHandlingType.Individual;
      // Data pages handle their events individually, defaults use the default handling, and
      // previews are passed to the parent.
      args.PageDialog.DefaultsEventHandling = PageEventHandlingType.Default;
      args.PageDialog.PreviewEventHandling = PageEventHandlingType.Parent;

      return pages;
    }

    #endregion

    #region Methods - CyCore.BaseObject

    /// <summary>
    /// Clone.
    /// </summary>
    public override object Clone()
    {
      // The clone gets a fresh identity so it does not share a guid with the source.
      return new BaseBearer( this ) { objectGuid = Guid.NewGuid() };
    }

    #endregion

    #region Overrides - AECModelNode

    /// <summary>
    /// AECWall object is handled using AECManager intersection methods.
    /// </summary>
    public override bool IsHandledByAECManagerIntersection()
    {
      return true;
    }

    /// <summary>
    /// Update for new inserted story ana adjust for story offset.
    /// </summary>
    /// <param name="story">Story that the new story has been inserted below.</param>
    /// <param name="offset">Offset for adjustment.</param>
    public override void OnNewStoryInserted( BStory story, double offset )
    {
      base.OnNewStoryInserted( story, offset );
    }

    /// <summary>
    /// Update geometry for new foil adjust for story offset.
    /// </summary>
    /// <param name="story">Parent story.</param>
    /// <param name="offset">Offset for adjustment.</param>
    public override void OnFoilLevelChanged( BStory story, double offset )
    {
      base.OnFoilLevelChanged( story, offset );
    }

    /// <summary>
    /// Update geometry for new story level.
    /// </summary>
    /// <param name="story">Parent story.</param>
    /// <param name="offset">Offset for adjustment.</param>
    public override void OnStoryLevelChanged( BStory story, double offset )
    {
      base.OnStoryLevelChanged( story, offset );
    }

    /// <summary>
    /// Update geometry for new story height.
    /// </summary>
    /// <param name="story">Parent story.</param>
    /// <param name="offset">Offset for adjustment.</param>
    public override void OnStoryHeightChanged( BStory story, double offset )
    {
      base.OnStoryHeightChanged( story, offset );

      // Only an under-beam bearer follows a story height change, because it stays attached to the
      // ceiling, which moves by the offset.
      if( Props.WallType == WallType.UnderBeam )
      {
        Vector3 moveOffset = new Vector3( 0, 0, offset );
        Move( moveOffset, false );
      }
    }

    #endregion
            
    #region Rendering and visualization
    private void OnAppliedDataAppearance()
    {
      if( visualizationObject == null )
      {
        return;
      }

      OnAppliedDataAppearance( visualizationObject );
    }

    private void OnAppliedDataAppearance( ISceneNode item )
    {
      if( item == null )
      {
        return;
      }

      // Index 0 is skipped, so texture transform entry i - 1 matches material index i. For
      // example, material index 3 uses transform 2.
      if( item.SolidMaterialIndex > 0 )
      {
        // Indices past the visualization list are ignored.
        if( item.SolidMaterialIndex < visualizationMaterials.Count )
        {
            item.Material.CopyFrom( visualizationMaterials[item.SolidMaterialIndex],false);
            item.TextureTransform.CopyValuesFrom( Props.TextureTransformList[ item.SolidMaterialIndex - 1 ] );
        }
      }

      // Child nodes are handled recursively so the whole scene subtree is refreshed.
      for( int i = 0; i < item.ChildCount; ++i )
      {
        OnAppliedDataAppearance( item.GetChild( i ) );
      }
    } 
    
    #endregion

  }
}
