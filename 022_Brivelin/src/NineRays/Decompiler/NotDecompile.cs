/*
 * Marker attribute with no data, allowed only on assemblies.
 */
using System;

namespace NineRays.Decompiler
{
    [AttributeUsage(AttributeTargets.Assembly)]
    public class NotDecompile : Attribute
    {
        public NotDecompile()
        {
        }
    }
}
