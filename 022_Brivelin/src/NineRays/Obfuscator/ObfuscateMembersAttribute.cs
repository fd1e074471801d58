/*
 * Repeatable assembly attribute holding one pattern string. The constructor replaces the empty
 * initial value, so a null argument reaches Pattern.
 */
using System;

namespace NineRays.Obfuscator
{

	[AttributeUsage(AttributeTargets.Assembly, AllowMultiple = true)]
	public class ObfuscateMembersAttribute : Attribute
	{
		private string pattern = String.Empty;
		public ObfuscateMembersAttribute(string pattern)
		{
			this.pattern = pattern;
		}

		public string Pattern
		{
			get { return this.pattern; }
		}
	}
}
