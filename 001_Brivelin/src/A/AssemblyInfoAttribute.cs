/*
 * Declares an attribute type whose constructor takes a single string.
 */
using System;

namespace A
{
	class AssemblyInfoAttribute : System.Attribute
	{
		public AssemblyInfoAttribute(string str)
		{
		}
	}
}
