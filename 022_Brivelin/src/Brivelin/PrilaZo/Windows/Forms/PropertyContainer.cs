/*
 * Exposes the definitions in m_Properties to component-model consumers by implementing
 * ICustomTypeDescriptor on the container itself. Each GetProperties call builds a fresh descriptor
 * for every definition and hands it this container, so definitions added to or removed from
 * Properties show up the next time properties are queried. Everything other than properties and
 * the default property falls back to the standard TypeDescriptor lookup for this object. The true
 * argument in those lookups keeps them from calling back into this custom descriptor and
 * recursing.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing.Design;

namespace Brivelin.PrilaZo.Windows.Forms
{
    /// <summary>
    /// A set of property definitions shown as properties (for example in a PropertyGrid): the
    /// values are read and written through OnGetValue and OnSetValue, which raise GetValue and
    /// SetValue.
    /// </summary>
    public class PropertyContainer : ICustomTypeDescriptor
    {
        /// <summary>
        /// Readonly: the same collection instance lives as long as the container, so a reference
        /// taken from Properties keeps seeing later changes.
        /// </summary>
        private readonly PropertyDefinitionCollection m_Properties = new PropertyDefinitionCollection();

        public PropertyContainer()
        {
        }

        public PropertyDefinitionCollection Properties
        {
            get { return m_Properties; }
        }

        /// <summary>
        /// With no handler attached, OnGetValue leaves e as it came in and OnSetValue has no
        /// effect.
        /// </summary>
        public event PropertyDefinitionEventHandler GetValue;
        public event PropertyDefinitionEventHandler SetValue;

        /// <summary>
        /// Virtual, so a subclass can answer reads and writes itself. The base version only
        /// forwards e to the GetValue handlers, if any are attached.
        /// </summary>
        public virtual void OnGetValue(PropertyDefinitionEventArgs e)
        {
            if (GetValue != null)
                GetValue(this, e);
        }

        public virtual void OnSetValue(PropertyDefinitionEventArgs e)
        {
            if (SetValue != null)
                SetValue(this, e);
        }

        #region ICustomTypeDescriptor

        AttributeCollection ICustomTypeDescriptor.GetAttributes() { return TypeDescriptor.GetAttributes(this, true); }
        string ICustomTypeDescriptor.GetClassName() { return TypeDescriptor.GetClassName(this, true); }
        string ICustomTypeDescriptor.GetComponentName() { return TypeDescriptor.GetComponentName(this, true); }
        TypeConverter ICustomTypeDescriptor.GetConverter() { return TypeDescriptor.GetConverter(this, true); }
        EventDescriptor ICustomTypeDescriptor.GetDefaultEvent() { return TypeDescriptor.GetDefaultEvent(this, true); }
        /// <summary>
        /// Null means no property is preselected as the default.
        /// </summary>
        PropertyDescriptor ICustomTypeDescriptor.GetDefaultProperty() { return null; }
        object ICustomTypeDescriptor.GetEditor(Type editorBaseType) { return TypeDescriptor.GetEditor(this, editorBaseType, true); }
        EventDescriptorCollection ICustomTypeDescriptor.GetEvents() { return TypeDescriptor.GetEvents(this, true); }
        EventDescriptorCollection ICustomTypeDescriptor.GetEvents(Attribute[] attributes) { return TypeDescriptor.GetEvents(this, attributes, true); }
        /// <summary>
        /// Every descriptor's owner is this container, the object whose values are read and edited.
        /// </summary>
        object ICustomTypeDescriptor.GetPropertyOwner(PropertyDescriptor pd) { return this; }

        /// <summary>
        /// The parameterless form is the attribute overload called with an empty filter.
        /// </summary>
        PropertyDescriptorCollection ICustomTypeDescriptor.GetProperties()
        {
            return ((ICustomTypeDescriptor)this).GetProperties(new Attribute[0]);
        }

        /// <summary>
        /// One descriptor per definition, carrying its category, description, default value,
        /// editor and type converter as attributes.
        /// </summary>
        PropertyDescriptorCollection ICustomTypeDescriptor.GetProperties(Attribute[] attributes)
        {
            // Descriptors are added in collection order, which is the order consumers receive
            // them.
            ArrayList props = new ArrayList();
            foreach (PropertyDefinition property in m_Properties)
            {
                ArrayList attrs = new ArrayList();
                // Each attribute is added only when its field is set. For example, a definition
                // with a Category and nothing else gets a single CategoryAttribute.
                if (property.Category != null)
                    attrs.Add(new CategoryAttribute(property.Category));
                if (property.Description != null)
                    attrs.Add(new DescriptionAttribute(property.Description));
                if (property.DefaultValue != null)
                    attrs.Add(new DefaultValueAttribute(property.DefaultValue));
                // The editor is given by type name and is resolved later against the UITypeEditor
                // base type.
                if (property.EditorTypeName != null)
                    attrs.Add(new EditorAttribute(property.EditorTypeName, typeof(UITypeEditor)));
                if (property.ConverterTypeName != null)
                    attrs.Add(new TypeConverterAttribute(property.ConverterTypeName));
                // Caller-supplied attributes are appended after the ones built from the fields
                // above.
                if (property.Attributes != null)
                    attrs.AddRange(property.Attributes);

                Attribute[] attrArray = (Attribute[])attrs.ToArray(typeof(Attribute));
                props.Add(new PropertyDefinitionDescriptor(property, this, property.Name, attrArray));
            }

            // An empty Properties yields an empty collection, not null.
            PropertyDescriptor[] propArray = (PropertyDescriptor[])props.ToArray(typeof(PropertyDescriptor));
            return new PropertyDescriptorCollection(propArray);
        }

        #endregion
    }
}
