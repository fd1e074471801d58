/*
 * A working-plane layer tied to a building story, whose Level property is an offset above that
 * story's level. Applying properties sets the plane height to the story level plus the offset, and
 * a level change moves the foil's contents by the difference. Inserts, removes, transforms,
 * resizes, updates and undo-replaces each run as an Initialize/Finalize pair: Initialize disables
 * AEC clipping and records in a FoilAECUpdateResult whether to re-enable it; Finalize runs the
 * base step with view-manager re-enabling held back, has AECManager update the elements, restores
 * clipping and then re-enables the view managers. The story is saved by Guid and resolved again in
 * OnReconstructReferences.
 */
using System;
using System.Windows.Forms;
using System.Runtime.Serialization;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.PrilaZo;

using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Model;

namespace Brivelin.CyAEC
{
	[Serializable]
	public class BFoilAEC : BFoil
	{
		/// <summary>
		/// Null when the foil has no story. GetDropLevel and NameExtended then fall back to the
		/// plane height and the plain group name.
		/// </summary>
		private BStory story;
		/// <summary>
		/// Set only by the deserialization constructor. It holds the story's Guid until
		/// OnReconstructReferences resolves it into story.
		/// </summary>
		private Guid storyGuid;

		public BFoilAEC( Document doc, BStory story, string name, WorkingPlane workingPlane )
			: base( doc, name, workingPlane, true )
		{
			// Each new foil gets its own FoilAECProperties in objectProps, which Props and Name
			// read back by type. Its level offset starts at 0.
			FoilAECProperties props = new FoilAECProperties();
			props.ObjectName = name;
			int id = this.objectProps.Add( props );

			this.story = story;
		}

		public BFoilAEC( Document doc, BStory story, string name, WorkingPlane workingPlane, bool selectable )
			: base( doc, name, workingPlane, selectable )
		{
			FoilAECProperties props = new FoilAECProperties();
			props.ObjectName = name;
			int id = this.objectProps.Add( props );

			this.story = story;
		}

		/// <summary>
		/// Shares the source's story reference; the story object itself is not copied.
		/// </summary>
		public BFoilAEC( BFoilAEC source )
			: base( ( BFoil )source )
		{
			this.story = source.story;
		}

		protected BFoilAEC( SerializationInfo info, StreamingContext context )
			:
			base( info, context )
		{
			// Only the Guid is read here; story stays null until OnReconstructReferences looks it
			// up in the document.
			this.storyGuid = ( Guid )info.GetValue( "Story", typeof( Guid ) );
		}

		#region BFoil overrides

		public override void UpdateModified( BaseObjectEventArgs eventArgs )
		{
			base.UpdateModified( eventArgs );

			// When another AEC foil is removed, the difference between its plane height and this
			// foil's plane height is passed to ApplyNewLevel as the requested level, which may
			// move this foil's objects.
			if ( eventArgs.Description == BaseObjectEventDescription.ModifiedRemoved )
			{
				BFoilAEC foilAEC = eventArgs.Data as BFoilAEC;
				if ( foilAEC != null )
				{
					double delta = foilAEC.WorkingPlane.PlanePoint.z - this.workingPlane.PlanePoint.z;

					bool changed = this.ApplyNewLevel( ref delta );
				}
			}
		}

		protected override void OnApplyingData( ApplyingDataCancelEventArgs cancelEventArgs )
		{
			base.OnApplyingData( cancelEventArgs );

			// The new properties arrive either as a single Data object or as the first entry of
			// DataObjects. Only a FoilAECProperties is considered.
			FoilAECProperties foilProps = null;
			if ( cancelEventArgs.DataObjects == null )
			{
				if ( cancelEventArgs.Data != null )
				{
					foilProps = cancelEventArgs.Data as FoilAECProperties;
				}
			}
			else
			{
				if ( cancelEventArgs.DataObjects.Count > 0 )
				{
					foilProps = cancelEventArgs.DataObjects[0] as FoilAECProperties;
				}
			}

			if ( foilProps != null )
			{
				double newLevel = foilProps.Level;

				// The apply is cancelled when ApplyNewLevel refuses the change, and also whenever
				// the properties are not marked Changed. In both cases Level is written back from
				// newLevel, which after a refusal holds the old level again.
				if ( ( foilProps.Changed && !this.ApplyNewLevel( ref newLevel ) ) || !foilProps.Changed )
				{
					cancelEventArgs.Cancel = true;
					foilProps.Level = newLevel;
				}
			}
		}

		protected override void OnAppliedData( AppliedDataEventArgs eventArgs )
		{
			base.OnAppliedData( eventArgs );

			FoilAECProperties props = this.Props;
			if ( props != null )
			{
				this.groupName = props.ObjectName;
				// Example: a story at level 3.0 with a Level offset of 0.5 puts the working plane
				// at z = 3.5.
				this.workingPlane.PlanePoint.z = this.story.Level + props.Level;
			}
		}

		public override void OnReconstructReferences()
		{
			base.OnReconstructReferences();

			// An empty Guid, as written by GetObjectData for a foil without a story, maps back to
			// no story. Otherwise the lookup result is kept, or null if it is not a BStory.
			if ( this.storyGuid == Guid.Empty )
			{
				this.story = null;
			}
			else
			{
				this.story = this.objectDocument.FindBaseObjectByGuid( this.storyGuid ) as BStory;
			}
		}

		public override object CloneUndo()
		{
			return new BFoilAEC( this );
		}

		public override string NameExtended
		{
			get
			{
				if ( this.story == null )
				{
					return this.groupName;
				}

				// Produces, for example, "Plan (Building A, Ground floor)" from the group name,
				// the building's name and the story's name.
				return string.Format( "{0} ({1}, {2})", this.groupName, this.story.Building.Props.ObjectName, this.story.Props.ObjectName );
			}
		}

		public override double GetDropLevel( double x, double y, bool bottom )
		{
			return this.GetDropLevel( new Vector2( x, y ), bottom );
		}

		public override double GetDropLevel( double x, double y )
		{
			return this.GetDropLevel( x, y, true );
		}

		public override FoilUpdateResult InitializeInsert( BaseObjectCollList objects )
		{
			// The DisableClipping result is stored as EnableClipping, so FinalizeInsert re-enables
			// clipping only when that value is true.
			return new FoilAECUpdateResult( base.InitializeInsert( objects ), AECManager.DisableClipping() );
		}

		public override void FinalizeInsert( BaseObjectCollList objects, Document.UndoMode undoMode, FoilUpdateResult initializeResult )
		{
			if ( initializeResult != null )
			{
				// EnableAllViewMans is cleared for the base call and restored afterwards. The base
				// step sees it as false, and this method re-enables all view managers itself at
				// the end, after the AEC elements and clipping are updated.
				if ( initializeResult.EnableAllViewMans )
				{
					initializeResult.EnableAllViewMans = false;
					base.FinalizeInsert( objects, undoMode, initializeResult );
					initializeResult.EnableAllViewMans = true;
				}
				else
					base.FinalizeInsert( objects, undoMode, initializeResult );
			}
			else
				base.FinalizeInsert( objects, undoMode, initializeResult );

			FoilAECUpdateResult result = initializeResult as FoilAECUpdateResult;

			// Elements are inserted while clipping is still disabled; clipping is then re-enabled
			// and recomputed for the whole document.
			AECManager.InsertElements( this, objects );

			if ( result != null )
			{
				if ( result.EnableClipping )
				{
					AECManager.EnableClipping();
					AECManager.UpdateClipping( this.objectDocument );
				}
			}

			if ( initializeResult != null )
			{
				if ( initializeResult.EnableAllViewMans )
				{
					this.objectDocument.EnableAllViewMans( true );
				}
			}
		}

		public override FoilUpdateResult InitializeRemove( BaseObjectCollList objects, Document.UndoMode undoMode )
		{
			return new FoilAECUpdateResult( base.InitializeRemove( objects, undoMode ), AECManager.DisableClipping() );
		}

		public override void FinalizeRemove( BaseObjectCollList objects, FoilUpdateResult initializeResult )
		{
			if ( initializeResult != null )
			{
				if ( initializeResult.EnableAllViewMans )
				{
					initializeResult.EnableAllViewMans = false;
					base.FinalizeRemove( objects, initializeResult );
					initializeResult.EnableAllViewMans = true;
				}
				else
					base.FinalizeRemove( objects, initializeResult );
			}
			else
				base.FinalizeRemove( objects, initializeResult );

			FoilAECUpdateResult result = initializeResult as FoilAECUpdateResult;
			if ( result != null )
			{
				// Unlike insert, clipping is re-enabled before the elements are removed, and no
				// UpdateClipping call follows.
				if ( result.EnableClipping )
				{
					AECManager.EnableClipping();
				}
			}

			AECManager.RemoveElements( this, objects );

			if ( initializeResult != null )
			{
				if ( initializeResult.EnableAllViewMans )
				{
					this.objectDocument.EnableAllViewMans( true );
				}
			}
		}

		public override FoilUpdateResult InitializeTransform( BaseObjectCollList objects, Document.UndoMode undoMode )
		{
			// InitializeTransformElements runs after clipping is disabled and is paired with
			// FinalizeTransformElements in FinalizeTransform.
			FoilAECUpdateResult result = new FoilAECUpdateResult( base.InitializeTransform( objects, undoMode ), AECManager.DisableClipping() );
			AECManager.InitializeTransformElements( this, objects );
			return result;
		}

		public override void FinalizeTransform( BaseObjectCollList objects, BaseObjectEventDescription eventDescription, object eventData, FoilUpdateResult initializeResult )
		{
			if ( initializeResult != null )
			{
				if ( initializeResult.EnableAllViewMans )
				{
					initializeResult.EnableAllViewMans = false;
					base.FinalizeTransform( objects, eventDescription, eventData, initializeResult );
					initializeResult.EnableAllViewMans = true;
				}
				else
					base.FinalizeTransform( objects, eventDescription, eventData, initializeResult );
			}
			else
				base.FinalizeTransform( objects, eventDescription, eventData, initializeResult );

			FoilAECUpdateResult result = initializeResult as FoilAECUpdateResult;
			if ( result != null )
			{
				// The elements are passed to FinalizeTransformElements only when EnableClipping is
				// true; otherwise this method does not finalize them.
				if ( result.EnableClipping )
				{
					AECManager.EnableClipping();
					AECManager.FinalizeTransformElements( this, objects, eventData );
				}
			}

			if ( initializeResult != null )
			{
				if ( initializeResult.EnableAllViewMans )
				{
					this.objectDocument.EnableAllViewMans( true );
				}
			}
		}

		public override FoilUpdateResult InitializeResize( BaseObjectCollList objects, Document.UndoMode undoMode )
		{
			FoilAECUpdateResult result = new FoilAECUpdateResult( base.InitializeResize( objects, undoMode ), AECManager.DisableClipping() );
			AECManager.InitializeTransformElements( this, objects );
			return result;
		}

		public override void FinalizeResize( BaseObjectCollList objects, BaseObjectEventDescription eventDescription, object eventData, FoilUpdateResult initializeResult )
		{
			if ( initializeResult != null && initializeResult.EnableAllViewMans )
			{
				initializeResult.EnableAllViewMans = false;
				base.FinalizeResize( objects, eventDescription, eventData, initializeResult );
				initializeResult.EnableAllViewMans = true;
			}
			else
				base.FinalizeResize( objects, eventDescription, eventData, initializeResult );

			FoilAECUpdateResult result = initializeResult as FoilAECUpdateResult;
			if ( result != null )
			{
				if ( result.EnableClipping )
				{
					AECManager.EnableClipping();
					AECManager.FinalizeTransformElements( this, objects, eventData );
				}
			}

			if ( initializeResult != null && initializeResult.EnableAllViewMans )
			{
				this.objectDocument.EnableAllViewMans( true );
			}
		}

		public override FoilUpdateResult InitializeUpdate( BaseObjectCollList objects, string undoText, bool addUndoTypeText )
		{
			return new FoilAECUpdateResult( base.InitializeUpdate( objects, undoText, addUndoTypeText ), AECManager.DisableClipping() );
		}

		public override void FinalizeUpdate( BaseObjectCollList objects, FoilUpdateResult initializeResult )
		{
			// Wall and room clipping are switched off for the whole update. The finally block
			// restores them whether or not the body completes, but only if this call's
			// DisableWallsAndRoomClipping returned true.
			bool wallDoorFramesReenabled = AECManager.DisableWallsAndRoomClipping();

			try
			{
				#region if ( initializeResult != null )
				if ( initializeResult != null )
				{
					if ( initializeResult.EnableAllViewMans )
					{
						initializeResult.EnableAllViewMans = false;
						base.FinalizeUpdate( objects, initializeResult );
						initializeResult.EnableAllViewMans = true;
					}
					else
						base.FinalizeUpdate( objects, initializeResult );
				}
				else
					base.FinalizeUpdate( objects, initializeResult );
				#endregion
				
				// Only AEC elements that belong to this foil are re-evaluated. Objects of other
				// foils in the list, and non-AEC objects, are skipped.
				foreach ( BaseObject baseObject in objects )
				{
					if ( baseObject.Foil == this )
					{
						AECElement element = baseObject as AECElement;

						if ( element != null )
						{
							AECManager.ChangeElement( element, false );
						}
					}
				}

				FoilAECUpdateResult result = initializeResult as FoilAECUpdateResult;
				if ( result != null )
				{
					if ( result.EnableClipping )
					{
						AECManager.EnableClipping();
					}
				}

				// Clipping is recomputed for the document on every update, even when clipping was
				// not re-enabled above.
				AECManager.UpdateClipping( this.objectDocument );

				if ( initializeResult != null )
				{
					if ( initializeResult.EnableAllViewMans )
					{
						this.objectDocument.EnableAllViewMans( true );
					}
				}
			}
			catch
			{
			}
			finally
			{
				if ( wallDoorFramesReenabled )
				{
					AECManager.EnableWallsAndRoomClipping();
				}
			}
		}

		public override FoilUpdateResult InitializeUndoReplaceObjects()
		{
			return new FoilAECUpdateResult( base.InitializeUndoReplaceObjects(), AECManager.DisableClipping() );
		}

		public override void FinalizeUndoReplaceObjects( FoilUpdateResult initializeResult )
		{
			if ( initializeResult != null )
			{
				if ( initializeResult.EnableAllViewMans )
				{
					initializeResult.EnableAllViewMans = false;
					base.FinalizeUndoReplaceObjects( initializeResult );
					initializeResult.EnableAllViewMans = true;
				}
				else
					base.FinalizeUndoReplaceObjects( initializeResult );
			}
			else
				base.FinalizeUndoReplaceObjects( initializeResult );

			FoilAECUpdateResult result = initializeResult as FoilAECUpdateResult;
			if ( result != null )
			{
				if ( result.EnableClipping )
				{
					AECManager.EnableClipping();
				}
			}

			AECManager.UpdateClipping( this.objectDocument );

			if ( initializeResult != null )
			{
				if ( initializeResult.EnableAllViewMans )
				{
					this.objectDocument.EnableAllViewMans( true );
				}
			}
		}

		public override void GetObjectData( SerializationInfo info, StreamingContext context )
		{
			base.GetObjectData( info, context );
			info.AddValue( "Story", this.story == null ? Guid.Empty : this.story.ObjectGuid );
		}

		#endregion BFoil overrides

		#region Properties

		public FoilAECProperties Props
		{
			// Returns null if objectProps holds no FoilAECProperties.
			get { return this.objectProps.GetTypedObject( typeof( FoilAECProperties ) ) as FoilAECProperties; }
		}

		public override string Name
		{
			get
			{
				return this.Props.ObjectName;
			}
			set
			{
				this.Props.ObjectName = value;
			}
		}

		public BStory Story
		{
			get { return this.story; }
		}

		#endregion Properties

		/// <summary>
		/// Moves the foil's content vertically by offset, for example by 0.7 after a level change
		/// from 0.5 to 1.2. Each object is taken out of the view managers, moved and put back. The
		/// view managers are disabled for the loop and re-enabled only if this call was the one
		/// that disabled them.
		/// </summary>
		public void AdjustObjects( double offset )
		{
			bool disableOnceFromHere = this.Document.DisableAllViewMans( ViewManEnableToggleFlags.Simple );

			foreach ( BaseObject obj in this.BaseObjectList )
			{
				if ( ShouldAdjust( obj as AECElement ) )
				{
					this.Document.ViewManRemove( obj, false );

					if ( obj is AECElement )
					{
						AECElement element = obj as AECElement;
						// Only top-level AEC elements are told about the level change, through
						// OnFoilLevelChanged. Elements with a parent are removed and reinserted in
						// the view managers without being moved here.
						if ( element.Parent == null )
						{
							element.OnFoilLevelChanged( this.story, offset );
						}
					}
					else
					{
						// Objects that are not AEC elements are moved directly along z.
						obj.Move( new Vector3( 0, 0, offset ), false );
					}

					this.Document.ViewManInsert( obj, false );
				}
			}

			if ( disableOnceFromHere )
				this.Document.EnableAllViewMans( true );
		}

		#region ICyExtDataInstance<BFoil> Members

		public override object Clone()
		{
			// Unlike CloneUndo, the copy gets a new object Guid.
			return new BFoilAEC( this ) { objectGuid = Guid.NewGuid() };
		}

		#endregion

		private double GetDropLevel( Vector2 pos, bool bottom )
		{
			if ( this.story == null )
			{
				return this.workingPlane.PlanePoint.z;
			}

			// bottom selects the story's finished floor at that position; otherwise its finished
			// ceiling is used.
			return this.story.LevelAtPos( pos, bottom ? StoryLevelType.FinishedFloor : StoryLevelType.FinishedCeiling, false );
		}

		/// <summary>
		/// Returns false only when the user cancels the dialog, and in that case newLevel is reset
		/// to the current level. Otherwise it returns true, moving the objects by the change and
		/// recomputing clipping unless the change is negligible.
		/// </summary>
		private bool ApplyNewLevel( ref double newLevel )
		{
			if ( Util.NearEqual( newLevel, this.Props.Level ) )
			{
				return true;
			}

			double delta = 0;

			// A negative level is used as the shift itself rather than as a target. From 0.5, a
			// new level of 1.2 gives a delta of 0.7, but -0.3 gives a delta of -0.3.
			if ( newLevel < 0 )
			{
				delta = newLevel;
			}
			else
			{
				delta = newLevel - this.Props.Level;
			}

			if ( Util.NearZero( delta ) )
			{
				return true;
			}

			// Levels at or above the story height, or below zero, need confirmation. With a height
			// of 3.0, a level of 3.5 opens the dialog; its argument is true for the too-high case
			// and false for the negative case.
			if ( ( this.story.Level + newLevel >= this.story.Level + this.story.Height ) || ( newLevel < 0 ) )
			{
				FoilLevelChangedDialog dlg = new FoilLevelChangedDialog( newLevel >= 0 );
				if ( dlg.ShowDialog() == DialogResult.Cancel )
				{
					newLevel = this.Props.Level;
					return false;
				}

				this.AdjustObjects( delta );
			}
			else
			{
				this.AdjustObjects( delta );
			}

			AECManager.UpdateClipping( this.Document );

			return true;
		}

		private bool ShouldAdjust( BaseObject bobj )
		{
			return true;
		}
	}
}
