/*
 * Marks a property as assignable, holding a resource key and an AssignablePropertyType, plus an
 * optional options-control type. Description turns the key into display text by calling a public
 * method named GetString on the provider type through reflection. If that call cannot be made or
 * fails, it falls back to the raw key.
 */
namespace Brivelin.PrilaZo.Attributes {
    using System;
    using System.Reflection;
    
    
    /// <summary>
    /// Only one instance is allowed per property, and derived classes that override the property do
    /// not inherit it.
    /// </summary>
    [System.AttributeUsage(System.AttributeTargets.Property, AllowMultiple=false, Inherited=false)]
    public class AssignablePropertyAttribute : Attribute {
        
        /// <summary>
        /// Looked up once, in the constructor. It stays null when no provider type is given or the
        /// type has no public GetString, and Description then returns the raw key.
        /// </summary>
        private readonly MethodInfo getStringMethod;
        
        private readonly string resourceID;
        
        private readonly AssignablePropertyType propertyType;
        
        private Type optionsControlType;
        
        /// <summary>
        /// Type.GetMethod by name throws AmbiguousMatchException if the provider type declares more
        /// than one public GetString overload.
        /// </summary>
        public AssignablePropertyAttribute(Type resourceProviderType, string resourceID, AssignablePropertyType propertyType) {
            if ((resourceProviderType != null)) {
                this.getStringMethod = resourceProviderType.GetMethod("GetString");
            }
            this.resourceID = resourceID;
            this.propertyType = propertyType;
        }
        
        /// <summary>
        /// Defaults the property type to AssignablePropertyType.Simple.
        /// </summary>
        public AssignablePropertyAttribute(Type resourceProviderType, string resourceID) :
                this(resourceProviderType, resourceID, AssignablePropertyType.Simple) {
        }
        
        public string Description {
            get {
                if ((this.getStringMethod != null)) {
                    string result;
                    try {
                        // The method is invoked with a null target, so only a static GetString
                        // works. An instance method raises TargetException, which is caught below
                        // and yields the key. A return value that is not a string becomes null
                        // through the as-cast.
                        result = (getStringMethod.Invoke(null, new object[] {
                                    this.resourceID}) as string);
                    }
                    catch (Exception ex) when (ex is SystemException || ex is TargetInvocationException || ex is TargetException) {
                        Logging.Log(this, "Error resolving resource string. ", ex.Message, LoggingType.ExceptionCaught);
                        result = resourceID;
                    }
                    return result;
                }
                return resourceID;
            }
        }
        
        public AssignablePropertyType PropertyType {
            get {
                return this.propertyType;
            }
        }
        
        /// <summary>
        /// Has no constructor parameter, so it is set as a named argument where the attribute is
        /// applied.
        /// </summary>
        public Type OptionsControlType {
            get {
                return this.optionsControlType;
            }
            set {
                this.optionsControlType = value;
            }
        }
    }
}
