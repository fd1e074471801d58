namespace A{
	using System.Reflection;
	using System.Resources;
	using System.CodeDom.Compiler;
	using System.Globalization;
	using System.ComponentModel;
	using System.Diagnostics;
	using System.Runtime.CompilerServices;

	/// <summary>
	///   Eine stark typisierte Ressourcenklasse zum Nachschlagen lokalisierter Zeichenfolgen usw.
	/// </summary>
	// Diese Klasse wurde über eine Klasse wie ResGen oder Visual Studio automatisch generiert.
	// Um einen Member hinzuzufügen oder zu entfernen, bearbeiten Sie die ResX-Datei und führen Sie dann ResGen
	// mit der /str Option erneut aus, oder Sie erstellen Ihr VS-Projekt neu.
	[GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), DebuggerNonUserCodeAttribute(), CompilerGeneratedAttribute()] 
	internal class DN {

		private static System.Resources.ResourceManager resourceMan;

		private static System.Globalization.CultureInfo resourceCulture;

		internal DN() {
		}

		/// <summary>
		///   Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
		/// </summary>
		[EditorBrowsableAttribute(EditorBrowsableState.Advanced)]
		internal static System.Resources.ResourceManager ResourceManager {
			get {
				if (object.ReferenceEquals(resourceMan, null)) {
					System.Resources.ResourceManager temp = new System.Resources.ResourceManager("DortaRo.Resources.DN", typeof(DN).Assembly);
					resourceMan = temp;
				}
				return resourceMan;
			}
		}
		/// <summary>
		///   Überschreibt die CurrentUICulture Eigenschaft des aktuellen Threads für alle Ressource-Lookups
		///   die diese stark typisierte Ressourceklasse verwenden.
		/// </summary>
		[EditorBrowsableAttribute(EditorBrowsableState.Advanced)]
		internal static System.Globalization.CultureInfo Culture {
			get {
				return resourceCulture;
			}
			set {
				resourceCulture = value;
			}
		}
	}
}
