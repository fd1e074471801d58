using System;
using System.Reflection;

[assembly: AssemblyCopyright("Copyright © 2002-2016 Brivelin")]
[assembly: AssemblyTrademark("Brivelin™")]
[assembly: AssemblyCulture("")]		
[assembly: AssemblyCompany("Brivelin")]
[assembly: AssemblyProduct("CyAEC")]
[assembly: AssemblyVersion("8.0.7.0")]
[assembly: AssemblyFileVersion("8.0.7.0")]

namespace Brivelin.CyAEC.Metadata
{
	class AssemblyInfoAttribute: Attribute {
		/// <summary>
		/// The string argument is ignored and nothing is stored.
		/// </summary>
		public AssemblyInfoAttribute (string str) { }
	}
}
