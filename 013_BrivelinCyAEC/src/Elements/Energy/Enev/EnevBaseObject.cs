using Brivelin.PrilaZo;

namespace Brivelin.CyAEC.Elements.Energy.Enev
{
    /// <summary>
    /// Base of the ENEV data objects
    /// </summary>
    public class EnevBaseObject : ICopyable<EnevBaseObject>
    {
        /// <summary>
        /// Constructs a new EnevBaseObject
        /// </summary>
        public EnevBaseObject()
        {
        }

        /// <summary>
        /// Constructs a copy of the given object
        /// </summary>
        /// <param name="src">the object to copy</param>
        public EnevBaseObject(EnevBaseObject src)
        {
            // CopyValuesTo is virtual, so a derived override runs here before the derived
            // constructor body.
            src.CopyValuesTo(this);
        }

        /// <summary>
        /// Takes over the values of the given object
        /// </summary>
        /// <param name="source">the object to copy from</param>
        public void CopyValuesFrom(EnevBaseObject source)
        {
            // The copy direction is reversed, so subclasses only need to override CopyValuesTo. A
            // null source throws NullReferenceException.
            source.CopyValuesTo(this);
        }

        /// <summary>
        /// Sets the values of this to another instance
        /// </summary>
        /// <param name="des">the instance to set the values</param>
        public virtual void CopyValuesTo(EnevBaseObject des)
        {
        }

        /// <summary>
        /// Clone
        /// </summary>
        public virtual object Clone()
        {
            // Subclasses that do not override this get a base EnevBaseObject, not an instance of
            // their own type.
            return new EnevBaseObject(this);
        }
    }
}
