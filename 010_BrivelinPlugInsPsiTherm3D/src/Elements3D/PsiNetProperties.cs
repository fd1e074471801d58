using System;
using System.Runtime.Serialization;
using Brivelin.CyAEC.Elements;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D
{
    /// <summary>
    /// Summary description for PsiNetProperties.
    /// </summary>
    [Serializable]
    public class PsiNetProperties : AECProperties, ICloneable, ISerializable, ICyDialogPageProvider, ICyDialogDefaultsProvider
    {
        #region constructor and destructor

        /// <summary>
        /// Instantiate a default object
        /// </summary>
        public PsiNetProperties(Type baseObjectType, int subType)
            : base(baseObjectType, subType)
        {
        }

        /// <summary>
        /// Copy constructor
        /// </summary>
        public PsiNetProperties(PsiNetProperties source)
            : base(source)
        {
            // Copy the properties from the source to the destination
            source.CopyTo(this);
        }

        /// <summary>
        /// Deserialization constructor
        /// </summary>
        protected PsiNetProperties(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        #endregion

        /// <summary>
        /// Called when the object is to be serialized
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

        /// <summary>
        /// Return an exact copy of this instance.
        /// </summary>
        public override Object Clone()
        {
            // The copy goes through the copy constructor, so base values are included. The class
            // has no fields of its own.
            return new PsiNetProperties(this);
        }

        /// <summary>
        /// Copies the values of the current object
        /// to the specified destination
        /// </summary>
        /// <param name="destination">The destination to be copied to</param>
        private void CopyTo(PsiNetProperties destination)
        {
         
        }


        /// <summary>
        /// Copies the properties from the specified source
        /// to the specified destination
        /// </summary>
        private static void Copy(PsiNetProperties source, PsiNetProperties destination)
        {
         
        }

        /// <summary>
        /// Copies this instance to the specified destination
        /// </summary>
        public override void CopyValuesTo(CyDialogData destination)
        {
            // A null destination throws. Copying onto itself does nothing.
            if (destination == null)
                throw new BaseArgumentNullException(ids.destination);

            if (destination == this)
                return;

            // Only a PsiNetProperties destination is accepted. Any other type throws.
            PsiNetProperties dest = destination as PsiNetProperties;
            if (dest == null)
                throw new BaseArgumentException(
                    IDS.CopyPropertiesFail, ids.destination);

            // Copy values for the base properties            
            base.CopyValuesTo(destination);

            // Copy particle values
            CopyTo(dest);
        }


        /// <summary>
        /// The element has finished reconstructing the references
        /// </summary>
        public override void OnReconstructReferences()
        {
            // Failures while reconstructing references are logged at silent debug level and do not
            // propagate.
            try
            {
                base.OnReconstructReferences();
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.SILENT_DEBUG);
            }
        }

        /// <summary>
        /// Adds the dialog pages necessary to edit the current object 
        /// to the PageDialog
        /// </summary>
        /// <param name="args">Additional arguments</param>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            // The adding and added events share the same arguments. No pages of its own are added,
            // so listeners supply them.
            var eventArgs = new AddDialogPagesEventArgs(args);
            FireAddingDialogPages(eventArgs);

            FireAddedDialogPages(eventArgs);

            return true;
        }

        #region ICyDialogDefaultsProvider Members

        /// <summary>
        /// Returns true only when a config category is present. No values are read.
        /// </summary>
        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            try
            {
                bool retval = false;

                // We can't do anything useful without a config category.
                if (eventArgs.ConfigCategory != null)
                    retval = true;

                return retval;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.SILENT_DEBUG);
                return false;
            }
        }

        /// <summary>
        /// Always returns false. Nothing is written.
        /// </summary>
        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            try
            {
                CyConfigCategory c = eventArgs.ConfigCategory;

                return false;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.SILENT_DEBUG);
                return false;
            }
        }

        #endregion
    }
}
