/*
 * Holds object-selection options (highlight color, frame mode, radius, hook size and a list of
 * selectable types), adds a dialog page for them and reads and writes them as stored defaults. The
 * copy constructor, Clone and CopyValuesTo all go through LocalCopyValuesTo, which refills the
 * destination's own type list instead of sharing the source list. ReadDefaults loads values from a
 * config category, or from built-in values when there is no category. WriteDefaults clears the
 * category, writes every value, stores the types as numbered options and then persists. The
 * constructor and the ReadDefaults fallback use the same defaults: red, CompleteInFrame, radius 5,
 * hook size 5.
 */
#region Includes

using System;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using System.Drawing;

using Brivelin.CyCore;
using Brivelin.CyCore.Graphics3D;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo.Serialization;
using Brivelin.CyCore.Collections;

#endregion

namespace Brivelin.CyCore.Settings
{
    /// <summary>
    /// Defines the object selection settings of a sharp3D application.
    /// </summary>
    public class SelectionSettings : CyDialogData, ICyDialogPageProvider, ICyDialogDefaultsProvider
    {
        #region Enums

        /// <summary>
        /// Stored under one config key by ReadDefaults and WriteDefaults; the default in every
        /// place it is set is CompleteInFrame.
        /// </summary>
        public enum FrameSelectionType
        {
            CompleteInFrame,

            HitByFrame
        };


        #endregion
        #region Member variables

        private Color selectionColor;
        private FrameSelectionType frameSelectionType;
        /// <summary>
        /// Has no setter, so callers change this one list in place; the copy paths clear and refill
        /// it rather than replace it.
        /// </summary>
        private TypeList selectableObjectsList;
        private int selectionRadius;
        private int hookSize;

        #endregion
        #region Construction / Initialization

        /// <summary>
        /// Initializes sharp3D selection settings.
        /// </summary>
        public SelectionSettings()
        {
            // default selection color
            this.selectionColor = Color.Red;

            // by default only objects entirely enclosed in the selection frame will be selected
            this.frameSelectionType = FrameSelectionType.CompleteInFrame;

            // initialize the selectable objects list
            this.selectableObjectsList = new TypeList ();
            // Both constructors set IsUnique on a new list before any type is added.
            this.selectableObjectsList.IsUnique = true;
            
            this.selectionRadius = 5;
            this.hookSize = 5;
        }

        /// <summary>
        /// Initialize selection settings with copy from source.
        /// </summary>
        /// <param name="source">
        /// copied settings
        /// </param>
        public SelectionSettings(SelectionSettings source) : base(source)
        {
            // initialize the selectable objects list
            this.selectableObjectsList = new TypeList();
            // The list must exist before LocalCopyValuesTo runs, so the copy fills this instance's
            // own list instead of taking the source's.
            this.selectableObjectsList.IsUnique = true;

            // copy settings from source
            source.LocalCopyValuesTo(this);    
        }

        #endregion

        #region Properties

        /// <summary>
        /// Gets/Sets color used to highlight selected objects.
        /// </summary>
        public Color SelectionColor
        {
            get
            {
                return this.selectionColor;
            }

            set
            {
                this.selectionColor = value;
            }
        }

        /// <summary>
        /// Gets/Sets wether surface or border of an object 
        /// should be completely in the selection frame to be selected.
        /// </summary>
        public FrameSelectionType FrameSelection
        {
            get
            {
                return this.frameSelectionType;
            }

            set
            {
                this.frameSelectionType = value;
            }
        }

        public TypeList SelectableObjectsList
        {
            get 
            {
                return this.selectableObjectsList; 
            }
        }

        /// <summary>
        /// Defaults to 5 in the constructor and in the ReadDefaults fallback.
        /// </summary>
        public int SelectionRadius
        {
            get
            {
                return this.selectionRadius;
            }
            set
            {
                this.selectionRadius = value;
            }
        }


        /// <summary>
        /// Defaults to 5, like SelectionRadius.
        /// </summary>
        public int HookSize
        {
            get
            {
                return hookSize;
            }

            set
            {
                hookSize = value;
            }
        }
        #endregion
        #region Methods

        /// <summary>
        /// A null destination throws; a copy onto itself returns at once, which LocalCopyValuesTo
        /// needs because it clears the destination list before reading the source list. A
        /// destination of another type is ignored.
        /// </summary>
        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null)
            {
                throw new BaseArgumentNullException("destination");
            }

            if (destination == this)
            {
                return;
            }

            SelectionSettings dest = destination as SelectionSettings;
            if (dest == null)
            {
                return;
            }

            LocalCopyValuesTo(dest);
        }

        //! Adds SelectionSettingsPage to \a args.
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            // Returns false with no page added when args is null.
            if (args == null)
            {
                return false;
            }

            // pass reference to this instance to the page
            // complex types, do not implement their own ICloneable
            // interface, have to pass their data manually
            SelectionSettingsPage page = new SelectionSettingsPage(true);
            // The page gets this instance itself, not a clone, so edits made on the page change
            // this object.
            page.SetDataReference(this);

            page.ListImage = (System.Drawing.Image) ResourceHelper.LoadBitmap(A.UA.L(53084)); 
            page.TreeImage = null;
            // The page goes under the parent node if there is one, otherwise at the top level of
            // the container.
            if (args.ParentPageNode != null)
            {
                CyPageNode node0 = args.ParentPageNode.PageNodes.Add(page);
            }
            else
            {
                CyPageNode node1 = args.PageContainer.PageNodes.Add(page);
            }
            return true;
        }

        //! Read default settings from \a eventArgs.ConfigCategory.
        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            // read category
            CyConfigCategory category = eventArgs.ConfigCategory;
            // With no category the built-in defaults apply and false is returned, so callers can
            // tell that nothing was read.
            if (category == null)
            {
                // use default settings
                this.selectionColor = Color.Red;
                this.selectionRadius = 5;
                this.hookSize = 5;

                this.frameSelectionType = FrameSelectionType.CompleteInFrame;

                // The list is filled from the category dictionary only when it is empty, so types
                // already chosen are kept.
                if (this.selectableObjectsList.Count == 0)
                {
                    Application.CategoryDict.FillTypeList(this.selectableObjectsList);
                }
                return false;
            }

            // read settings
            this.selectionColor = category.GetValue(A.UA.L(53133), Color.Red);
            this.selectionRadius = category.GetValue(A.UA.L(53162), 5);
            this.hookSize = category.GetValue(A.UA.L(53193), 5 );

            // read frame selection setting
            this.frameSelectionType = category.GetValue<FrameSelectionType>(A.UA.L(53210), FrameSelectionType.CompleteInFrame);
 
            // read assigned types
            int index = 0;
            // Types are stored as numbered options (index 0, 1, 2, ...) under a key built from a
            // format string and the type separator; reading stops at the first missing or null
            // option.
            CyConfigOption typeOption = category.Options[string.Format(A.UA.L(53239), CyConfig.DefaultTypeSubTypeSeparator, index)];

            // The list is cleared only when option 0 exists, so a category without type entries
            // keeps the current list.
            if ((typeOption != null) && (typeOption.Value != null))
            {
                this.selectableObjectsList.Clear();
            }

            while ((typeOption != null) && (typeOption.Value != null))
            {
                // Names that Type.GetType cannot resolve are skipped, but the index still
                // advances; with options 0, 1 and 2 where 1 fails, the types from 0 and 2 are
                // added.
                Type type = Type.GetType((string) typeOption.Value);
                if (type != null)
                {
                    this.selectableObjectsList.Add(type);
                }
                index++;
                typeOption = category.Options[string.Format(A.UA.L(53239), CyConfig.DefaultTypeSubTypeSeparator, index)];
            } 

            return true;
        }

        //! Write settings to \a eventArgs.ConfigCategory as defaults.
        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            // write category
            CyConfigCategory category = eventArgs.ConfigCategory;
            // Returns false without writing when there is no category.
            if (category == null)
            {
                return false;
            }

            // clear category
            category.Options.Clear();

            // write settings
            category.SetValue(A.UA.L(53133), this.selectionColor);
            category.SetValue(A.UA.L(53162), this.selectionRadius);
            category.SetValue(A.UA.L(53193), this.hookSize);

            // write frame selection type
            category.SetValue(A.UA.L(53210), this.frameSelectionType);

            // write assigned types
            int index = 0;
            foreach (Type type in this.selectableObjectsList)
            {
                // The index advances only when an option was created, so the numbers stay without
                // gaps; ReadDefaults stops at the first gap.
                CyConfigOption option = category.Options[string.Format(A.UA.L(53239), CyConfig.DefaultTypeSubTypeSeparator, index), true];
                if (option != null)
                {
                    option.Value = Brivelin.PrilaZo.Serialization.Util.GetSmartTypeDescription(type);
                    index++;
                }
            }

            // Apply changes.
            return category.Configuration.PersistChanges();
        }

        //! Return a clone of this instance.
        public override object Clone()
        {
            // Goes through the copy constructor, so the clone gets its own type list.
            return new SelectionSettings (this);
        }

        /// <summary>
        /// Copies every field. The destination list is reused and cleared, or created when null,
        /// and then refilled with the source's types one by one.
        /// </summary>
        private void LocalCopyValuesTo(SelectionSettings destination)
        {
            destination.frameSelectionType = this.frameSelectionType;
            destination.selectionColor     = this.selectionColor;

            if (destination.selectableObjectsList == null)
            {
                destination.selectableObjectsList = new TypeList();
            }
            else
            {
                destination.selectableObjectsList.Clear();
            }

            foreach (Type type in this.selectableObjectsList)
            {
                int position = destination.selectableObjectsList.Add(type);
            } 
            destination.selectionRadius = this.selectionRadius;
            destination.hookSize        = this.hookSize;
        }
        #endregion
    }
}
