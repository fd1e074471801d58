/*
 * Resolves a serialized assembly and type name pair to a loadable Type during deserialization. For
 * types outside the "System" and "ICSharp" prefixes it trims the assembly name to its simple name
 * and reduces one generic argument to its first two comma-separated parts, so version details no
 * longer block binding. A bare System assembly name is widened to a full name from a small fixed
 * set. If lookup still fails, a few renames are tried in turn before giving up.
 */
using System;
using System.Runtime.Serialization;
namespace Brivelin.PrilaZo.Serialization
{
	/// <summary>
	/// A serialization binder that will always pass resolve type requests item requests back to mscorlib, even if the mscorlib = version differs from that serialized in the object
	/// </summary>
	public class DefaultSerializationBinder : SerializationBinder
	{


		public	DefaultSerializationBinder() {}
		public override Type BindToType(string assemblyName, string typeName)
		{
			#region Change Namespaces
			// Only type names outside these prefixes have their assembly and generic argument
			// reduced; others pass through with the names as given.
			if (!typeName.StartsWith("System") && !typeName.StartsWith("ICSharp"))
			{
				int strip = assemblyName.IndexOf(",");
				if (strip >= 0)
					assemblyName = assemblyName.Substring(0, strip);

				int preGen = typeName.IndexOf("[[");
				if (preGen >= 0)
				{
					preGen += 2;
					int postGen = typeName.IndexOf("]", preGen);
					if (postGen >= 0 && postGen >= preGen)
					{
						string genericTypename = typeName.Substring(preGen, postGen - preGen);
						int genStrip = genericTypename.IndexOf(",");
						if (genStrip >= 0)
						{
							string newGenAssName = genericTypename.Substring(0, genStrip);
							// Skips the comma and the single space that is assumed to follow it.
							genStrip += 2;
							string newGenTypeName = genericTypename.Substring(genStrip, genericTypename.Length - genStrip);

							if (!newGenAssName.StartsWith("System") && !newGenAssName.StartsWith("ICSharp"))
							{
								int newGenStrip = newGenTypeName.IndexOf(",");
								if (newGenStrip >= 0)
								{
									newGenTypeName = newGenTypeName.Substring(0, newGenStrip);
									typeName = typeName.Replace(genericTypename, string.Format("{0}, {1}", newGenAssName, newGenTypeName));
								}
							}
						}
					}
				}
			}

			// Type.GetType needs a full name for these assemblies. Two names are mapped here,
			// "System.Management.Hooks" is left for the fallback below, and any other bare System
			// name throws.
			if (assemblyName.StartsWith("System"))
			{
				if (assemblyName.IndexOf(",") < 0)
				{
					if (string.Compare(assemblyName, "System.Windows.Forms") == 0)
						assemblyName += ", Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b77a5c561934e089";

					else if (string.Compare(assemblyName, "System.Drawing") == 0)
						assemblyName += ", Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a";
					else if (assemblyName.IndexOf(",") < 0 && string.Compare(assemblyName, "System.Management.Hooks") != 0)
						throw new BaseNotImplementedException(string.Format("Don't know how to modernize, no FourPartName for: {0}", assemblyName));
				}
			}

			Type retval = Type.GetType(string.Format("{0}, {1}", typeName, assemblyName));

			#endregion

			#region Type Name Changes
			// Each fallback runs only if every earlier lookup returned null. For example,
			// "Walker`1[Node]" is retried as "Walker".
			if (retval == null)
			{
				if (retval == null)
				{
					// Change name of weird generic enumerator
					if (typeName.EndsWith("`1[Node]"))
					{
						typeName = typeName.Replace("`1[Node]", string.Empty);
						retval = Type.GetType(string.Format("{0}, {1}", typeName, assemblyName));
					}
				}

				if (retval == null)
				{
					if (typeName.EndsWith("`1[Scope]"))
					{
						typeName = typeName.Replace("`1[Scope]", string.Empty);
						retval = Type.GetType(string.Format("{0}, {1}", typeName, assemblyName));
					}
				}

				if (retval == null)
				{
					if (string.Compare(assemblyName, "System.Management.Hooks") == 0)
					{
						assemblyName = "System.Management";
						retval = Type.GetType(string.Format("{0}, {1}", typeName, assemblyName));
					}
				}

				if (retval == null)
				{
					if (GlobalConfig.LoggingLevel == LoggingLevelType.Verbose)
						Logging.Log(this, "SerializationBinder could not load type, will try to continue deserialization, but this will most likely cause an error: ", string.Format("TName: {0}, AName: {1}", typeName, assemblyName), LoggingType.Fatal);
				}
			}
			#endregion			
			// Null when every lookup has failed.
			return retval;
		}
	}
}
