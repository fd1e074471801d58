#region Using directives
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Windows.Forms;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo.Attributes;
#endregion

namespace Brivelin.CyCore.Editing.AssignProperties
{
    /// <summary>
    /// An info on an assignable property consisting of the
    /// property info, a reference to the parent, children and
    /// a checked/unchecked flag.
    /// </summary>
    public class AssignablePropertyInfo : ICloneable
    {
        #region Private constructors

        /// <summary>
        /// Used only by CopyValues, to build child copies whose fields are all set there.
        /// </summary>
        private AssignablePropertyInfo()
        {
        }

        #endregion

        #region Constructors

        /// <summary>
        /// A normal constructor. The parent can be null. The property info,
        /// the localized description and the assignable property type are
        /// extracted from the arguments. Checked is set to true.
        /// </summary>
        public AssignablePropertyInfo(AssignablePropertyInfo parent, PropertyInfo propertyInfo, string localizedDescription, AssignablePropertyType propertyType)
        {
            _parent = parent;
            _children = new List<AssignablePropertyInfo>();
            // Every new info starts out chosen.
            _checked = true;

            _propertyInfo = propertyInfo;
            _localizedDescription = localizedDescription;
            _propertyType = propertyType;

            _fellowObject = null;
            // An index of -1 marks an info that refers to a property rather than a fellow object.
            _fellowObjectIndex = -1;

            _optionsControl = null;
        }

        /// <summary>
        /// A normal constructor for a dialog fellow object. The parent can be null. The property info,
        /// the localized description and the assignable property type are
        /// extracted from the arguments. Checked is set to true.
        /// </summary>
        public AssignablePropertyInfo(AssignablePropertyInfo parent, ICyDialogFellowObject fellowObject, int fellowObjectIndex, AssignablePropertyType propertyType)
        {
            _parent = parent;
            _children = new List<AssignablePropertyInfo>();
            _checked = true;

            _propertyInfo = null;
            _propertyType = propertyType;

            _fellowObject = fellowObject as BaseObject;
            _fellowObjectIndex = fellowObjectIndex;
            // The description is taken from the fellow's dialog title. If the argument is not a
            // BaseObject, both the object and the description stay null.
            if(_fellowObject != null)
                _localizedDescription = _fellowObject.DialogTitle;

            _optionsControl = null;
        }


        /// <summary>
        /// Copy constructor (for cloning), children are cloned as well.
        /// </summary>
        public AssignablePropertyInfo(AssignablePropertyInfo source)
        {
            // The clone shares the source's parent, but its children are new instances parented to
            // the clone.
            _parent = source._parent;
            CopyValues(source);
        }

        /// <summary>
        /// Clones this instance.
        /// </summary>
        public object Clone()
        {
            return new AssignablePropertyInfo(this);
        }

        #endregion

        #region Public properties

        /// <summary>
        /// The parent info.
        /// </summary>
        public AssignablePropertyInfo Parent
        {
            get { return _parent; }
        }

        /// <summary>
        /// The children info.
        /// </summary>
        public List<AssignablePropertyInfo> Children
        {
            get { return _children; }
        }

        /// <summary>
        /// Indicates wheter this assignable property should be checked.
        /// </summary>
        public bool Chosen
        {
            get { return _checked; }
            set { _checked = value; }
        }

        /// <summary>
        /// The property info to which this info instance refers.
        /// </summary>
        public PropertyInfo PropertyInfo
        {
            get { return _propertyInfo; }
        }

        /// <summary>
        /// The localized description of the property to which this
        /// info instance refers.
        /// </summary>
        public string Description
        {
            get { return _localizedDescription; }
        }

        /// <summary>
        /// The property type of the property to which this
        /// info instance refers.
        /// </summary>
        public AssignablePropertyType PropertyType
        {
            get { return _propertyType; }
        }

        /// <summary>
        /// Filled if this info instance refers to a dialog fellow object.
        /// </summary>
        public BaseObject FellowObject
        {
            get { return _fellowObject; }
        }

        /// <summary>
        /// The index of a dialog fellow object used for identification if multiple
        /// of a same FellowObject type are present.
        /// </summary>
        public int FellowObjectIndex
        {
            get { return _fellowObjectIndex; }
        }

        /// <summary>
        /// A possible control with options for the value of the property.
        /// </summary>
        public UserControl OptionsControl
        {
            get { return _optionsControl; }
            set { _optionsControl = value; }
        }
        
        #endregion

        #region Private helper methods

        /// <summary>
        /// Copies the whole subtree recursively. Each child copy gets the new node as its parent,
        /// so a copied tree never points back into the source tree.
        /// </summary>
        private void CopyValues(AssignablePropertyInfo source)
        {
            _checked = source._checked;
            _propertyInfo = source._propertyInfo;
            _localizedDescription = source._localizedDescription;
            _propertyType = source._propertyType;

            // Copy children.
            _children = new List<AssignablePropertyInfo>(source._children.Count);
            foreach(AssignablePropertyInfo child in source._children)
            {
                // The private constructor skips the normal defaults; CopyValues sets every field
                // afterwards.
                AssignablePropertyInfo newChild = new AssignablePropertyInfo();
                newChild._parent = this;
                newChild.CopyValues(child);
                _children.Add(newChild);
            }

            // The fellow object and the options control are shared by reference between the source
            // and the copy, not duplicated.
            _fellowObject = source._fellowObject;
            _fellowObjectIndex = source._fellowObjectIndex;
            _optionsControl = source._optionsControl;
        }

        #endregion

        #region Private fields

        private AssignablePropertyInfo _parent;
        private List<AssignablePropertyInfo> _children;

        private bool _checked;

        private PropertyInfo _propertyInfo;
        private string _localizedDescription;
        private AssignablePropertyType _propertyType;

        private BaseObject _fellowObject;
        private int _fellowObjectIndex;
        private UserControl _optionsControl;

        #endregion
    }
}
