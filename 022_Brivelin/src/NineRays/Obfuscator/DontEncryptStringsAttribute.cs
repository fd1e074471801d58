/*
 * Marker attribute carrying no data, usable only on constructors and methods.
 */
using System;

namespace NineRays.Obfuscator
{
    [AttributeUsage(AttributeTargets.Constructor | AttributeTargets.Method)]
    public class DontEncryptStringsAttribute : Attribute
    {
        public DontEncryptStringsAttribute() { }
    }
}
