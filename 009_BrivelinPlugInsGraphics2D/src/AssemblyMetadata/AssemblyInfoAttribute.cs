/*
 * Sets assembly-level descriptive and version attributes and defines AssemblyInfoAttribute, whose
 * constructor accepts a string and keeps nothing, so that attribute holds no readable value.
 */
using System;
using System.Reflection;
using AssemblyMetadata;

[assembly: AssemblyInfo("BuildingImage Plug-In")]
[assembly: AssemblyCompany("Brivelin GmbH")]
[assembly: AssemblyProduct("B+ 2D Plug-In")]
[assembly: AssemblyCopyright("© Brivelin GmbH, 2004 – 2013")]
[assembly: AssemblyTrademark("Brivelin is a registered brand of Brivelin GmbH")]
[assembly: AssemblyVersion("8.0.7.0")]

namespace AssemblyMetadata
{
	internal class AssemblyInfoAttribute : Attribute
	{
		public AssemblyInfoAttribute(string str)
		{
		}
	}
}
