using System;
using System.IO;
using System.Reflection;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Licensing;
using Brivelin.PrilaZo;
using Brivelin.DalraVel;

namespace Brivelin.CyCore.PlugIn
{
	/// <summary>
	/// Finds the plug-ins of a folder without a configuration file: each assembly of the folder
	/// that is not loaded yet (so not already named by the XML file) gives its first public
	/// plug-in class. Load failures are logged and kept like those of the XML provider.
	/// </summary>
	public class DynamicFindPlugInProvider : IPlugInProvider
	{
		private string _folder = string.Empty;
		private PlugInDataList _loadedPlugIns = new PlugInDataList();

		public DynamicFindPlugInProvider(string folder)
		{
			_folder = folder;
		}

		#region IPlugInProvider Members

		public PlugInDataList LoadedPlugIns
		{
			get { return _loadedPlugIns; }
		}

		public void LoadPlugIns()
		{
			_loadedPlugIns.Clear();
			if (string.IsNullOrEmpty(_folder) || !Directory.Exists(_folder))
				return;

			foreach (string file in Directory.GetFiles(_folder, "*.dll"))
			{
				if (IsLoaded(file))
					continue;
				string typeName = file;
				try
				{
					Assembly assembly = Assembly.LoadFrom(file);
					foreach (Type type in assembly.GetExportedTypes())
					{
						if (type.IsAbstract || !typeof(IPlugIn).IsAssignableFrom(type))
							continue;
						typeName = type.AssemblyQualifiedName;
						IPlugIn plugIn = Activator.CreateInstance(type) as IPlugIn;
						if (plugIn != null)
						{
							_loadedPlugIns.Add(new PlugInData(plugIn, type.Name));
							break;
						}
					}
				}
				catch (Exception ex)
				{
					Exception inner = (ex is TargetInvocationException && ex.InnerException != null) ? ex.InnerException : ex;
					Logging.Log(this, "Plug-in Load", inner.Message, LoggingType.Error);
					if (!(inner is LicenseExpiredException) && !(ex is BadImageFormatException))
						DalraVelHost.LoadExceptionStack.Exceptions.Push(new PlugInLoadException(typeName, inner));
				}
			}
		}

		#endregion

		private static bool IsLoaded(string file)
		{
			string name = Path.GetFileNameWithoutExtension(file);
			foreach (Assembly assembly in AppDomain.CurrentDomain.GetAssemblies())
			{
				if (string.Equals(assembly.GetName().Name, name, StringComparison.OrdinalIgnoreCase))
					return true;
			}
			return false;
		}
	}
}
