using System;

namespace Brivelin.CyAEC.Materials
{
    /// <summary>
    /// Arguments for events concerning a material
    /// </summary>
    public class AECMaterialEventArgs : EventArgs
    {
        /// <summary>
        /// Holds the object that raised the event; it may differ from the sender passed to the
        /// handler, which lets a forwarding control keep the original source.
        /// </summary>
        private object m_Sender;
        private AECMaterial m_AECMaterialObj;

        /// <summary>Constructor</summary>
        public AECMaterialEventArgs(object sender, AECMaterial aecMaterial)
        {
            // The sender is stored as given, and null is not rejected.
            this.Sender = sender;
            // The material is stored by reference, so handlers see later changes made to it.
            this.AECMaterialObj = aecMaterial;
        }

        /// <summary>
        /// Object that raised the event
        /// </summary>
        public object Sender
        {
            get
            {
                return this.m_Sender;
            }
            set
            {
                this.m_Sender = value;
            }
        }

        /// <summary>
        /// Material the event refers to
        /// </summary>
        public AECMaterial AECMaterialObj
        {
            get
            {
                return this.m_AECMaterialObj;
            }
            set
            {
                this.m_AECMaterialObj = value;
            }
        }
    }
}
