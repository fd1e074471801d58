/*
 * Pairs a PropertyDefinition with a value for one get or set through a PropertyContainer; the
 * value stays writable so that a get handler can supply it, while the definition is fixed at
 * construction.
 */
using System;

namespace Brivelin.PrilaZo.Windows.Forms
{
    /// <summary>
    /// Summary description for PropertyDefinitionEventArgs.
    /// </summary>
    public class PropertyDefinitionEventArgs : EventArgs
    {
        public PropertyDefinitionEventArgs( PropertyDefinition property, object val ) 
        { 
            m_Prop = property;
            m_Value = val;
        }

        public PropertyDefinition Property { get { return m_Prop; } }

        public object Value
        {
            get { return m_Value; }
            set { m_Value = value; }
        }

        private PropertyDefinition		m_Prop;
        private object					m_Value;
    }
}
