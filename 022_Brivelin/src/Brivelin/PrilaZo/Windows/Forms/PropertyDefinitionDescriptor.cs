/*
 * Presents a PropertyDefinition to System.ComponentModel as a PropertyDescriptor whose value lives
 * in a PropertyContainer instead of on the component. Reads and writes build a
 * PropertyDefinitionEventArgs and hand it to the container's OnGetValue or OnSetValue, so the
 * component argument is never used. The definition's TypeName and DefaultValue drive the type,
 * reset and serialization answers.
 */
using System;
using System.ComponentModel;

namespace Brivelin.PrilaZo.Windows.Forms
{
    /// <summary>
    /// Summary description for PropertyDefinitionDescriptor.
    /// </summary>
    public class PropertyDefinitionDescriptor : PropertyDescriptor
    {
        public PropertyDefinitionDescriptor(PropertyDefinition item, PropertyContainer container, string name, Attribute[] attribs) : base(name, attribs)
        {
            m_Container = container;
            m_Item = item;
        }

        public PropertyContainer Container { get { return m_Container; } }

        public PropertyDefinition Item { get { return m_Item; } }

        public override Type ComponentType
        {
            get
            {
                // Reports the definition's own class as the component type, not the object being
                // edited.
                return m_Item.GetType();
            }
        }

        public override bool IsReadOnly
        {
            get
            {
                // True only when ReadOnlyAttribute.Yes is among the attributes passed to the
                // constructor.
                return this.Attributes.Matches( System.ComponentModel.ReadOnlyAttribute.Yes );
            }
        }

        public override Type PropertyType
        {
            get
            {
                // Type.GetType returns null when the name cannot be resolved, for example a short
                // name of a type from another assembly.
                return Type.GetType(m_Item.TypeName);
            }
        }

        public override bool CanResetValue(object component)
        {
            // With no default there is nothing to reset to; otherwise reset is offered only while
            // the current value differs, so default 10 and value 12 give true.
            if( m_Item.DefaultValue == null )
                return false;
            return !object.Equals(this.GetValue(component), m_Item.DefaultValue);
        }

        public override object GetValue(object component)
        {
            // The result is args.Value as OnGetValue leaves it, starting from null.
            PropertyDefinitionEventArgs args = new PropertyDefinitionEventArgs(m_Item, null);
            m_Container.OnGetValue(args);
            return args.Value;
        }

        public override void ResetValue(object component)
        {
            SetValue(component, m_Item.DefaultValue);
        }

        public override void SetValue(object component, object value)
        {
            PropertyDefinitionEventArgs args = new PropertyDefinitionEventArgs(m_Item, value);
            m_Container.OnSetValue( args );
        }

        public override bool ShouldSerializeValue(object component)
        {
            object value = GetValue(component);
            // With no default, a null value is not serialized and any other value is; with a
            // default, only a value that differs from it is serialized.
            if( m_Item.DefaultValue == null )
            {
                if( value == null )
                    return false;
            }
            return !object.Equals(value, m_Item.DefaultValue);
        }

        // member variables
        private PropertyDefinition	m_Item;
        private PropertyContainer	m_Container;
    }
}
