/*
 * Marker attribute with no data, and without AttributeUsage, so any target.
 */
using System;

namespace NineRays.Obfuscator
{
    public class ObfuscateAttribute : Attribute
    {
        public ObfuscateAttribute( )
        {
        }
    }
}
