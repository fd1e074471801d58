/*
 * Holds the position and rotation of a north arrow and connects them to the dialog framework. It
 * builds its own properties page, reads starting values from configuration, and copies, clones and
 * serializes itself. The default constructor fills the fields from the DefaultData config category
 * through ReadDefaults. The field initializers (-2, 2 and 0) remain whenever an option is missing.
 * The NorthArrowPropertiesPage created in AddDialogPages edits this same instance through its data
 * reference.
 */
using System;
using System.Windows.Forms;
using System.Runtime.Serialization;
using Brivelin.CyGUI;
using Brivelin.CyMath;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;

namespace Brivelin.CyCore
{
    [Serializable]
    public class NorthArrowProperties : BaseProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
    {
        #region Fields (2) 

        /// <summary>
        /// Shared instance built by the default constructor, so it carries whatever defaults the
        /// configuration held when the type was first used.
        /// </summary>
        public static NorthArrowProperties Empty = new NorthArrowProperties();

		private double rotation = 0;

        /// <summary>
        /// Starting position when no config option supplies one. ReadDefaults falls back to the
        /// same -2 and 2 when an option exists but has no value.
        /// </summary>
        private Vector2 position = new Vector2(-2, 2);

        #endregion Fields 

        #region Constructors (3) 

        public NorthArrowProperties() : base(typeof(BNorthArrow), 0)
        {
            CyDialogDefaultsEventArgs eventArgs = new CyDialogDefaultsEventArgs();
            // The category is looked up by the name GlobalConfig gives for DefaultData and this
            // object.
            eventArgs.ConfigCategory = GlobalConfig.Categories[GlobalConfig.GetCategoryName(CyConfigCategoryType.DefaultData, this)];

            ReadDefaults(eventArgs);
        }

        public NorthArrowProperties(NorthArrowProperties source)
            : base(source)
        {
            if (source == null)
            {
                throw new BaseArgumentNullException("source", L1cr.L(WarningStrings.SourceMustNotBeNull));
            }
            CopyValuesFrom(source);
        }

        protected NorthArrowProperties(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // These keys match the ones GetObjectData writes. The field initializers run first and
            // are then overwritten.
            position = (Vector2)info.GetValue(Fields.Position, typeof(Vector2));
            rotation = (double)info.GetValue(Fields.Rotation, typeof(double));
        }

        #endregion Constructors 

        #region Properties (2) 

        public double Rotation
        {
            get
            {
                return rotation;
            }
            // The value is reduced to a single full turn: 7.0 becomes about 0.717, and negative
            // values are brought into the range from 0 up to one full turn.
            set
            {
                rotation = value % Util.DegreesToRadians(360);
                if (rotation < 0)
                {
                    rotation += Util.DegreesToRadians(360);
                }
            }
        }

        public Vector2 Position
        {
            get
            {
                return position;
            }
            set
            {
                position = value;
            }
        }

        #endregion Properties 

        #region Methods (6) 

        // Public Methods (6) 

        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null)
            {
                throw new BaseArgumentNullException("destination");
            }

            // Copying onto itself returns early. Any other destination must be a
            // NorthArrowProperties, or an exception is thrown.
            if (destination == this)
            {
                return;
            }

            NorthArrowProperties nap = destination as NorthArrowProperties;
            if (nap == null)
            {
                throw new BaseArgumentException(L1cr.L(WarningStrings.NorthArrowPropertiesRequired));
            }
            // The rotation field is assigned directly, bypassing the normalizing setter. The
            // position is cloned so the two objects never share one vector.
            nap.rotation = rotation;
            nap.Position = (Vector2)position.Clone();
        }

        public bool AddDialogPages(CyDialogPageArgs args)
        {
            if (args == null)
            {
                return false;
            }

            NorthArrowPropertiesPage page = new NorthArrowPropertiesPage();
            page.ListImage = ResourceHelper.LoadBitmap(L1cr.L(ImageNames.BoatScalingPageMini));
            page.TreeImage = ResourceHelper.LoadBitmap(L1cr.L(ImageNames.CyDialogPropertySettings));
            // The page edits this instance directly, not a copy.
            page.SetDataReference(this);

            // The page is nested under the given parent node when there is one, otherwise added at
            // the top level of the page container. False is returned only for null args.
            if (args.ParentPageNode != null)
            {
                CyPageNode node = args.ParentPageNode.PageNodes.Add(page);
            }
            else
            {
                CyPageNode node = args.PageContainer.PageNodes.Add(page);
            }
            return true;
        }

        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            bool success = true;

            CyConfigCategory category = eventArgs.ConfigCategory;

			if (category != null)
			{
				// A missing option clears success, but reading continues, so the options that do
				// exist are still applied. A null option value falls back to the field
				// initializer's default; for example, 5.0 sets x to 5.0, and null sets it to -2.
				CyConfigOption option = category.Options[L1cr.L(FieldNames.PlotterXPosition)];
				if (option == null)
				{
					success = false;
				}
				else
				{
                    position.x = (option.Value != null ? (double)option.Value : -2);
                }

                option = category.Options[L1cr.L(FieldNames.PlotterYPosition)];
                if (option == null)
                {
                    success = false;
                }
                else
                {
                    position.y = (option.Value != null ? (double)option.Value : 2);
                }
				
				option = category.Options[L1cr.L(FieldNames.Rotation)];
				if (option == null)
				{
					success = false;
				}
				else
				{
					// Assigned to the field, so this value skips the reduction to one turn that
					// the Rotation setter applies.
					rotation = (option.Value != null ? (double)option.Value : 0);
				}
			}
			else
			{
				success = false;
			}

			return success;
        }

        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            bool success = true;

            CyConfigCategory category = eventArgs.ConfigCategory;

            // Returns false only when there is no category. No option is written either way.
            if (category == null)
            {
                success = false;
            }

            return success;
        }

        public override object Clone()
        {
            // Clone goes through the copy constructor, so the new object gets its own copy of the
            // position.
            return new NorthArrowProperties(this);
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue(Fields.Position, position);
            // These keys must stay in step with the ones the serialization constructor reads.
            info.AddValue(Fields.Rotation, rotation);
        }

        #endregion Methods 
    }
}
