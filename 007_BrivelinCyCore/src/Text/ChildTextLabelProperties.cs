/*
 * Holds the settings for a child text label: five on/off switches packed into one flags field, a
 * manual item text, a manual item description, a separator, a label type, and line and fill
 * properties. The ItemText and ItemDescription getters read live values through the owning
 * BChildTextLabel's parent when their auto switch is set; their setters are ignored while that
 * switch is on. The copy constructor, Clone and the public CopyValuesTo all go through one private
 * CopyValuesTo(source, destination) helper. State is stored in three ways: ISerializable,
 * config-category defaults, and a dialog page that edits this instance by reference.
 */
using System;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using System.Runtime.Serialization;
using System.Security.Permissions;

namespace Brivelin.CyCore.Text
{
	/// <summary>
    /// Beantwortet die Konfiguration der Beschriftungslinie.
	/// </summary>
    [Serializable]
    public class ChildTextLabelProperties : BaseProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
        #region Data

        /// <summary>
        /// Packs the ShowItemText, AutoItemText, ShowItemDescription, AutoItemDescription and
        /// ShowSeparator switches as bits. Serialization writes it as the enum, and WriteDefaults
        /// writes it as Int32.
        /// </summary>
        private ChildTextLabelFlags flags;
        /// <summary>
        /// Manual item text, returned by ItemText only when AutoItemText is off or no parent
        /// provider can be found.
        /// </summary>
        private String itemText;
        /// <summary>
        /// Text that BChildTextLabel.UpdateChildTextLabel inserts between item text and
        /// description, and only when ShowSeparator is set and the text built so far is not empty.
        /// </summary>
        private String separator;
        /// <summary>
        /// Manual description, returned by ItemDescription only when AutoItemDescription is off or
        /// the label has no parent object.
        /// </summary>
        private String itemDescription;

        /// <summary>
        /// Shape choice for the label outline; the default constructor sets BaseLine.
        /// </summary>
        private ChildTextLabelType labelType;
        /// <summary>
        /// Has only a getter, so callers edit the instance in place. CopyValuesTo copies into this
        /// object rather than replacing it, unless it is still null.
        /// </summary>
        private LineProperties lineProps;
        private FillProperties fillProps;

        #endregion

        #region Construction

        /// <summary>
        /// Defaults turn on every switch and set the separator to ": ". For example, a parent whose
        /// provider text is "Pump" and whose description is "P-101" yields "Pump: P-101" through
        /// UpdateChildTextLabel: first the item text, then the separator because the text is
        /// non-empty, then the description.
        /// </summary>
        public ChildTextLabelProperties()
            : base(typeof(BChildTextLabel), 0)
        {
            // All five switches are set at once, so both the text and the description come from
            // the parent by default.
            this.flags = ChildTextLabelFlags.ShowItemText | ChildTextLabelFlags.AutoItemText | ChildTextLabelFlags.ShowItemDescription |
                         ChildTextLabelFlags.AutoItemDescription | ChildTextLabelFlags.ShowSeparator;
            this.itemText = String.Empty;
            this.separator = ": ";
            this.itemDescription = String.Empty;
            this.labelType = ChildTextLabelType.BaseLine;
            this.lineProps = new LineProperties();
            this.fillProps = new FillProperties();
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ChildTextLabelProperties"/> class.
        /// </summary>
        /// <param name="source">Ein ChildTextLabelProperties-Objekt aus dem die Eigenschaften
        /// gelesen werden.</param>
        /// <exception cref="System.ArgumentNullException"><paramref name="source"/> is
        /// <see langword="null"/>. </exception>
        public ChildTextLabelProperties(ChildTextLabelProperties source)
            : base(source)
        {
            // The check runs only after base(source) has already received the same argument.
            if (source == null)
            {
                throw new BaseArgumentNullException("source", Literal.ChildTextLabelProperties);
            }

            // Uses the shared helper with this as destination. Line and fill properties are built
            // as new copies if still null here, otherwise overwritten in place.
            this.CopyValuesTo(source, this);
        }

        #endregion

        #region Serialization

        /// <summary>
        /// The special <see cref="System.Runtime.Serialization.ISerializable"/> constructor.
        /// Initializes a new instance of the <see cref="ChildTextLabelProperties"/> class.
        /// </summary>
        /// <param name="info">The <see cref="System.Runtime.Serialization.SerializationInfo"/> to populate with data.</param>
        /// <param name="context">The destination for this serialization.</param>
        protected ChildTextLabelProperties(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // Deserialize Attributes
            this.flags = (ChildTextLabelFlags)info.GetValue(Literal.flags, typeof(ChildTextLabelFlags));
            // The keys must match those used by GetObjectData, or deserialization fails for the
            // missing entry.
            this.itemText = info.GetString(Literal.itemText);
            this.separator = info.GetString(Literal.separator);
            this.itemDescription = info.GetString(Literal.itemDescription);
            this.labelType = (ChildTextLabelType)info.GetValue(Literal.labelType, typeof(ChildTextLabelType));
            // The nested line and fill objects are restored as whole serialized objects, not
            // through their copy constructors.
            this.lineProps = (LineProperties)info.GetValue(Literal.lineProps, typeof(LineProperties));
            this.fillProps = (FillProperties)info.GetValue(Literal.fillProps, typeof(FillProperties));
        }

        #endregion

        #region Properties

        [AssignablePropertyAttribute(typeof(ResourceHelper), "strLabelItemText", AssignablePropertyType.LabelText)]
        public String ItemText
        {
            // With AutoItemText on and a parent provider present, the getter returns the
            // provider's live text. Otherwise it returns the stored itemText. Auto mode with no
            // parent therefore still shows the manual text.
            get
            {
                if (this.AutoItemText)
                {
                    IItemTextProvider provider = this.ParentItemTextProvider;
                    if (provider != null)
                    {
                        return provider.ItemText;
                    }
                }

                return this.itemText;
            }
            set
            {
                // Assignments are dropped silently while AutoItemText is on. To set a manual text,
                // clear AutoItemText first and then assign ItemText.
                if (this.AutoItemText)
                {
                    return;
                }

                this.itemText = value;
            }
        }

        [AssignablePropertyAttribute(typeof(ResourceHelper), "strLabelShowItemText", AssignablePropertyType.LabelText)]
        public Boolean ShowItemText
        {
            get
            {
                // With a single flag, AllFlagsSet amounts to a test of that one bit.
                return FlagSet.AllFlagsSet(this.flags, ChildTextLabelFlags.ShowItemText);
            }
            set
            {
                // The flags are round-tripped through Int32 because FlagSet.SetFlag and RemoveFlag
                // take a ref Int32. Other bits are left unchanged.
                Int32 lFlags = (Int32)this.flags;

                if (value)
                {
                    FlagSet.SetFlag(ref lFlags, (Int32)ChildTextLabelFlags.ShowItemText);
                }
                else
                {
                    FlagSet.RemoveFlag(ref lFlags, (Int32)ChildTextLabelFlags.ShowItemText);
                }

                this.flags = (ChildTextLabelFlags)lFlags;
            }
        }

        [AssignablePropertyAttribute(typeof(ResourceHelper), "strLabelAutoItemText", AssignablePropertyType.LabelText)]
        public Boolean AutoItemText
        {
            get
            {
                // Controls both whether ItemText reads the parent provider and whether its setter
                // is ignored.
                return FlagSet.AllFlagsSet(this.flags, ChildTextLabelFlags.AutoItemText);
            }
            set
            {
                Int32 lFlags = (Int32)this.flags;

                if (value)
                {
                    FlagSet.SetFlag(ref lFlags, (Int32)ChildTextLabelFlags.AutoItemText);
                }
                else
                {
                    FlagSet.RemoveFlag(ref lFlags, (Int32)ChildTextLabelFlags.AutoItemText);
                }

                this.flags = (ChildTextLabelFlags)lFlags;
            }
        }

        [AssignablePropertyAttribute(typeof(ResourceHelper), "strLabelItemDescription", AssignablePropertyType.LabelText)]
        public String ItemDescription
        {
            get
            {
                // Auto mode needs only a parent BaseObject here, not an IItemTextProvider, because
                // ItemDescription is read from BaseObject itself.
                if (this.AutoItemDescription)
                {
                    BaseObject lParent = this.ParentBaseObject;
                    if (lParent != null)
                    {
                        return lParent.ItemDescription;
                    }
                }

                return this.itemDescription;
            }
            set
            {
                // Like ItemText, the setter ignores values while AutoItemDescription is on, so the
                // stored description stays unchanged.
                if (this.AutoItemDescription)
                {
                    return;
                }

                this.itemDescription = value;
            }
        }

        [AssignablePropertyAttribute(typeof(ResourceHelper), "strLabelShowItemDescription", AssignablePropertyType.LabelText)]
        public Boolean ShowItemDescription
        {
            get
            {
                return FlagSet.AllFlagsSet(this.flags, ChildTextLabelFlags.ShowItemDescription);
            }
            set
            {
                Int32 lFlags = (Int32)this.flags;

                if (value)
                {
                    FlagSet.SetFlag(ref lFlags, (Int32)ChildTextLabelFlags.ShowItemDescription);
                }
                else
                {
                    FlagSet.RemoveFlag(ref lFlags, (Int32)ChildTextLabelFlags.ShowItemDescription);
                }

                this.flags = (ChildTextLabelFlags)lFlags;
            }
        }

        [AssignablePropertyAttribute(typeof(ResourceHelper), "strLabelAutoItemDescription", AssignablePropertyType.LabelText)]
        public Boolean AutoItemDescription
        {
            get
            {
                return FlagSet.AllFlagsSet(this.flags, ChildTextLabelFlags.AutoItemDescription);
            }
            set
            {
                Int32 lFlags = (Int32)this.flags;

                if (value)
                {
                    FlagSet.SetFlag(ref lFlags, (Int32)ChildTextLabelFlags.AutoItemDescription);
                }
                else
                {
                    FlagSet.RemoveFlag(ref lFlags, (Int32)ChildTextLabelFlags.AutoItemDescription);
                }

                this.flags = (ChildTextLabelFlags)lFlags;
            }
        }

        [AssignablePropertyAttribute(typeof(ResourceHelper), "strLabelSeparator", AssignablePropertyType.LabelText)]
        public String Separator
        {
            get
            {
                // May hold any string, including empty or null; concatenating null in
                // UpdateChildTextLabel adds nothing.
                return this.separator;
            }
            set
            {
                this.separator = value;
            }
        }

        [AssignablePropertyAttribute(typeof(ResourceHelper), "strLabelShowSeparator", AssignablePropertyType.LabelText)]
        public Boolean ShowSeparator
        {
            get
            {
                // Even when set, the separator is skipped whenever the item text part is empty, so
                // a label with only a description does not start with ": ".
                return FlagSet.AllFlagsSet(this.flags, ChildTextLabelFlags.ShowSeparator);
            }
            set
            {
                Int32 lFlags = (Int32)this.flags;

                if (value)
                {
                    FlagSet.SetFlag(ref lFlags, (Int32)ChildTextLabelFlags.ShowSeparator);
                }
                else
                {
                    FlagSet.RemoveFlag(ref lFlags, (Int32)ChildTextLabelFlags.ShowSeparator);
                }

                this.flags = (ChildTextLabelFlags)lFlags;
            }
        }

        [AssignablePropertyAttribute(typeof(ResourceHelper), "strLabelType", AssignablePropertyType.LabelText)]
        public ChildTextLabelType LabelType
        {
            get
            {
                return this.labelType;
            }
            set
            {
                this.labelType = value;
            }
        }

        /// <summary>
        /// Getter only; dialogs and defaults modify this same object, which is why CopyValuesTo
        /// copies into it instead of swapping it.
        /// </summary>
        [AssignablePropertyAttribute(typeof(ResourceHelper), "strLineProperties")]
        public LineProperties LineProps
        {
            get
            {
                return this.lineProps;
            }
        }

        [AssignablePropertyAttribute(typeof(ResourceHelper), "strFillProperties")]
        public FillProperties FillProps
        {
            get
            {
                return this.fillProps;
            }
        }

        private BaseObject ParentBaseObject
        {
            get
            {
                // Walks two levels: these properties' Parent must be a BChildTextLabel, and that
                // label's own Parent is the object whose data is shown. The result is null if
                // either link is missing or of another type.
                BChildTextLabel parent = this.Parent as BChildTextLabel;
                return parent != null ? parent.Parent : null;
            }
        }

        private IItemTextProvider ParentItemTextProvider
        {
            get
            {
                // Null when the parent object does not implement IItemTextProvider, so ItemText
                // falls back to the stored text.
                return this.ParentBaseObject as IItemTextProvider;
            }
        }

        #endregion

        #region CyDialogData Members

        /// <summary>
        /// Kopiert die Daten in das übergebene <see cref="ChildTextLabelProperties"/>-Objekt.
        /// </summary>
        /// <param name="destination">
        /// Ein <see cref="ChildTextLabelProperties"/>-Objekt, in welches die Daten kopiert werden.
        /// </param>
        /// <exception cref="System.ArgumentNullException">
        /// <paramref name="destination"/> ist <see langword="null"/>.</exception>
        /// <exception cref="System.ArgumentException">
        /// <paramref name="destination"/> ist vom falschen Typ.</exception>
        /// <inheritdoc />
        public override void CopyValuesTo(CyDialogData destination)
        {
            // Checks run in order: null throws, copying onto itself is a no-op, and a wrong type
            // throws.
            if (destination == null)
            {
                throw new BaseArgumentNullException("destination");
            }

            // The early return keeps the nested line and fill properties from being copied onto
            // themselves.
            if (destination == this)
            {
                return;
            }

            ChildTextLabelProperties lDestination = destination as ChildTextLabelProperties;
            if (lDestination == null)
            {
                throw new BaseArgumentException("Properties of unexpected type for this operation. Expected ChildTextLabelProperties.");
            }

            // This object is the source, so the private helper copies from here into lDestination.
            this.CopyValuesTo(this, lDestination);
        }

        #endregion

        #region ICyDialogPageProvider Members

        /// <summary>
        /// Diese Methode erzeugt eine oder mehrere Dialogseiten und fügt diese dem Container
        /// hinzu. Sie wird von der Eigenschaftsobjektdialogbox aufgerufen.
        /// </summary>
        /// <param name="args">Ein <see cref="Brivelin.CyGUI.Base.CyDialogPageArgs">CyDialogPageArgs</see>-Objekt,
        /// welches in der Erzeugungsmethode des Eigenschaftsobject-Dialog-Objektes verbunden
        /// wird und von der <see cref="ICyDialogImpl"/>-Implementation verwaltet wird.</param>
        /// <inheritdoc />
        public Boolean AddDialogPages(CyDialogPageArgs args)
        {
            // Without args, no page is created and false tells the caller nothing was added.
            if (args == null)
            {
                return false;
            }

            // The page edits this instance directly through SetDataReference rather than a copy.
            ChildTextLabelPropertiesPage page = new ChildTextLabelPropertiesPage();

            page.ListImage = ResourceHelper.LoadBitmap("ChildTextLable");
            page.TreeImage = ResourceHelper.LoadBitmap("ChildTextLabelIcon");

            // ===============================================================================================
            // !!! Wichtig Referenz auf dieses Objekt weitergeben !!!
            // ===============================================================================================
            page.SetDataReference(this);

            // Der Tree braucht die selben Pages wie die PropertyGrid-View
            if (args.ParentPageNode != null)
            {
                // When a parent node is given, the page nests under it; otherwise it is added at
                // the top level of the container.
                Brivelin.CyGUI.Base.CyPageNode node = args.ParentPageNode.PageNodes.Add(page);
            }
            else
            {
                args.PageContainer.PageNodes.Add(page);
            }

            return true;
        }

        #endregion

        #region ICyDialogDefaultsProvider Members

        /// <summary>
        /// Reads defaults from passed config category.
        /// </summary>
        /// <param name="eventArgs">Event arguments used by this method.</param>
        /// <returns><see langword="true"/> when method completed sucessfully.</returns>
        public Boolean ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            // Only the category is checked for null; a null eventArgs raises a
            // NullReferenceException here.
            CyConfigCategory category = eventArgs.ConfigCategory;

            if (category == null)
            {
                return false;
            }

            // The key is the literal "flags", the same key WriteDefaults uses, so the two stay
            // paired.
            CyConfigOption option = category.Options["flags"];

            // Read Attributes
            if (option != null && option.Value != null)
            {
                // WriteDefaults stores the flags as Int32, and this cast turns the stored value
                // back into the flag enum.
                this.flags = (ChildTextLabelFlags)option.Value;
            }
            // Each option is applied only when it exists and has a value. Missing entries keep the
            // current values, so a partial configuration merges over the constructor defaults.
            option = category.Options[Literal.itemText];
            if (option != null && option.Value != null)
            {
                // Fields are assigned directly, so the auto-mode guards in the ItemText and
                // ItemDescription setters do not apply.
                this.itemText = (String)option.Value;
            }
            option = category.Options[Literal.separator];
            if (option != null)
            {
                if (option.Value != null)
                {
                    this.separator = (String)option.Value;
                }
            }
            option = category.Options[Literal.itemDescription];
            if (option != null)
            {
                if (option.Value != null)
                {
                    this.itemDescription = (String)option.Value;
                }
            }
            option = category.Options[Literal.labelType];
            if (option != null && option.Value != null)
            {
                this.labelType = (ChildTextLabelType)option.Value;
            }

            // The nested line and fill properties read from the same eventArgs. Their return
            // values are not checked, and the method returns true whenever a category was present.
            this.lineProps.ReadDefaults(eventArgs);
            this.fillProps.ReadDefaults(eventArgs);

            return true;
        }

        /// <summary>
        /// Writes defaults to passed config category.
        /// </summary>
        /// <param name="eventArgs">Event arguments used by this method.</param>
        /// <returns><see langword="true"/> when method completed sucessfully.</returns>
        public Boolean WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            CyConfigCategory category = eventArgs.ConfigCategory;

            if (category == null)
            {
                return false;
            }

            // Writing uses the two-argument lookup with true, while ReadDefaults uses the
            // one-argument form.
            CyConfigOption option = category.Options["flags", true];

            // Write Attributes
            if (option != null)
            {
                // Written as Int32, matching the cast back in ReadDefaults.
                option.Value = (Int32)this.flags;
            }
            option = category.Options[Literal.itemText, true];
            if (option != null)
            {
                // Writes the stored field, not the ItemText getter, so a parent's live text is
                // never saved as a default.
                option.Value = this.itemText;
            }
            option = category.Options[Literal.separator, true];
            if (option != null)
            {
                option.Value = this.separator;
            }
            option = category.Options[Literal.itemDescription, true];
            if (option != null)
            {
                option.Value = this.itemDescription;
            }
            option = category.Options[Literal.labelType, true];
            if (option != null)
            {
                // Stored as Int32 and read back by casting to ChildTextLabelType in ReadDefaults.
                option.Value = (Int32)this.labelType;
            }

            // The nested writes run before persisting, so their options are included. The method's
            // result is that of PersistChanges alone.
            Boolean writePen = this.lineProps.WriteDefaults(eventArgs);
            Boolean writeBrush = this.fillProps.WriteDefaults(eventArgs);

            // Persist Changes
            return category.Configuration.PersistChanges();
        }

        #endregion

        #region ICloneable Members

        /// <summary>
        /// Creates a deep copy of a <see cref="ChildTextLabelProperties"/> instance.
        /// </summary>
        /// <returns>A deep copy of the specified <see cref="ChildTextLabelProperties"/>.</returns>
        public override Object Clone()
        {
            // Goes through the copy constructor, which fills the new instance by way of the
            // private CopyValuesTo helper.
            return new ChildTextLabelProperties(this);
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
			// The base data is written first. Every key added here must match what the protected
			// deserialization constructor reads.
			base.GetObjectData(info, context);

			// Serialize Attributes
			info.AddValue(Literal.flags, this.flags);
            info.AddValue(Literal.itemText, this.itemText);
            info.AddValue(Literal.separator, this.separator);
            info.AddValue(Literal.itemDescription, this.itemDescription);
            info.AddValue(Literal.labelType, this.labelType);
            info.AddValue(Literal.lineProps, this.lineProps);
            info.AddValue(Literal.fillProps, this.fillProps);
		}

        #endregion

        #region Helper Methods

        private const String ITEM_TEXT_DELIMITER = ", ";

        /// <summary>
        /// Copies the flags, strings and label type by assignment. For line and fill properties, it
        /// creates a copy only when the destination has none; otherwise it copies values into the
        /// destination's existing objects, so references already held to them stay valid.
        /// </summary>
        private void CopyValuesTo(ChildTextLabelProperties source, ChildTextLabelProperties destination)
        {
            // copy properties
            destination.flags = source.flags;
            destination.itemText = source.itemText;
            destination.separator = source.separator;
            destination.itemDescription = source.itemDescription;

            // copy properties
            destination.labelType = source.labelType;
            // Reached when the destination has no line properties yet; the copy constructor gives
            // it its own instance.
            if (destination.lineProps == null)
            {
                destination.lineProps = new LineProperties(source.lineProps);
            }
            else
            {
                // Copies into the existing instance, so later changes to the source's line
                // properties do not show up in the destination.
                source.lineProps.CopyValuesTo(destination.lineProps);
            }
            if (destination.fillProps == null)
            {
                destination.fillProps = new FillProperties(source.fillProps);
            }
            else
            {
                // Same in-place copy for fill properties as for line properties above.
                source.fillProps.CopyValuesTo(destination.fillProps);
            }
        }

        #endregion
    }
}
