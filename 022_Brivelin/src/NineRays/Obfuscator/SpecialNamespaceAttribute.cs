/*
 * Holds one name string, read through Name. It is allowed once on each class, struct, enum,
 * interface or delegate, and nowhere else.
 */
using System;

namespace NineRays.Obfuscator
{
	[AttributeUsage(AttributeTargets.Class | AttributeTargets.Struct | AttributeTargets.Enum | 
		AttributeTargets.Interface | AttributeTargets.Delegate)]
	public class SpecialNamespaceAttribute : Attribute
	{
		string name;
		public SpecialNamespaceAttribute(string Name)
		{
			this.name = Name;
		}

		public string Name
		{
			get { return this.name; }
		}
	}

}
