/*
 * Holds the settings for one kind of base object, keyed by the object's Type and an integer
 * subtype, and plugs them into the dialog and configuration handling of CyDialogData.
 * GetObjectData writes the key and name under string-table keys, and the serialization constructor
 * reads them back under the same keys. After defaults are written, the instance passes its values
 * to the matching entry found through Application.BaseProps. Subclasses raise the two static
 * dialog-page events through the Fire methods.
 */
namespace Brivelin.CyCore
{
    using A;
    using Brivelin.CyCore.Collections;
    using Brivelin.CyGUI.Base;
    using Brivelin.PrilaZo.Configuration;
    using Brivelin.PrilaZo.Serialization;
    using System;
    using System.Runtime.Serialization;
    using System.Windows.Forms;

    [Serializable]
    public abstract class BaseProperties : CyDialogData
    {
        private bool disposed;
        protected string objectName = string.Empty;
        /// <summary>
        /// Together with subType, this forms the key that the BaseProperties searches match on.
        /// </summary>
        protected Type type;
        protected int subType;

        /// <summary>
        /// Subtypes of another version 006 reads: PropsGlobal is the type's own set, subtype 0.
        /// </summary>
        public enum ePropsType
        {
            PropsGlobal = 0
        }

        public BaseProperties(Type baseObjectType, int subType)
        {
            this.type = baseObjectType;
            this.subType = subType;
        }

        /// <summary>
        /// Copy constructor: the key and the name are copied here, and the base constructor handles
        /// the rest of the dialog data.
        /// </summary>
        public BaseProperties(BaseProperties source) : base(source)
        {
            this.type = source.type;
            this.subType = source.subType;
            this.objectName = source.objectName;
        }

        protected BaseProperties(SerializationInfo info, StreamingContext context) : base(info, context)
        {
            // These must be the same UA offsets that GetObjectData writes. If Type.GetType cannot
            // resolve the stored name, type becomes null.
            string qualifiedTypeName = (string) info.GetValue(UA.L(4998), typeof(string));
            this.type = Type.GetType(qualifiedTypeName);
            this.subType = (int) info.GetValue(UA.L(5007), typeof(int));
            this.objectName = (string) info.GetValue(UA.L(5022), typeof(string));
        }

        protected override void Dispose(bool disposing)
        {
            try
            {
                this.disposed = true;
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        /// <summary>
        /// The events are static, so handlers receive firings from every instance, with the firing
        /// instance passed as sender.
        /// </summary>
        protected void FireAddedDialogPages(AddDialogPagesEventArgs e)
        {
            if (AddedDialogPages != null)
            {
                AddedDialogPages(this, e);
            }
        }

        protected void FireAddingDialogPages(AddDialogPagesEventArgs e)
        {
            if (AddingDialogPages != null)
            {
                AddingDialogPages(this, e);
            }
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            // The type is stored as a descriptive string and rebuilt by name in the serialization
            // constructor.
            info.AddValue(UA.L(4998), Util.GetSmartTypeDescription(this.type));
            info.AddValue(UA.L(5007), this.subType);
            info.AddValue(UA.L(5022), this.objectName);
        }

        /// <summary>
        /// Here the parameter named type is the category kind, while this.type is the object type
        /// passed on together with subType.
        /// </summary>
        public override string GetCategoryName(CyConfigCategoryType type)
        {
            return Brivelin.PrilaZo.GlobalConfig.GetCategoryName(type, this.type, this.subType, this);
        }

        public virtual void OnDeserializationFinished()
        {
        }

        public virtual void OnReconstructReferences()
        {
        }

        protected override void OnWrittenDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            base.OnWrittenDefaults(eventArgs);
            // Finds the shared properties for the same object type and subtype, takes the entry of
            // this exact runtime class, and calls CopyValuesFrom(this) on it so the newly written
            // defaults reach it.
            BasePropertiesCollList list = Application.BaseProps.FindBasePropertiesList(this.type, this.subType);
            if (list != null)
            {
                BaseProperties typedObject = list.GetTypedObject(base.GetType());
                if (typedObject != null)
                {
                    typedObject.CopyValuesFrom(this);
                }
            }
        }

        public static event AddDialogPagesEventHandler AddingDialogPages;

        public static event AddDialogPagesEventHandler AddedDialogPages;

        public System.Type BaseObjectType
        {
            get
            {
                return this.type;
            }
        }

        public int BaseObjectSubType
        {
            get
            {
                return this.subType;
            }
        }

        public override string DialogTitle
        {
            get
            {
                string registeredBaseObjectName;
                // The name comes from the owning BaseObject when there is one, and otherwise from
                // the name registered for type. If neither gives a name, the base title is used.
                BaseObject parent = base.Parent as BaseObject;
                if (parent != null)
                {
                    registeredBaseObjectName = parent.GetTypeName(TypeNameCase.Standard);
                }
                else
                {
                    registeredBaseObjectName = Application.GetRegisteredBaseObjectName(this.type);
                }
                if (registeredBaseObjectName != null)
                {
                    return string.Format(ResourceHelper.GetString(UA.L(5043)), registeredBaseObjectName);
                }
                return base.DialogTitle;
            }
        }

        public virtual string ObjectName
        {
            get
            {
                return this.objectName;
            }
            set
            {
                // A null assignment is ignored and the previous name is kept.
                if (value != null)
                {
                    this.objectName = value;
                }
            }
        }

        public virtual string UniqueTypeDescription
        {
            get
            {
                // Includes the properties class name, so two properties classes for the same
                // object type and subtype still get different descriptions.
                return string.Format(UA.L(4967), this.type.FullName, CyConfig.DefaultTypeSubTypeSeparator, this.subType, base.GetType().FullName);
            }
        }
    }
}
