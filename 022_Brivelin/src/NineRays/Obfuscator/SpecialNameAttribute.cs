/*
 * Stores the constructor's name string for Name. It has no AttributeUsage, so it fits any target.
 */
using System;

namespace NineRays.Obfuscator
{
    public class SpecialNameAttribute : Attribute
    {
        string name;
        public SpecialNameAttribute(string Name)
        {
            this.name = Name;
        }

        public string Name
        {
            get { return this.name; }
        }
    }
}
