/*
 * Models a building as an ordered list of stories, lowest first, and a list of apartments, each
 * list with a current member. Stories and apartments are saved as guid lists with the current guid
 * and are resolved back to document objects in OnReconstructReferences once loading is done.
 * Adding a story from a source story shifts the stories beyond it, gives the new story copies of
 * the chosen foils, and copies transferable objects. Objects that refer one way to a copied object
 * are cloned along with it and repointed. Undo works by cloning the building and by handling
 * document modification events that remove and reinsert stories. Volume, area and length come from
 * the stories' outline contours, which are swept into solids by story level and height.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Runtime.Serialization;
using Brivelin.CyMath;
using Brivelin.CyCore;
using Brivelin.CyCatalog;
using Brivelin.CyCore.Quantities;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Measurement;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Collections;
using Brivelin.PrilaZo;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CySolid;
using Brivelin.CySolid.Collections;
using Brivelin.CyAEC.Elements.Wall;

namespace Brivelin.CyAEC.Model
{
    [Serializable()]
    public partial class BBuilding : AECModelNode, IVolumeProvider, IAreaProvider
    {             
        //-- Members
        //--

        private StoryList stories;
        /// <summary>
        /// Holds story guids only across serialization: GetObjectData rebuilds it from stories
        /// before writing, and OnReconstructReferences reads it after the deserializing constructor
        /// has left stories null. The stories list is ordered from lowest to highest, so index + 1
        /// is the story above.
        /// </summary>
        private GuidCollList storyGuids;
        /// <summary>
        /// Current story object, with its guid kept for the same save and load round trip as
        /// storyGuids; an empty guid on load selects the first story.
        /// </summary>
        private BStory currentStory;
        private Guid currentStoryGuid;

		/// <summary>
		/// Apartments follow the same pattern as stories, except that an empty apartment list is
		/// allowed and then leaves currentApartment null.
		/// </summary>
		private ApartmentList apartments;
		private GuidCollList apartmentGuids;
		private BApartment currentApartment;
		private Guid currentApartmentGuid;

        //-- Constants
        //--

        private const double DefaultStoryHeight = 2.8;
        
        //-- Construction / Destruction
        //--

        public BBuilding(Document doc, IAECModelNode parentNode) : base(doc, parentNode)
        {            
            // No story is created here, so a new building starts with an empty story list until
            // AddStory or OnReconstructReferences adds one.
            stories = new StoryList();
			apartments = new ApartmentList();
            currentStory = null;
			currentApartment = null;

            // Create the object properties
            BuildingProperties buildingProperties = new BuildingProperties();
            // Builds the default name from the resource word and a number: with an environment
            // parent that already holds 2 buildings the name ends in 3; any other parent gives 1.
            buildingProperties.ObjectName = string.Format(@"{0} {1}", ResourceHelper.GetString(@"Building"),
                (parentNode is BEnvironment) ? (parentNode as BEnvironment).Buildings.Count + 1 : 1);
            // Props looks this entry up by type, so it must be registered before Props is read.
            this.objectProps.Add(buildingProperties);
        }

        /// <summary>
        /// Used for undo snapshots (CloneUndo) and by Clone; the object guid stays as the base copy
        /// sets it unless Clone replaces it.
        /// </summary>
        public BBuilding(BBuilding source) : base(source)
        {
            stories = source.Stories.Clone() as StoryList;
            // A copied building always ends up with at least one story: an empty source gets a
            // fresh story at the building's base level, and the first story becomes current.
            if (stories.Count == 0)
                stories.Add(new BStory(objectDocument, this, new StoryProperties(), Props.BaseLevel, true));
            currentStory = stories[0];
			apartments = source.Apartments.Clone() as ApartmentList;
			// Unlike stories, no apartment is created when the source has none, so
			// currentApartment may be null.
			if (apartments.Count == 0)
			{
				currentApartment = null;
			}
			else
			{
				currentApartment = apartments[0];
			}
        }


        /// <summary>
        /// Only guids are read here; story and apartment objects may not exist yet, so the lists
        /// are resolved later in OnReconstructReferences.
        /// </summary>
        protected BBuilding(SerializationInfo info, StreamingContext context) : base(info, context)
        {
            currentStoryGuid = (Guid)info.GetValue(@"CurrentStoryGuid", typeof(Guid));
            storyGuids = (GuidCollList)info.GetValue(@"StoryGuids", typeof(GuidCollList));
			currentApartmentGuid = (Guid)info.GetValue(@"CurrentApartmentGuid", typeof(Guid));
			apartmentGuids = (GuidCollList)info.GetValue(@"ApartmentGuids", typeof(GuidCollList));
            currentStory = null;
        }


        //-- Overridden Methods
        //--

        public override void UpdateModified(BaseObjectEventArgs eventArgs)
        {
            base.UpdateModified(eventArgs);
        }

        /// <summary>
        /// Always refuses, whatever the modification, so callers that check this never move the
        /// building as a whole.
        /// </summary>
        public override bool IsMutableBy(Modifications modification)
        {
            // Since the building is composed of stories,
            // we can not move the whole building relatively to other buildings.
            return false;
        }

        /// <summary>
        /// Maps the three handled cases to resource strings; any other case falls back to the base
        /// naming.
        /// </summary>
        public override string GetTypeName(Brivelin.CyGUI.Base.TypeNameCase nameCase)
        {
            switch (nameCase)
            {
                case Brivelin.CyGUI.Base.TypeNameCase.LowerCase:
                    return ResourceHelper.GetString(@"building");
                case Brivelin.CyGUI.Base.TypeNameCase.UpperCase:
                    return ResourceHelper.GetString(@"Building");
                case Brivelin.CyGUI.Base.TypeNameCase.Plural:
                    return ResourceHelper.GetString(@"buildings");
                default:
                    return base.GetTypeName(nameCase);
            }
        }

        protected override void OnDocumentBaseObjectModified(Document sender, BaseObjectEventArgs eventArgs)
        {
            // Only events about this building are handled; events for other objects, or without
            // arguments, leave the stories untouched.
            if (eventArgs == null)
                return;
            if (eventArgs.Sender != this)
                return;

            base.OnDocumentBaseObjectModified(sender, eventArgs);
            // The base handler runs first, then the story restore depends on the event kind.
            switch (eventArgs.Description)
            {
                case BaseObjectEventDescription.Removed:
                case BaseObjectEventDescription.BuildingCutFillModified:
                // These events carry a building snapshot in Data: the stories shown now are taken
                // out of the document without undo, and the snapshot's stories are put back
                // instead.
                case BaseObjectEventDescription.BuildingNewStoryInserted:
                    {
                        // Remove the current resident of the undo entry
                        this.RemoveAllStories(Document.UndoMode.None);

                        // Restore the stories
                        BBuilding prevBuilding = eventArgs.Data as BBuilding;
                        // Without a snapshot the stories stay removed from the document, since the
                        // removal above has already happened.
                        if (prevBuilding == null)
                            return;
                        prevBuilding.InsertAllStories();
                    }
                    break;
                // After the foil itself is reinserted, this building's own stories go back into
                // the document; the list was kept by RemoveAllStories.
                case BaseObjectEventDescription.FoilReInserted:
                    {
                        // Restore all stories
                        this.InsertAllStories();
                    }
                    break;
            }
        }

        /// <summary>
        /// Keeps the object guid, unlike Clone, so the snapshot can stand for this same building
        /// when an undo restores it.
        /// </summary>
        public override object CloneUndo()
        {
            // Clone the building
            return new BBuilding(this);
        }

        /// <summary>
        /// Resolves the guid lists read by the deserializing constructor into objects; it must run
        /// after every story and apartment exists in the document.
        /// </summary>
        public override void OnReconstructReferences()
        {
            base.OnReconstructReferences();

            // The deserializing constructor leaves stories null, so the list is created here
            // before filling.
            if (stories == null)
                stories = new StoryList();

            // Reconstruct the stories
            foreach (Guid curGuid in storyGuids)
            {
                // Guids that no longer resolve, or that resolve to a non-story object, are
                // skipped; duplicates are added once.
                BaseObject obj = Document.FindBaseObjectByGuid(curGuid) as BaseObject;
                if (obj is BStory)
                {
                    // Add the story to stories
                    if (!stories.Contains(obj as BStory))
                        stories.Add(obj as BStory);
                }
            }
            // A building that loads with no stories gets a default one at the base level, so
            // stories[0] and currentStory are valid afterwards.
            if (stories.Count == 0)
            {
                this.AddStory();
                currentStory = stories[0];
            }
            else
            {
                // An empty saved current guid means no current story was set on save, so the first
                // story is taken; a saved guid not found among the stories leaves currentStory as
                // the constructor set it.
                if (currentStoryGuid == Guid.Empty)
                    currentStory = stories[0];
                else
                {
                    foreach (BStory story in stories)
                    {
                        if (story.ObjectGuid == currentStoryGuid)
                        {
                            currentStory = story;
                            break;
                        }
                    }
                }
            }


            // Same resolution as for stories, but an empty result is kept, and currentApartment
            // becomes null instead of a new apartment being created.
            if (apartments == null)
                apartments = new ApartmentList();

			// Reconstruct the apartments
			foreach (Guid curGuid in apartmentGuids)
			{
				BaseObject obj = Document.FindBaseObjectByGuid(curGuid) as BaseObject;
				if (obj is BApartment)
				{
					// Add the apartment to apartments
					if (!apartments.Contains(obj as BApartment))
						apartments.Add(obj as BApartment);
				}
			}
			if (apartments.Count == 0)
			{
				currentApartment = null;
			}
			else
			{
				if (currentApartmentGuid == Guid.Empty)
				{
					currentApartment = apartments[0];
				}
				else
				{
					foreach (BApartment apartment in apartments)
					{
						if (apartment.ObjectGuid == currentApartmentGuid)
						{
							currentApartment = apartment;
							break;
						}
					}
				}
			}
        }

        /// <summary>
        /// A duplicate needs its own identity in the document, so the guid kept by the copy
        /// constructor is replaced with a new one.
        /// </summary>
        public override object Clone()
        {
            BBuilding clone = new BBuilding(this);
            clone.objectGuid = Guid.NewGuid();

            return clone;
        }


        public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
        {
            // Only buildings that rotate along z is valid
            if (axis.z != 1)
                return;
            // Rotation about the vertical axis only: an axis of (0, 0, 1) is passed on to the base
            // rotation with no undo entry, and an axis such as (0, 0, -1) or a tilted one does
            // nothing.
            base.Rotate(center, axis, angle, false);
        }



        /// <summary>
        /// The building's level is that of its lowest story, for example 0.0 when stories sit at
        /// 0.0 and 2.8; with no stories, or before the list exists, it is 0.
        /// </summary>
        public override double Level
        {
            get
            {
                if (stories != null)
                {
                    if (stories.Count > 0)
                        return stories[0].Level;
                }
                return 0;
            }
        }
        //--
        //--

        //-- Public Methods
        //--

        // returns a list of all objects that are part of this building
        public BaseObjectCollList GetObjects(bool transform)
        {
            // Objects are gathered story by story, lowest first, with the transform flag passed
            // through to each story.
            BaseObjectCollList objectList = new BaseObjectCollList();
            foreach (BStory story in stories)
            {
                objectList.AddRange(story.GetObjects(transform));
            }
            return objectList;
        }


        /// <summary>
        /// Retrieve the outline solid
        /// </summary>
        public Solid GetOutlineSolid()
        {
            // Stays null when no story has a contour that passes validation, and also when an
            // exception is logged below.
            Solid finalSolid = null;

            try
            {
                for (int i = 0; i < stories.Count; i++)
                {
                    BStory curStory = stories[i];
                    Poly2List contours = curStory.GetOutlineContours();
                    // Stories without outline contours add nothing to the union.
                    if (contours == null)
                        continue;
                    if (contours.Count == 0)
                        continue;

                    foreach (Poly2 var in contours)
                    {
                        // Make sure the outline is on the CCW winding
                        var.Winding = Util.WindingRule.CounterClockwise;

                        // Make an outline poly
                        Poly3 poly3 = new Poly3(var, curStory.Level);

                        // if the height is zero, add some default height
                        double height = curStory.Height;
                        // A story with zero or negative height is swept 2.8 high, so it still adds
                        // volume.
                        if (height <= 0)
                            height = DefaultStoryHeight;
                        Vector3 direction = new Vector3(0, 0, height);

                        // Sweep the solids together
                        Solid solid = null;

                        // Only sweep valid outlines
                        if (poly3.UserValidation(Poly3.UserValidationFlags.CheckDebugOverlapping
                            | Poly3.UserValidationFlags.CheckDebugProject
                            | Poly3.UserValidationFlags.CheckDebugVertexCount, false))
                        {
                            // Contours that fail the overlap, projection or vertex-count
                            // validation produce no solid and are skipped silently.
                            solid = new Solid();
                            solid.Sweep(poly3, direction);
                        }

                        // The first valid solid starts the union; each later one is added with the
                        // + operator.
                        if (solid != null)
                        {
                            // Sum it up
                            if (finalSolid == null)
                                finalSolid = solid;
                            else finalSolid += solid;
                        }
                    }
                }
            }
            catch (Exception e)
            {
                // Any failure during sweeping or union gives null for the whole outline, not a
                // partial solid.
                Logging.Log(this, e.StackTrace, LoggingType.ExceptionCaught);
                return null;
            }
            return finalSolid;
        }



        /// <summary>
        /// Unlike GetOutlineSolid, the solids are returned one per contour without union or
        /// validation, and a zero height is used as it is.
        /// </summary>
        public SolidCollList GetOutlineSolids()
        {
            SolidCollList resultList = new SolidCollList();
            // Offset for the outer faces: the lowest story's sweep starts 0.01 below its level,
            // and the highest story's sweep is 0.01 taller.
            double tolerance = 0.01;

            // Sweep the solids together
            for (int i = 0; i < stories.Count; i++)
            {
                BStory curStory = stories[i];
                Poly2List contours = curStory.GetOutlineContours();
                if (contours == null)
                    continue;
                if (contours.Count == 0)
                    continue;

                foreach (Poly2 var in contours)
                {
                    var.Winding = Util.WindingRule.CounterClockwise;

                    // For a single story at level 0 with height 2.8, the sweep starts at -0.01.
                    Poly3 poly3 = new Poly3(var, i == 0 ? curStory.Level - tolerance : curStory.Level);

                    // Make sure the solid is out of resolution
                    Solid solid = new Solid();
                    // Continuing that example, the story is both first and last, so the sweep is
                    // 2.81 tall and the solid spans -0.01 to 2.8.
                    solid.Sweep(poly3, new Vector3(0, 0, i == (stories.Count - 1) ? curStory.Height + tolerance : curStory.Height));
                    resultList.Add(solid);
                }
            }

            return resultList;
        }


        /// <summary>
        /// Makes room for a new story by moving every story beyond the source, by the new height,
        /// in the insertion direction; the new story must not be in the list yet, or it would move
        /// too.
        /// </summary>
        public void NewStoryRelocateAdjacent(BStory sourceStory, double newStoryHeight, bool above)
        {
            // Make sure there is an adjacent story
            BStory adjacentStory = this.GetAdjacentStory(sourceStory, above);
            if (adjacentStory == null)
                return;

            // Relocate the consecutive stories
            int index = stories.IndexOf(sourceStory);
            // Example: stories at 0.0, 2.8 and 5.6, a new story 3.0 high above index 0: the
            // stories at indexes 1 and 2 move up by 3.0, to 5.8 and 8.6.
            Vector3 offset = new Vector3(0, 0, above ? newStoryHeight : -newStoryHeight);
            int modifier = above ? 1 : -1;

            // Start at the adjacent state
            index = index + modifier;
            // Walks outward from the story next to the source until the list ends; stories on the
            // other side of the source stay where they are.
            while (index >= 0 && index < stories.Count)
            {
                stories[index].Move(offset, false);
                index = index + modifier;
            }
        }


        /// <summary>
        /// Handles a story whose level moved by offsetLevel and whose height changed by
        /// offsetHeight: its neighbours are either all shifted or reshaped to fit. Returns false
        /// only when the user cancels a dialog.
        /// </summary>
        public bool RelocateAdjacentStories(BStory sourceStory, double offsetLevel, double offsetHeight, bool fromUndo)
        {
            int index = stories.IndexOf(sourceStory);
            BStory aboveStory = this.GetAdjacentStory(sourceStory, true);
            BStory belowStory = this.GetAdjacentStory(sourceStory, false);

            // If there is no adjacent story, we dont do anything.
            if (aboveStory == null && belowStory == null)
                return true;

            // If there is no above story, however, no modification is done by 
            // the new level, we are done, and return
            if (aboveStory == null && Util.NearZero(offsetLevel))
                return true;

            // Calculate the offset for the above story
            double aboveOffset = 0;
            bool translateStoriesAbove = true;
            bool translateStoriesBelow = true;
            // The adjustment dialog is offered for the story above only while the source's new top
            // stays below that story's top. Example: source at level 2.8, height 2.8, offset 0.2
            // gives a top of 5.8, below 8.4 for a story at 5.6 with height 2.8, so the dialog is
            // offered.
            bool showTransDialog = aboveStory != null;
            if (aboveStory != null)
            {
                aboveOffset = offsetLevel + offsetHeight;

                // Will this relocation give a positive height?
                if ((sourceStory.Level + sourceStory.Height + aboveOffset) >= (aboveStory.Level + aboveStory.Height))
                    showTransDialog = false;
            }

            // Calculate the offset for the below story
            bool showTransBelowDialog = belowStory != null;
            // The adjustment dialog is offered for the story below only when its height plus
            // offsetLevel stays positive.
            if (belowStory != null)
                showTransBelowDialog = (belowStory.Height + offsetLevel) > 0;

            // Choice index 2 in either dialog group turns off all changes on that side; both sides
            // are on by default.
            bool translateStoriesOption1Checked = true;
            bool translateStoriesOption2Checked = true;

            // Indicate if the user made any changes to the levels
            if (!showTransDialog && !showTransBelowDialog)
            {
                // With no side adjustable, the user is asked only whether to translate. Cancel
                // aborts with false, declining keeps every story as it is, and when replaying undo
                // both translate flags stay true.
                if (!fromUndo)
                {
                    // Notify the user that the operation will move the stories up or down, ask to confirm
                    TranslateStoriesDialog dlg = new TranslateStoriesDialog();
                    if (dlg.ShowDialog() == System.Windows.Forms.DialogResult.Cancel)
                        return false;

                    if (!dlg.Translate)
                        return true;
                }
            }
            else
            {
                if (!fromUndo)
                {
                    // The dialog's flags choose, for each side, between moving all stories beyond
                    // the source and reshaping only the adjacent story.
                    AdjustStoriesDialog dlg = new AdjustStoriesDialog(aboveStory != null, belowStory != null, showTransDialog, showTransBelowDialog);
                    if (dlg.ShowDialog() == System.Windows.Forms.DialogResult.Cancel)
                        return false;

                    translateStoriesAbove = dlg.TranslateStoriesAbove;
                    translateStoriesBelow = dlg.TranslateStoriesBelow;

                    translateStoriesOption1Checked = (dlg.OptAbove.CheckedIndex != 2);
                    translateStoriesOption2Checked = (dlg.OptBelow.CheckedIndex != 2);
                }
                else
                {
                    // When replaying undo with a side adjustable, no dialog is shown and both
                    // sides reshape only the adjacent story.
                    translateStoriesAbove = false;
                    translateStoriesBelow = false;
                }
            }


            // Disable refresh
            bool disabled = Document.DisableAllViewMans(ViewManEnableToggleFlags.IncludeOpen);

            // Translate all stories above
            try
            {
                // View managers are disabled around the moves, so views are not refreshed for each
                // story.
                if (aboveStory != null && translateStoriesOption1Checked)
                {
                    if (translateStoriesAbove)
                    {
                        Vector3 offset = new Vector3(0, 0, aboveOffset);
                        int listIndex = index + 1;
                        while (listIndex < stories.Count)
                        {
                            stories[listIndex].Move(offset, false);
                            listIndex++;
                        }
                    }
                    else
                    {
                        // Edit the above story, since we cant translate the stories
                        aboveStory.Props.Level = aboveStory.Props.Level + aboveOffset;
                        // Continuing the example with no translation: the story above moves from
                        // 5.6 to 5.8 and its height shrinks from 2.8 to 2.6, so its top stays at
                        // 8.4.
                        aboveStory.AdjustLevel(aboveOffset);
                        aboveStory.Height = aboveStory.Height - aboveOffset;
                        aboveStory.AdjustHeight(-aboveOffset);
                        
                    }
                }
                // Translate all stories below
                if (belowStory != null && translateStoriesOption2Checked)
                {
                    // Translating below moves every lower story by offsetLevel only; the height
                    // change affects only the side above.
                    if (translateStoriesBelow)
                    {
                        Vector3 offset = new Vector3(0, 0, offsetLevel);
                        int listIndex = index - 1;
                        while (listIndex >= 0)
                        {
                            stories[listIndex].Move(offset, false);
                            listIndex--;
                        }
                    }
                    else
                    {
                        // Edit the below story, since we cant translate the stories
                        belowStory.Height = sourceStory.Level + offsetLevel - belowStory.Level;
                        // The story below keeps its level and stretches to meet the source's new
                        // level. Example: below at 0.0, source moved from 2.8 to 3.0, so the
                        // height becomes 3.0.
                        belowStory.AdjustHeight(offsetLevel);
                    }
                }
            }
            finally
            {
                // Views are re-enabled only if this call disabled them, so an outer caller that
                // had already disabled them keeps control.
                if (disabled)
                    Document.EnableAllViewMans(true);
            }

            return true;
        }
        //--
        //--


        //-- Public Insert / Remove Methods
        //--

        public void AddApartment(ApartmentProperties apartmentProps)
        {
			// The new apartment is inserted into the document on the building's foil, then listed
			// and made current.
			BApartment apartment = new BApartment(this.Document, apartmentProps, this);

			this.Document.Insert(apartment, this.Foil);

			this.apartments.Add(apartment);
			this.currentApartment = apartment;
		}

		/// <summary>
		/// Only lists the apartment and makes it current; it is not inserted into the document
		/// here.
		/// </summary>
		public void AddApartment(BApartment apartment)
		{
			if (apartment == null)
				throw new BaseArgumentNullException(@"apartment");

			apartments.Add(apartment);
			this.currentApartment = apartment;
		}

        /// <summary>
        /// Puts the new story above or below its source story (the stories beyond move by its
        /// height), gives it a foil for each foil of the source to transfer (all, or the chosen
        /// ones) holding copies of their transferable objects moved to the new story's level, and
        /// makes it the current story.
        /// </summary>
        private bool AddStory(BStory newStory, StoryTransferProperties transferProps)
        {
            // The new story sits directly above the source, at the source level plus the source
            // height, or directly below it, at the source level minus the new story's own height.
            BStory source = transferProps.SourceStory;
            bool above = transferProps.Above;
            double levelOffset = above ? source.Height : -newStory.Height;
            newStory.Props.Level = source.Level + levelOffset;
            // Stories are shifted before the new story is added to the list, so the new story
            // itself is not moved.
            NewStoryRelocateAdjacent(source, newStory.Height, above);
            // the storey is a document object on the building's foil, as the first storey is
            Document.Insert(newStory, this.Foil, Document.UndoMode.None);
            AddStory(source, newStory, above);

            // Each foil of the source that is chosen (all foils, or those whose guids are listed)
            // gets a matching foil on the new story; the others are skipped.
            foreach (BFoil foil in source.Foils.BaseObjectList)
            {
                if (foil == null || (!transferProps.FoilTransferAll && !transferProps.FoilTransferGuids.Contains(foil.ObjectGuid)))
                    continue;
                // The working plane is copied and lifted by the same offset as the story level, so
                // the new foil lies at the new story's height.
                WorkingPlane plane = new WorkingPlane(foil.WorkingPlane.Name, foil.WorkingPlane);
                plane.PlanePoint.z += levelOffset;
                BFoilAEC newFoil = new BFoilAEC(Document, newStory, foil.WorkingPlane.Name, plane);
                Document.Insert(newFoil, (BFoil)null, Document.UndoMode.None);
                newStory.AddFoil(newFoil);
                // With no object transfer the new story gets empty foils only.
                if (transferProps.ObjectTransfer == StoryTransferProperties.ObjectTransferType.None)
                    continue;

                // One-way referencing objects are collected per source foil and kept out of the
                // direct copy below; they are cloned only when an object they refer to is copied.
                BaseObjectCollList oneWayRefs = CollectOneWayReferences(foil, transferProps);
                // These two lists run in parallel: the original guid at position i maps to the
                // guid of its clone at position i, so a clone is shared by every copied object it
                // refers to.
                GuidCollList oldGuids = new GuidCollList();
                GuidCollList newGuids = new GuidCollList();
                foreach (BaseObject obj in foil.BaseObjectList)
                {
                    if (IsTransferable(obj, transferProps, oneWayRefs, true))
                        CopyObjectToNewFoil(obj, transferProps, newFoil, oneWayRefs, oldGuids, newGuids);
                }
                // The offset is applied after all copying on this foil, so one-way clones and
                // child elements added to the foil are lifted too.
                foreach (BaseObject obj in newFoil.BaseObjectList)
                    ApplyNewStoryOffset(newStory, source, obj, levelOffset);
            }

            // the copies were added without insertion: the storey's walls are joined and its rooms
            // made, as after loading
            AECManager.MeCalculateGroundPlan(newStory, true, (BaseObjectCollList)null);
            // The field is set directly, so the active view foil is not switched as it would be
            // through the CurrentStory setter.
            currentStory = newStory;
            return true;
        }

        /// <summary>
        /// Adds a default story at the building's base level without inserting it into the
        /// document.
        /// </summary>
        public void AddStory()
        {
            BStory newStory = new BStory(this.Document, this,
                new StoryProperties(), Props.BaseLevel, true);

            // The new story is appended on top and becomes current.
            stories.Add(newStory);
            currentStory = newStory;
        }

        public void AddStory(BStory story)
        {
            if (story == null)
                throw new BaseArgumentNullException(@"story");

            // ReInsertIndex is set by RemoveStory, so a story brought back by undo returns to its
            // former position; a negative index appends it.
            if (story.ReInsertIndex >= 0)
                stories.Insert(story.ReInsertIndex, story);
            else stories.Add(story);
            currentStory = story;
        }

        //-- Public Insert / Remove Methods
        //--

        public void AddStory(BStory adjacentStory, BStory newStory, bool above)
        {
            // Only places newStory in the list beside adjacentStory; it does not move any story or
            // change the current story.
            if (adjacentStory == null)
                throw new BaseArgumentNullException(@"adjacentstory");

            if (newStory == null)
                throw new BaseArgumentNullException(@"newstory");

            // Above means index + 1; below means taking the adjacent story's index, which pushes
            // the adjacent story up one.
            int index = stories.IndexOf(adjacentStory);
            if (above)
            {
                if (index == (stories.Count - 1))
                {
                    stories.Add(newStory);
                }
                else
                {
                    stories.Insert(index + 1, newStory);
                }
            }
            else
            {
                stories.Insert(index, newStory);
            }
        }

        // Collects objects that has to be copied into the new story
        public BaseObjectCollList CollectOneWayReferences(BFoil foil, StoryTransferProperties transferProps)
        {
            // Collects transferable root objects that refer to some other transferable object with
            // no reference back. Such objects are copied only as partners of a copied object,
            // through CopyOneWayReferences.
            BaseObjectCollList collList = new BaseObjectCollList();
            foreach (BaseObject baseObj in foil.BaseObjectList)
            {
                if (IsTransferable(baseObj, transferProps, null, true))
                {
                    // When we copy we ignore ceiling and floor, since its span will hinder 
                    // the while copy opreation from the original level. Hence all objects
                    // potentially refering to these objects will not be copied.
					if (baseObj is BaseCeiling || baseObj is BaseFloor)
                        continue;

                    // Obtain if object is an aec element
                    bool isParent = false;
                    // Root elements of a tree are never collected, since their children are copied
                    // with them by CloneWithChildren.
                    AECElement aecParent = baseObj as AECElement;
                    if (aecParent != null)
                        isParent = aecParent.IsTreeElement && aecParent.IsRootOfTree;

                    bool addObject = false;
                    // One qualifying reference is enough. Example: if R refers to A and A does not
                    // refer to R, R is collected; if A also refers back to R, the link is mutual
                    // and R stays a normal copy candidate.
                    foreach (Guid guid in baseObj.ReferencedGuids)
                    {
                        BaseObject refObj = (Document.FindBaseObjectByGuid(guid) as BaseObject);
                        if (refObj == null)
                            continue;

                        // References to objects that would not be transferred themselves do not
                        // count.
                        if (!IsTransferable(refObj, transferProps, null, false))
                            continue;

                        // One-way only - since we do not have to care about objects the object refers to.
                        if (!refObj.ReferencedGuids.Contains(baseObj.ObjectGuid) && !isParent) // Circular referencing not allowed
                        {
                            // Only the element itself has to be copied when the reference
                            // is a parent.
                            addObject = true;
                            break;
                        }
                    }
                    if (addObject)
                        collList.Add(baseObj);
                }
            }
            return collList;
        }



        /// <summary>
        /// For each collected one-way object that refers to sourceObj, puts a clone that refers to
        /// newObj into the new foil, or repoints the clone already made.
        /// </summary>
        private void CopyOneWayReferences(BaseObjectCollList oneWayRefs, BaseObject sourceObj, BaseObject newObj,
            StoryTransferProperties transferProps, BFoil newFoil, GuidCollList oldGuids, GuidCollList newGuids)
        {
            foreach (BaseObject baseObj in oneWayRefs)
            {
                // The exclusion list is not passed here, so the collected objects themselves can
                // pass this check.
                if (!IsTransferable(baseObj, transferProps, null, false))
                    continue;

                // Since there is multiple source foils, we need to find obj with old object guids,
                // Since we are defining the components inorder, we can look for existing objects in
                // new foil
                if (baseObj.ReferencedGuids.Contains(sourceObj.ObjectGuid))
                {
                    // Example: R refers to A and B. Copying A clones R, records the guid pair and
                    // repoints A to A'. Copying B then finds R's guid in oldGuids, looks up the
                    // same clone and repoints B to B'.
                    if (oldGuids.Contains(baseObj.ObjectGuid))
                    {
                        int index = oldGuids.IndexOf(baseObj.ObjectGuid);
                        BaseObject copiedObj = (BaseObject)((BGroup)newFoil).BaseObjectList[newGuids[index]];
                        if (copiedObj != null)
                            copiedObj.ExChangeReference(sourceObj, newObj);
                    }
                    else
                    {
                        // The original guid and the clone guid are added at the same time, so both
                        // lists keep the same positions.
                        oldGuids.Add(baseObj.ObjectGuid);
                        BaseObject clonedObj = baseObj.Clone() as BaseObject;
                        int index = newGuids.Add(clonedObj.ObjectGuid);

                        ((BGroup)newFoil).AddBaseObject(clonedObj);
                        clonedObj.ExChangeReference(sourceObj, newObj);
                    }
                }
            }
        }

        private void CopyOneWayReferencesRecursive(BaseObjectCollList oneWayRefs, AECElement sourceElement, AECElement newElement,
            StoryTransferProperties transferProps, BFoil newFoil, GuidCollList oldGuids, GuidCollList newGuids)
        {
            CopyOneWayReferences(oneWayRefs, sourceElement, newElement, transferProps, newFoil, oldGuids, newGuids);

            // Source children are paired with the clone's children by counting only transferable
            // source children, so the pairing holds only while the clone keeps those children in
            // the same order.
            int index = 0;
            for (int i = 0; i < sourceElement.Children.Count; i++)
            {
                AECElement f = (AECElement)sourceElement.Children[i];
                if (!IsTransferable(f, transferProps, null, false))
                    continue;
                AECElement newF = null;
                // Source children with no counterpart in the clone are skipped.
                if (index < newElement.Children.Count)
                    newF = (AECElement)newElement.Children[index];
                index++;
                if (newF != null)
                    CopyOneWayReferencesRecursive(oneWayRefs, f, newF, transferProps, newFoil, oldGuids, newGuids);
            }
        }

        private void CopyElementToNewFoil(AECElement element, StoryTransferProperties transferProps, BFoil newFoil,
            BaseObjectCollList oneWayRefs, GuidCollList oldGuids, GuidCollList newGuids)
        {
            // Strip away untransferable children
            foreach (AECElement child in element.Children)
            {
                Type type = child.GetType();
                // Types of children that refuse transfer are removed from
                // transferProps.ObjectTransferList itself, so the removal stays for every object
                // handled after this one in the same transfer.
                if (!child.TransferToNewStory())
                {
                    // Remove if contained
                    int index = transferProps.ObjectTransferList.IndexOf(type);
                    // Only the first matching entry of the type is removed.
                    if (index >= 0)
                        transferProps.ObjectTransferList.RemoveAt(index);
                }
            }

            // Clone the object
            AECElement clonedObj = null;
            // The clone keeps only children whose types are in the list; its descendants are then
            // added to the foil one by one, because adding the clone does not add them.
            clonedObj = element.CloneWithChildren(transferProps.ObjectTransferList, true);

            // Add the cloned object, we cant call Insert (add to undo queue)
            newFoil.AddBaseObject(clonedObj);

            // Change the references
            AddChildrenToFoil(clonedObj, newFoil);

            // If it has one-way references, clone those
            CopyOneWayReferencesRecursive(oneWayRefs, element, clonedObj, transferProps, newFoil, oldGuids, newGuids);
        }

        /// <summary>
        /// Element objects are copied here without a second transferability check; the caller's
        /// check, made with the exclusion list, is relied on.
        /// </summary>
        public void CopyObjectToNewFoil(BaseObject foilObject,
            StoryTransferProperties transferProps, BFoil newFoil,
            BaseObjectCollList oneWayRefs, GuidCollList oldGuids, GuidCollList newGuids)
        {
            AECElement aecObj = foilObject as AECElement;

            // Element objects are copied with their children and repointed recursively; other
            // objects are cloned alone.
            if (aecObj != null)
            {
                CopyElementToNewFoil(aecObj, transferProps, newFoil, oneWayRefs, oldGuids, newGuids);
            }
            else
            {
                // Objects in the one-way list are refused here, because the list is passed as the
                // exclusion list.
                if (!IsTransferable(foilObject, transferProps, oneWayRefs, true))
                    return;

                BaseObject newObj = foilObject.Clone() as BaseObject;
                newFoil.AddBaseObject(newObj);

                // Check one-way object
                CopyOneWayReferences(oneWayRefs, foilObject, newObj, transferProps, newFoil, oldGuids, newGuids);
            }
        }

        /// <summary>
        /// Public entry point for inserting a story from transferProps; both arguments are
        /// required.
        /// </summary>
        public bool AddStory(StoryTransferProperties transferProps)
        {
            if (transferProps == null)
                throw new BaseArgumentNullException(@"transferprops");
            
            if (transferProps.SourceStory == null)
                throw new BaseArgumentNullException(@"sourcestory");

            // The story starts at the source's level; the private AddStory then sets its real
            // level above or below the source.
            BStory newStory = new BStory(this.Document, this, transferProps.StoryProps, transferProps.SourceStory.Level, false);
            if (newStory == null)
                return false;
			
			return AddStory(newStory, transferProps);
		}

        /// <summary>
        /// Takes each story and its foils out of the document but keeps them in the list, so
        /// InsertAllStories can put the same stories back later.
        /// </summary>
        public void RemoveAllStories(Document.UndoMode undoMode)
        {
            foreach (BStory story in stories)
            {
                story.RemoveAllFoils(undoMode);
                this.Document.Remove(story, undoMode);
            }
        }

        public void RemoveStory(BStory story, bool removeLastStory, bool rebuildTerrain)
        {
            // With more than one story, the neighbour becomes current before removal: the story
            // below, or for the lowest story the one above. Example: removing index 2 of 3 selects
            // index 1.
            if (stories.Count > 1)
            {
                // Find the story above
                int index = stories.IndexOf(story);
                // A story not in the list gives IndexOf -1, which becomes -2 here and triggers the
                // guid search below.
                if (index == 0)
                    index++;
                else
                    index--;
                // Check just incase this collection was removed
                if (index < 0)
                {
                    int n = 0;
                    foreach (BStory var in stories)
                    {
                        Guid guid = var.ObjectGuid;
                        if (guid.Equals(story.ObjectGuid))
                        {
                            index = n;
                            break;
                        }
                        n++;
                    }
                }
                // The active view switches to the new current story's current foil.
                currentStory = stories[index];
                Application.ActiveViewMap.ActiveFoil = currentStory.CurrentFoil;
            }
            // Add it to the index, in case we want it back later
            story.ReInsertIndex = stories.IndexOf(story);

            // Remove the story
            
            stories.Remove(story);
            // The index is recorded before removal, for AddStory(BStory) to restore the position.
            if (!removeLastStory)
            {
                // Removing the only story, without permission to leave none, puts in its place a
                // new base story with the removed story's properties, inserted into the document
                // without undo.
                if (stories.Count == 0)
                {
                    // Add a base story
                    BStory baseStory = new BStory(this.Document, this, story.Props, this.Props.BaseLevel, true);
                    this.Document.Insert(baseStory, this.Foil, Document.UndoMode.None);
                    currentStory = baseStory;
                    Application.ActiveViewMap.ActiveFoil = baseStory.CurrentFoil;
                    stories.Add(baseStory);
                }
            }
        }

        /// <summary>
        /// Same as the three-argument form with rebuildTerrain set to true.
        /// </summary>
        public void RemoveStory(BStory story, bool removeLastStory) 
        {
            RemoveStory(story, removeLastStory, true);
        }
        //--
        //--

        //-- Public Accessors
        //--

        /// <summary>
        /// Retrieve the story adjacent to the current, note we only check on step.
        /// </summary>
        public BStory GetAdjacentStory(BStory story, bool above)
        {
            // Only one step is checked: the lowest story has nothing below and the highest has
            // nothing above, which gives null.
            int index = stories.IndexOf(story);

            if (above)
            {
                // The last story has no story above
                if (index < (stories.Count - 1))
                    return stories[index + 1];
            }

            // The first story has no story below
            if (!above)
            {
                if (index > 0)
                    return stories[index - 1];
            }
            return null;
        }

        //--
        //--

        //-- Public Properties
        //--

        public BEnvironment Environment
        {
            get
            {
                // Null when the parent node is not an environment.
                return parent as BEnvironment;
            }
        }

		public ApartmentList Apartments
		{
			get
			{
				return apartments;
			}
		}

		public BApartment CurrentApartment
		{
			get
			{
				return currentApartment;
			}
			set
			{
				currentApartment = value;
			}
		}

        public StoryList Stories
        {
            get
            {
                return stories;
            }
        }

        public BStory CurrentStory
        {
            get
            {
                return currentStory;
            }
            // Setting a story also switches the active view map's foil to that story's current
            // foil and refreshes that view; setting null only clears the field.
            set
            {
                currentStory = value;
                if (currentStory != null)
                {
                    // Set the foil as default foul
                    if (Application.ActiveViewMap != null)
                    {
                        Application.ActiveViewMap.ActiveFoil = currentStory.CurrentFoil;
                        Document.UpdateAllViews(ViewUpdateReason.InvalidateView, Application.ActiveViewMap);
                    }
                }
            }
        }

        public BuildingProperties Props
        {
            get
            {
                // Finds the properties entry added by the constructor; null if none of that type
                // exists.
                return objectProps.GetTypedObject(typeof(BuildingProperties)) as BuildingProperties;
            }
        }
        //--
        //--

        public double GetVolume(params object[] options)
        {
            // Adds up the volumes of the separate outline solids without union, so overlapping
            // contours of one story are counted more than once.
            double volume = 0.0;
            foreach (Solid solid in GetOutlineSolids())
            {
                volume += solid.Volume();
            }
            return volume;
        }

        public VolumeResult GetVolumeResult(params object[] options)
        {
            // Unlike GetVolume, the solids are combined into the first one before the result is
            // built; null comes back when there are no contours.
            SolidCollList solids = GetOutlineSolids();
            if (solids != null)
            {
                if (solids.Count > 0)
                {
                    Solid mainSolid = solids[0];
                    for (int i = 1; i < solids.Count; i++)
                        mainSolid.Union(solids[i]);

                    return FormulaCreator.CreateVolumeResult(mainSolid);
                }
            }
            return null;
        }

        public double GetArea(params object[] options)
        {
            // Sums each story's own area, passing the options through unchanged.
            double area = 0.0;
            foreach (BStory story in this.stories)
                area += story.GetArea(options);
            return area;
        }
        public AreaResult GetAreaResult(params object[] options)
        {
            // Contours are collected from every story; each one is turned into a 3D polygon with
            // no story level given.
            Poly3ExList poly3List = new Poly3ExList();
            foreach (BStory story in this.stories)
            {
                foreach (Poly2 poly2 in story.GetOutlineContours())
                {
                    Poly3Ex poly3 = new Poly3Ex(new Poly3(poly2));
                    poly3List.Add(poly3);
                }
            }
            return FormulaCreator.CreateAreaResult(poly3List);
        }

        public double GetLength(params object[] options)
        {
            // Total perimeter of all outline contours across all stories.
            double length = 0.0;
            foreach (BStory story in this.stories)
            {
                foreach (Poly2 poly2 in story.GetOutlineContours())
                {
                    length += poly2.Length;
                }
            }
            return length;
        }
        public LengthResult GetLengthResult(params object[] options)
        {
            // Only the first outline contour of the first story is measured, placed at the
            // building's own origin height; a first story without contours gives length zero.
            Poly2List outlines = this.stories[0].GetOutlineContours();
            Poly2 outline = (outlines.Count > 0) ? outlines[0] : new Poly2();
            return FormulaCreator.CreateLengthResult(new Poly3(outline, base.Transformation.Matrix.Origin.z));
        }

        //-- Object Serialization
        //--

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            // The current story is saved by guid, or Guid.Empty when none is set, which selects
            // the first story on load.
            info.AddValue(@"CurrentStoryGuid", (currentStory != null) ? currentStory.ObjectGuid : Guid.Empty);
            // The guid list is rebuilt from the live stories each time, so it matches the list
            // order at the moment of saving.
            if (storyGuids == null)
                storyGuids = new GuidCollList();
            else
                storyGuids.Clear();
            foreach (BStory curStory in stories)
            {
                storyGuids.Add(curStory.ObjectGuid);
            }
            info.AddValue(@"StoryGuids", storyGuids);

            // Apartments are saved the same way, with Guid.Empty standing for no current
            // apartment.
            info.AddValue(@"CurrentApartmentGuid", (currentApartment != null) ? currentApartment.ObjectGuid : Guid.Empty);
            if (apartmentGuids == null)
                apartmentGuids = new GuidCollList();
            else
                apartmentGuids.Clear();
            foreach (BApartment curAparment in apartments)
            {
                apartmentGuids.Add(curAparment.ObjectGuid);
            }
            info.AddValue(@"ApartmentGuids", apartmentGuids);
        }
        //--
        //--

        protected void InsertAllStories()
        {
            // This method can be called without calling OnActivate
            BFoil foil = Foil;
            // Foil may not be resolved yet, so it is looked up by FoilGuid; if neither works, no
            // story is inserted.
            if (foil == null) 
                foil = Document.FindBaseObjectByGuid(FoilGuid) as BFoil;
            if (foil == null)
                return;

            // Render ALL Stories
            foreach (BStory story in stories)
            {
                // Each story is inserted without undo, followed by its foils.
                BStory curStory = story;
                Document.Insert(curStory, foil, Document.UndoMode.None);
                curStory.InsertAllFoils();
            }
        }

        // Searches the list for possible connecting walls
        private WallSegment FindConnectedWall(WallSegment seg, BaseWallList list)
        {
            // Gathers segments from all four sides of every wall in the list whose start point
            // nearly equals the given segment's end point.
            WallSegmentList tmpLst = new WallSegmentList();

            foreach (BaseWall w in list)
            {
                for (int i = 0; i < 4; i++)
                {
                    for (int j = 0; j < w.WallSides[i].Segments.Count; j++)
                    {
                        WallSegment tseg = w.WallSides[i].Segments[j];
                        if (tseg.p1.NearEqual(seg.p2))
                        {
                            tmpLst.Add(tseg);
                        }
                    }
                }
            }

            // A single candidate is returned even when it belongs to the same wall. With several,
            // the first from a different wall wins, and none of those gives null.
            if (tmpLst.Count == 1)
                return tmpLst[0];
            else
            {
                // Select a wallsegment that is not sister to the current segment
                foreach (WallSegment s in tmpLst)
                {
					if (s.WallSide.Owner != seg.WallSide.Owner)
                        return s;
                }
            }
            return null;
        }

        // Recurional method to look for segments to repair list with, looks for circular
        // and non-circular lists
        private void FindConnectedWallRecursive(BaseWall wall, BFoil foil)
        {
			// Uses the walls on the foil, with any wall sharing the given wall's guid replaced by
			// the given instance.
			BaseWallList baseWallList = new BaseWallList();
            CyCore.Collections.IIBaseObjectEnumerator iter = foil.BaseObjectList.GetEnumerator();
            while (iter.MoveNext())
            {
                BaseObject tobj = (BaseObject)iter.Current;
                if (tobj is BaseWall)
                {
                    if (tobj.ObjectGuid == wall.ObjectGuid) continue;
                    baseWallList.Add((BaseWall)tobj);
                }
            }

            // Include the given wall
            baseWallList.Add(wall);

            // Segments already linked are recorded here, so a chain stops instead of looping on a
            // segment it has reached before.
            WallSegmentList segmentList = new WallSegmentList();

            // Set the correct wall segment lists
			Brivelin.CyAEC.Collections.IWallSegmentEnumerator iter2 = wall.WallSides[0].Segments.GetEnumerator();
            // From each segment on side 0, the chain follows end-to-start matches and sets each
            // segment's Next to the one found.
            while (iter2.MoveNext())
            {
                WallSegment start = iter2.Current;
                WallSegment cur1 = start;
                WallSegment next1 = FindConnectedWall(cur1, baseWallList);

                while (next1 != null)
                {
                    if (segmentList.Contains(next1))
                        break;

                    segmentList.Add(next1);
                    cur1.Next = next1;

                    // A chain that comes back to its starting segment is closed: the last
                    // segment's Next is set to the start before stopping.
                    if (next1 == start)
                        break;

                    cur1 = next1;
                    next1 = FindConnectedWall(cur1, baseWallList);
                }
            }

            // Remove all segments
            segmentList.Clear();

			// The same linking is repeated from the segments of side 2, with a fresh record.
			iter2 = wall.WallSides[2].Segments.GetEnumerator();
            while (iter2.MoveNext())
            {
                WallSegment start = iter2.Current;
                WallSegment cur1 = start;
                WallSegment next1 = FindConnectedWall(cur1, baseWallList);

                while (next1 != null)
                {
                    if (segmentList.Contains(next1))
                        break;

                    segmentList.Add(next1);
                    cur1.Next = next1;

                    if (next1 == start)
                        break;

                    cur1 = next1;
                    next1 = FindConnectedWall(cur1, baseWallList);
                }
            }
            segmentList.Clear();
        }

        private void AddChildrenToFoil(AECElement element, BFoil foil)
        {
            // Depth first, every descendant is added to the foil, but not the element passed in.
            foreach (AECElement child in element.Children)
            {
                foil.AddBaseObject(child);
                AddChildrenToFoil(child, foil);
            }
        }

        /// <summary>
        /// Decides whether an object is copied into a new story. Checks run in order: exclusion
        /// list, measuring and room types, the element's own refusal, then the All mode, root-only
        /// filtering and the type list.
        /// </summary>
        private bool IsTransferable(BaseObject obj, StoryTransferProperties transferProps, BaseObjectCollList excludeList, bool rootOnly)
        {
            // The exclusion list wins over every other rule.
            if (excludeList != null)
            {
                if (excludeList.Contains(obj))
                    return false;
            }

            // Measuring objects does not have to be copied
            if (obj is BMeasureLine || obj is BMeasureText)
                return false;

            // Check if the room object are to be copied
            if (obj is BRoom || obj is BRoomText)
                return false;

            AECElement element = obj as AECElement;
            if (element != null && !element.TransferToNewStory())
                return false;


            // If we copy all, we have to ignore one-way references, this will eventually
            // copy all the elements in the foil (minus the ones specified in useless list)
            // if the mode is set to done we look at parents
            if (transferProps.ObjectTransfer == StoryTransferProperties.ObjectTransferType.All && !rootOnly)
            {
                // In All mode a non-root check accepts anything that passed the fixed exclusions,
                // including child elements.
                return true;
            }

            // Only one level, parents are being copied
            if (rootOnly && element != null)
            {
                // Strip children elements off the list
                if (element.Parent != null)
                {
                    // Skip since this object is a child of an element
                    return false;
                }
            }

            // Now object is unrelated to others or it is a parent element
            if (transferProps.ObjectTransfer == StoryTransferProperties.ObjectTransferType.All)
                return true;

            // Check the type and its base types
            Type currType = obj.GetType();
            // The object's type or any base class may appear in the list. Example: if the list
            // holds a class that the object's class derives from, the walk up BaseType finds it.
            if (transferProps.ObjectTransferList.Contains(currType))
                return true;
            while (currType.BaseType != null)
            {
                currType = currType.BaseType;
                if (transferProps.ObjectTransferList.Contains(currType))
                    return true;
            }

            return false;
        }

        private void CopyChildElements(BaseObject sourceObj, BaseObject newObj, StoryTransferProperties transferProps, BFoilAEC newFoil)
        {
            // Only element pairs have children to copy; any other object returns at once.
            if (!(sourceObj is AECElement) || !(newObj is AECElement))
                return;

            AECElement newElement = newObj as AECElement;
            // Add in the children
            foreach (IAECElement child in (sourceObj as AECElement).Children)
            {
                // Each transferable direct child is cloned, attached to the new element without
                // the flag, and added to the foil; grandchildren are not handled here.
                if (!IsTransferable((BaseObject)child, transferProps, null, false))
                    continue;
                IAECElement newChild = (IAECElement)child.Clone();
                newElement.AddChildElement(newChild, false);
                newFoil.AddBaseObject((BaseObject)newChild);
            }
        }

        private void ApplyNewStoryOffset(BStory newStory, BStory sourceStory, BaseObject obj, double levelOffset)
        {
            AECElement aecObj = obj as AECElement;
            if (aecObj != null)
            {
                // Element objects adjust themselves to the new story's level, and get a second
                // notice when the new story's height differs from the source's.
                aecObj.OnNewStoryInserted(newStory, levelOffset);
                // Future, modification of the height can cause some objects to change

                if (!Util.NearEqual(newStory.Height, sourceStory.Height))
                    aecObj.OnStoryHeightChanged(newStory, newStory.Height - sourceStory.Height);
            }
            else
            {
                // Measure objects are left where they are, and any other object is moved
                // vertically by the level offset, such as +2.8 for a story put above a source 2.8
                // high.
                if (obj is BMeasure)
                    return;
                obj.Move(new Vector3(0, 0, levelOffset), false);
            }
        }
    }
}
