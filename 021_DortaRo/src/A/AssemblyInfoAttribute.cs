using System;

namespace A
{
	/// <summary>
	/// Anmerkung für das Vorabprojekt:
	///	Jede Assembly muß die folgende Eigenschaft im AssemblyInfo.cs Quellcode enthalten um Information an den Build Wizard gelangen zu lassen.
	///	Der Build Wizard kann diese dann direkt in das Changelog Tool die Nummer, Beschreibung etc. eintragen lassen.
	/// Der Wert der Eigenschaft ist wie immer die Version der zu bauenden Dll.
	/// </summary>
	[AttributeUsageAttribute(AttributeTargets.Assembly, AllowMultiple=false, Inherited=false)]
	internal class AssemblyInfoAttribute : Attribute
	{
		public AssemblyInfoAttribute(string str)
		{
		}
	}
}
