/*
 * Holds one marker color and carries it through serialization, copying, cloning, equality and the
 * global configuration defaults; V2DGridRectangular reads it to color its points. The color is
 * stored under the same key, KeyManager.Key(29), in the serialization stream and in the
 * configuration category, so the deserialization constructor, GetObjectData, ReadDefaults and
 * WriteDefaults must keep that key in step. Copying goes through the private Copy method, which
 * the copy constructor, CopyValuesTo and Clone all reach. A new field therefore belongs in Copy,
 * Equals, GetHashCode and the serialization pair.
 */
using System;
using System.Drawing;
using System.Runtime.Serialization;
using System.Security.Permissions;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Configuration;
using ResourceHelper = Brivelin.CyCore.ResourceHelper;

namespace Brivelin.CyCore.V2D
{
    /// <summary>This class defines marker properties.</summary>
    [Serializable]
    public class MarkerProperties : CyDialogData, ICyDialogDefaultsProvider, ICloneable
    {
        [AssignableProperty(typeof(ResourceHelper), "strColor", AssignablePropertyType.Color)]
        public Color MarkerColor
        {
            get { return markerColor; }
            set { markerColor = value; }
        }

        //	*****
        //	*	PROTECTED
        protected MarkerProperties(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // Reads the color under the key GetObjectData writes; if the stream lacks that key,
            // SerializationInfo.GetValue throws instead of falling back to black.
            markerColor = (Color)info.GetValue(KeyManager.Key(29), typeof(Color));
        }

        //	*****
        //	*	PUBLIC
        public MarkerProperties()
        {
            markerColor = Color.Black;
        }
        public MarkerProperties(MarkerProperties source)
            : base(source)
        {
            // The base constructor copies the base data; the color is then copied by having the
            // source write into this new instance.
            source.Copy(this);
        }

        /// <exclude />
        public static bool operator ==(MarkerProperties markerProps1, MarkerProperties markerProps2)
        {
            // Casting to Object forces reference comparison, so these checks don't recurse into
            // this operator: two nulls or the same instance are equal, and one null alone is
            // unequal.
            if ((Object)markerProps1 == (Object)markerProps2)
                return true;
            if ((Object)markerProps1 == null || (Object)markerProps2 == null)
                return false;

            return markerProps1.Equals(markerProps2);
        }
        /// <exclude />
        public static bool operator !=(MarkerProperties markerProps1, MarkerProperties markerProps2)
        {
            return !(markerProps1 == markerProps2);
        }
        /// <exclude />
        public override bool Equals(object obj)
        {
            if (obj == null)
                return false;

            MarkerProperties markerProperties = obj as MarkerProperties;
            if (markerProperties == null)
                return false;

            // Equality rests on the color only. System.Drawing.Color's == also compares whether a
            // color is named, so Color.Black and Color.FromArgb(0, 0, 0) are unequal here even
            // though their ARGB values match.
            return markerColor == markerProperties.markerColor;
        }

        /// <exclude />
        public override int GetHashCode()
        {
            // Hashes the color alone, matching Equals.
            return markerColor.GetHashCode();
        }

        /// <summary>Copy values to the destination object.</summary>
        /// <param name="destination">The destination object.</param>
        /// <exception cref="CyUtil.BaseArgumentNullException"><paramref name="destination"/> is <B>null</B>.</exception>
        /// <exception cref="CyUtil.BaseArgumentException">Destination type doesn&#39;t match source type.</exception>
        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null)
            {
                throw new BaseArgumentNullException(KeyManager.Key(0));
            }

            // Copying onto itself does nothing, and this check comes before the type test.
            if (destination == this)
                return;

            MarkerProperties markerProperties = destination as MarkerProperties;
            if (markerProperties == null)
            {
                // A destination of another CyDialogData type is rejected instead of being partly
                // copied.
                throw new BaseArgumentException(KeyManager.Key(38), KeyManager.Key(0));
            }
            Copy(markerProperties);
        }

        /// <summary>Reads the default settings from the global configurations.</summary>
        /// <param name="eventArgs">
        /// A <see cref="CyGUI.Base.CyDialogDefaultsEventArgs">CyDialogDefaultsEventArgs</see>
        /// instance containing the configuration category and value prefix.</param>
        /// <returns><B>True</B> if the defaults have been read successfully.</returns>
        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            CyConfigCategory category = eventArgs.ConfigCategory;
            // An embedded category is replaced by the sub-category that
            // GlobalConfig.CreateSubCategory returns for this object and eventArgs.PrefixIndex; if
            // the result is null, the read fails with false.
            if (GlobalConfig.IsEmbeddedCategory(category, this))
            {
                category = GlobalConfig.CreateSubCategory(category, this, eventArgs.PrefixIndex);
            }
            if (category == null)
                return false;

            CyConfigOption option = category.Options[KeyManager.Key(29)];
            // A missing option or a null value resets the color to black, as the default
            // constructor does, and still counts as success.
            if (option != null && option.Value != null)
                markerColor = (Color) option.Value;
            else
                markerColor = Color.Black;
            return true;
        }

        /// <summary>Writes the settings as default into the global configurations.</summary>
        /// <param name="eventArgs">
        /// A <see cref="CyGUI.Base.CyDialogDefaultsEventArgs">CyDialogDefaultsEventArgs</see> instance,
        /// containing the configuration category and value prefix.</param>
        /// <returns><B>True</B> if the defaults have been saved successfully.</returns>
        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            CyConfigCategory category = eventArgs.ConfigCategory;
            if (GlobalConfig.IsEmbeddedCategory(category, this))
            {
                category = GlobalConfig.CreateSubCategory(category, this, eventArgs.PrefixIndex);
            }
            if (category == null)
                return false;

            // The indexer is called with true here, unlike in ReadDefaults; a null option is
            // skipped, and the result still comes from PersistChanges.
            CyConfigOption option = category.Options[KeyManager.Key(29), true];
            if (option != null)
                option.Value = markerColor;
            return category.Configuration.PersistChanges();
        }

        public override object Clone()
        {
            return new MarkerProperties(this);
        }

        /// <exclude />
        [SecurityPermission(SecurityAction.LinkDemand, Flags = SecurityPermissionFlag.SerializationFormatter)]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue(KeyManager.Key(29), markerColor);
        }

        //	*****
        //	*	PRIVATE
        private void Copy(MarkerProperties destination)
        {
            // Color is a struct, so the destination gets its own value.
            destination.markerColor = markerColor;
        }

        //	*****
        //	*	DATA MEMBERS
        private Color markerColor;
    }
}
