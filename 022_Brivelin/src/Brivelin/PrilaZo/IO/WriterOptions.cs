using System.Collections;
using Brivelin.PrilaZo.Windows.Forms;

namespace Brivelin.PrilaZo.IO
{
    /// <summary>
    /// Provides data storage and method call semantics for osg writer options.
    /// </summary>
    public class WriterOptions : PropertyContainer
    {
        /// <summary>
        /// Holds the values behind every property key; PropertyContainer reads and writes them
        /// through OnGetValue and OnSetValue.
        /// </summary>
        readonly Hashtable _data;
        
        /// <summary>
        /// Initializes a new instance of the WriterOptions class.
        /// </summary>
        public WriterOptions()
        {
            _data = new Hashtable();
        }

        /// <summary>
        /// The keys under which the Add... methods below store their values, for the writers
        /// that read them back.
        /// </summary>
        public static string PreviewKey { get { return Strings.StringsArray[380]; } }
        public static string PreviewWidthKey { get { return Strings.StringsArray[381]; } }
        public static string PreviewHeightKey { get { return Strings.StringsArray[382]; } }
        public static string IncludeObjectsKey { get { return Strings.StringsArray[383]; } }
        public static string PreviewNameKey { get { return Strings.StringsArray[112]; } }

        /// <summary>
        /// Adds default <see cref="FileWriter"/> preview properties
        /// </summary>
        /// <param name="withPreview">Default preview value</param>
        /// <param name="previewWidth">Preview width</param>
        /// <param name="previewHeight">Preview height</param>
        public void AddDefaultPreviewProperties(bool withPreview, int previewWidth, int previewHeight)
        {
            // Values are stored before the definitions are added, so each property already has a
            // default when first read.
            this[Strings.StringsArray[380]] = withPreview;
            this[Strings.StringsArray[381]] = previewWidth;
            this[Strings.StringsArray[382]] = previewHeight;

            Properties.Add(new PropertyDefinition(Strings.StringsArray[380], ResourceHelper.GetString(PpStrings.WriteImageDescription), typeof(bool), ResourceHelper.GetString(PpStrings.IODisplayName), ResourceHelper.GetString(PpStrings.WriteImageDescr)));
            // The three preview properties share one display category.
            var widthProp = Properties.Add(new PropertyDefinition(Strings.StringsArray[381], ResourceHelper.GetString(PpStrings.ImageWidthDescription), typeof(int), ResourceHelper.GetString(PpStrings.IODisplayName), ResourceHelper.GetString(PpStrings.ImageWidthDesc)));
            Properties.Add(new PropertyDefinition(Strings.StringsArray[382], ResourceHelper.GetString(PpStrings.ImageHeightDescription), typeof(int), ResourceHelper.GetString(PpStrings.IODisplayName), ResourceHelper.GetString(PpStrings.HeightDescr)));
        }

        /// <summary>
        /// Adds preview name property
        /// </summary>
        /// <param name="defaultValue">Default file name value</param>
        public void AddPreviewNameProperty(string defaultValue)
        {
            // The default name is stored under the same key that the definition below uses.
            this[Strings.StringsArray[112]] = defaultValue;
            var previewFileName = Properties.Add(new PropertyDefinition(Strings.StringsArray[112], ResourceHelper.GetString(PpStrings.ImageFileDescription), typeof(string), ResourceHelper.GetString(PpStrings.IODisplayName), ResourceHelper.GetString(PpStrings.ImageFileDescr)));
        }

        /// <summary>
        /// Adds default object include property
        /// </summary>
        /// <param name="includeObjects">Default include objects behavior</param>
        public void AddDefaultIncludeObjectsProperty(FileEmbeddingType includeObjects)
        {
            // The value is stored as the enum type given in the definition, so the property editor
            // can show its members.
            this[Strings.StringsArray[383]] = includeObjects;
            var includeObjectsProp = Properties.Add(new PropertyDefinition(Strings.StringsArray[383], ResourceHelper.GetString(PpStrings.IncludeObjectsDescription), typeof(FileEmbeddingType), ResourceHelper.GetString(PpStrings.FilesDisplayName), ResourceHelper.GetString(PpStrings.ObjectFilesDescr)));
        }

        /// <summary>
        /// Adds default texture include property
        /// </summary>
        /// <param name="includeTextures">Default include textures behavior</param>
        public void AddDefaultIncludeTexturesProperty(FileEmbeddingType includeTextures)
        {
            this[Strings.StringsArray[384]] = includeTextures;
            var includeTexProp = Properties.Add(new PropertyDefinition(Strings.StringsArray[384], ResourceHelper.GetString(PpStrings.IncludeTexturesDescription), typeof(FileEmbeddingType), ResourceHelper.GetString(PpStrings.FilesDisplayName), ResourceHelper.GetString(PpStrings.ObjectTexturesDescr)));
        }

        public object this[string key]
        {
            get
            {
                // A key that was never set gives null, because Hashtable returns null for missing
                // keys.
                return _data[key];
            }
            set
            {
                _data[key] = value;
            }
        }

        /// <summary>
        /// Raised when value of some property is required.
        /// </summary>
        public override void OnGetValue(PropertyDefinitionEventArgs e)
        {
            // The value is filled in before the base handler runs, so the base sees the stored
            // value.
            e.Value = _data[e.Property.Key];
            base.OnGetValue(e);
        }

        /// <summary>
        /// Raised when value of some property set.
        /// </summary>
        public override void OnSetValue(PropertyDefinitionEventArgs e)
        {
            // The value is stored before the base handler runs, so the new value is already in
            // place for it.
            _data[e.Property.Key] = e.Value;
            base.OnSetValue(e);
        }
    }
}
