/*
 * Attribute for any target, usable repeatedly, that discards its string.
 */
using System;

namespace A
{
  [AttributeUsage(AttributeTargets.All, Inherited=false, AllowMultiple=true)]
  class AssemblyInfoAttribute : Attribute
  {
    public AssemblyInfoAttribute(string str)
    {
    }
  }

}
