/*
 * Event argument that carries one untyped object; the constructor stores it, and the public setter
 * lets handlers replace it later.
 */
using System;

namespace Brivelin.PlugIns.PsiTherm.Elements.Tools
{
    public class ObjectEventArgs : EventArgs
    {
        #region Properties

        public object Arguments
        {
            get { return arguments; }
            set { arguments = value; }
        }
        object arguments;

        #endregion // Properties

        #region constructor and destructor

        /// <summary>
        /// Constructor
        /// </summary>
        public ObjectEventArgs(object arguments)
        {
            Arguments = arguments;
        }

        #endregion // constructor and destructor
    }
}
