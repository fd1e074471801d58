#region Using directives

using System;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

using Brivelin.DalraVel.Internal;

#endregion

[assembly: AssemblyTitle("")]
[assembly: AssemblyDescription("")]
[assembly: AssemblyCompany("")]
[assembly: AssemblyProduct("")]
[assembly: AssemblyCopyright("Copyright 2010")]
[assembly: AssemblyTrademark("")]
[assembly: AssemblyCulture("")]

// This sets the default COMVisible value for types in this assembly.
//
// Components intended to be accessed via COM should set this property to true on
// the types that they wish to expose. You can control this on a type by type basis using
// the ComVisible attribute.

[assembly: ComVisible(false)]

// The assembly version has following format :
//
// Major.Minor.Build.Revision
//
// You can specify all values by yourself or you can default the Revision and Build Numbers
// by using the '*' as shown below:

[assembly: AssemblyVersion("8.0.7.0")]

namespace Brivelin.DalraVel.Internal
{
    #region Using directives

    using System;

    #endregion

    internal class AssemblyInfoAttribute : Attribute
    {
        #region Constructors and Destructors

        public AssemblyInfoAttribute(string str)
        {
        }

        #endregion
    }
}
