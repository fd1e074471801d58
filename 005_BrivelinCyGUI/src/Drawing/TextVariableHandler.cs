using Brivelin.CyMath;
using Brivelin.PrilaZo;

namespace Brivelin.CyGUI.Drawing
{
	/// <summary>
	/// Base class used to parse and replace variables in a string.
	/// </summary>
	public abstract class TextVariable {
		/// <summary>
		/// Constructs a TextVariable with the specified values.
		/// </summary>
		/// <param name="key">The string used to key the variable.</param>
		/// <param name="name">The localized name used to describe a variable.</param>
		public TextVariable( string key, string name ) {
			this.internalKey = key;
			this.localizedName = name;
		}

		/// <summary>
		/// Retrieves the internal key used to identify the variable.
		/// </summary>
		public string Key {
			get {
				return this.internalKey;
			}
		}

		/// <summary>
		/// Retrieves the localized name to describe the variable.
		/// </summary>
		public string Name {
			get {
				return this.localizedName;
			}
		}

		/// <summary>
		/// Called to retrieve the value for this TextVariable.
		/// </summary>
		/// <returns>By default, returns the Key passed in the constructor.</returns>
		public virtual string GetValue( TextVariableArgs args ) {
			// Subclasses override this; the base returns the key itself, so an unhandled variable
			// stays as written.
			return this.internalKey;
		}

		//----------------------------------
		//  Member Fields
		//----------------------------------
		/// <summary>
		/// Specifies the internal key.
		/// </summary>
		protected string internalKey;
		/// <summary>
		/// The localized name.
		/// </summary>
		protected string localizedName;
	}

	/// <summary>
	/// Base class for text variable arguments.
	/// </summary>
	public abstract class TextVariableArgs {
		/// <summary>
		/// Default constructor.
		/// </summary>
		public TextVariableArgs() {
		}
	}
}
