/*
 * Describes one property by key, display name, type name, category, description, default value,
 * and editor and converter type names, for use by PropertyDefinitionDescriptor. The constructors
 * take each type either as a name string or as a Type, turn every Type argument into its
 * assembly-qualified name, and all end in the six-argument string constructor, so types are stored
 * only as strings. Each value stays editable afterwards through its property, and none of them is
 * checked.
 */
using System;

namespace Brivelin.PrilaZo.Windows.Forms
{
    public class PropertyDefinition
    {

        #region Constructors

        /// <summary>
        /// Category, description and default value start as null.
        /// </summary>
        public PropertyDefinition(string key, string name, string type) : this(key, name, type, null, null, null) {}
        /// <summary>
        /// type.AssemblyQualifiedName is read at once, so a null Type throws NullReferenceException
        /// before any field is set.
        /// </summary>
        public PropertyDefinition(string key, string name, Type type) : this(key, name, type.AssemblyQualifiedName, null, null, null) {}

        public PropertyDefinition(string key, string name, string type, string category) : this(key, name, type, category, null, null) {}
        public PropertyDefinition(string key, string name, Type type, string category) : this(key, name, type.AssemblyQualifiedName, category, null, null) {}

        public PropertyDefinition(string key, string name, string type, string category, string description) : this(key, name, type, category, description, null) {}
        public PropertyDefinition(string key, string name, Type type, string category, string description) : this(key, name, type.AssemblyQualifiedName, category, description, null) {}

        /// <summary>
        /// The only constructor that assigns fields, and every other overload ends here; Attributes
        /// starts null, and the editor and converter names stay null unless an eight-argument form
        /// sets them.
        /// </summary>
        public PropertyDefinition(string key, string name, string type, string category, string description, object defaultValue) 
        { 
            m_Key           = key;
            m_Name          = name;
            m_TypeName      = type;
            m_Category      = category;
            m_Description   = description;
            m_DefaultValue  = defaultValue;
            m_Attributes    = null;
        }
        public PropertyDefinition(string key, string name, Type type, string category, string description, object defaultValue) : this(key, name, type.AssemblyQualifiedName, category, description, defaultValue) {}


        /// <summary>
        /// Runs the six-argument form first, then stores the editor and converter names, either of
        /// which may be null.
        /// </summary>
        public PropertyDefinition(string key, string name, string type, string category, string description, object defaultValue, string editor, string typeConverter) : this(key, name, type, category, description, defaultValue)
        {
            m_Editor        = editor;
            m_TypeConverter = typeConverter;
        }
        public PropertyDefinition(string key, string name, Type type, string category, string description, object defaultValue, string editor, string typeConverter) : this(key, name, type.AssemblyQualifiedName, category, description, defaultValue, editor, typeConverter) {}

        /// <summary>
        /// Storing the assembly-qualified name instead of the short type name lets Type.GetType
        /// resolve types from other assemblies.
        /// </summary>
        public PropertyDefinition(string key, string name, string type, string category, string description, object defaultValue, Type editor, string typeConverter) : this(key, name, type, category, description, defaultValue, editor.AssemblyQualifiedName, typeConverter) {}
        public PropertyDefinition(string key, string name, Type type, string category, string description, object defaultValue, Type editor, string typeConverter) : this(key, name, type.AssemblyQualifiedName, category, description, defaultValue, editor.AssemblyQualifiedName, typeConverter) {}

        public PropertyDefinition(string key, string name, string type, string category, string description, object defaultValue, string editor, Type typeConverter) : this(key, name, type, category, description, defaultValue, editor, typeConverter.AssemblyQualifiedName) {}
        public PropertyDefinition(string key, string name, Type type, string category, string description, object defaultValue, string editor, Type typeConverter) : this(key, name, type.AssemblyQualifiedName, category, description, defaultValue, editor, typeConverter.AssemblyQualifiedName) {}

        public PropertyDefinition(string key, string name, string type, string category, string description, object defaultValue, Type editor, Type typeConverter) : this(key, name, type, category, description, defaultValue, editor.AssemblyQualifiedName, typeConverter.AssemblyQualifiedName) {}
        public PropertyDefinition(string key, string name, Type type, string category, string description, object defaultValue, Type editor, Type typeConverter) : this(key, name, type.AssemblyQualifiedName, category, description, defaultValue, editor.AssemblyQualifiedName, typeConverter.AssemblyQualifiedName) {}

        #endregion //Constructors



        #region Properties

        /// <summary>
        /// Starts null, and no code in this class fills it.
        /// </summary>
        public System.Attribute[] Attributes    { get { return m_Attributes; } set{ m_Attributes = value;} }
        public string Category                  { get { return m_Category; } set{ m_Category = value;} }
        /// <summary>
        /// The converter and editor are held as names only; resolving them is left to whoever reads
        /// them.
        /// </summary>
        public string ConverterTypeName         { get { return m_TypeConverter; } set{ m_TypeConverter = value;} }
        /// <summary>
        /// PropertyDefinitionDescriptor compares against and resets to this value; null there means
        /// reset is never offered.
        /// </summary>
        public object DefaultValue              { get { return m_DefaultValue; } set{ m_DefaultValue = value;} }
        public string Description               { get { return m_Description; } set{ m_Description = value;} }
        public string EditorTypeName            { get { return m_Editor; } set{ m_Editor = value;} }
        public string Key                       { get { return m_Key; } set{ m_Key = value;} }
        public string Name                      { get { return m_Name; } set{ m_Name = value;} }
        /// <summary>
        /// PropertyDefinitionDescriptor passes this to Type.GetType, so it must be a name that
        /// method can resolve.
        /// </summary>
        public string TypeName                  { get { return m_TypeName; } set{ m_TypeName = value;} }

        #endregion //Properties



        #region MemberVariables

        private System.Attribute[]  m_Attributes;
        private string              m_Category;
        private string              m_Description;
        private object              m_DefaultValue;
        private string              m_Editor;
        private string              m_TypeConverter;
        private string              m_Key;
        private string              m_Name;
        private string              m_TypeName;

        #endregion //MemberVariables

    } // class PropertyDefinition

} // namespace Brivelin.CyUtil.Windows.Forms
