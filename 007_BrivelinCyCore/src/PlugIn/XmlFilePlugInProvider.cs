/*
 * Loads the plug-ins listed in an XML file, creating one instance per plugin element. For each
 * plug-in it records the concrete types in its assembly that implement IBaseObject. LoadPlugIns
 * clears and refills the same list that LoadedPlugIns returns, then drops any entry whose assembly
 * types can't be read. Load failures are logged rather than thrown, and most are also pushed as
 * PlugInLoadException onto DalraVelHost.LoadExceptionStack.
 */
using System;
using System.Xml;
using System.Reflection;
using System.Windows.Forms;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Licensing;
using Brivelin.PrilaZo;
using Brivelin.DalraVel;
using System.IO;

namespace Brivelin.CyCore.PlugIn
{
	public class XmlFilePlugInProvider : IPlugInProvider
	{
		private string _filename = string.Empty;
		private PlugInDataList _loadedPlugIns = new PlugInDataList();

		/// <summary>
		/// The file must exist when the provider is built. The FileName setter can change the path
		/// later without this check, and a missing file then surfaces when LoadPlugIns opens it.
		/// </summary>
		public XmlFilePlugInProvider(string xmlFile)
		{
			if( File.Exists(xmlFile) == false )
			{
				throw new FileNotFoundException("Specified plug-in configuration file not found.", xmlFile);
			}

			_filename = xmlFile;
		}
		
		#region IPlugInProvider Members

		public PlugInDataList LoadedPlugIns
		{
			get { return _loadedPlugIns; }
		}

		public void LoadPlugIns()
		{
			_loadedPlugIns.Clear();

			XmlTextReader reader = new XmlTextReader(this.FileName);
			// With no resolver, external resources referenced by the document, such as a DTD,
			// aren't fetched.
			reader.XmlResolver = null;
			try
			{
            
			while( reader.Read() )
			{
                if (reader.Name == "plugin")
                {
                    string pluginType = reader.GetAttribute("type");
                    IPlugIn pluginInstance = null;
                    try
                    {
                        // Type.GetType returns null for a type it can't find, so such an entry is
                        // skipped with no log entry.
                        Type plugInType = Type.GetType(pluginType);
                        if (plugInType != null)
                        {
                            object oPlugIn = Activator.CreateInstance(plugInType);
                            if (oPlugIn != null)
                            {
                                pluginInstance = oPlugIn as IPlugIn;
                            }
                        }
                    }
                    catch (LicenseExpiredException ex)
                    {
                        if (GlobalConfig.LoggingLevel != LoggingLevelType.Release)
                        {
                            Logging.Log(this, "Plug-in Load", ex.Message, LoggingType.Error);
                        }
                    }
                    catch (ArgumentNullException ex)
                    {
                        // Type.GetType throws ArgumentNullException when the type attribute is
                        // absent.
                        Logging.Log(this, "Plug-in Load", "Type is not a RuntimeType." + ex.Message, LoggingType.Error);
                    }
                    catch (System.Reflection.TargetInvocationException ex)
                    {
                        // CreateInstance wraps an exception from the plug-in constructor in
                        // TargetInvocationException. An expired license is logged only when
                        // logging isn't at Release level. Other failures are also pushed onto the
                        // load exception stack.
                        if (ex.InnerException is LicenseExpiredException)
                        {
                            if (GlobalConfig.LoggingLevel != LoggingLevelType.Release)
                            {
                                Logging.Log(this, "Plug-in Load", ex.InnerException.Message, LoggingType.Error);
                            }
                        }
                        else
                        {
                            Logging.Log(this, "Plug-in Load", ex.Message, LoggingType.Error);
                            // The inner exception, when present, is the one recorded, and its
                            // stack trace is logged; otherwise the wrapper itself is recorded.
                            Exception exception = ex.InnerException;
                            if (exception == null)
                            {
                                exception = ex;
                            }
                            else
                            {
                                Logging.Log(this, "Plug-in Load", exception.Message + exception.StackTrace, LoggingType.Error);
                            }
                            PlugInLoadException exPlugInLoad = new PlugInLoadException(pluginType, exception);
                            DalraVelHost.LoadExceptionStack.Exceptions.Push(exPlugInLoad);
                        }
                    }
                    catch (Exception ex)
                    {
                        // Any other failure is handled like a non-license
                        // TargetInvocationException.
                        Logging.Log(this, "Plug-in Load", ex.Message, LoggingType.Error);
                        Exception exception = ex.InnerException;
                        if (exception == null)
                        {
                            exception = ex;
                        }
                        else
                        {
                            Logging.Log(this, "Plug-in Load", exception.Message + exception.StackTrace, LoggingType.Error);
                        }
                        PlugInLoadException exPlugInLoad = new PlugInLoadException(pluginType, exception);
                        DalraVelHost.LoadExceptionStack.Exceptions.Push(exPlugInLoad);
                    }

                    // Make sure the loaded plug-in was actually loaded
                    if (pluginInstance != null)
                    {
                        // Get the plug-in display name
                        string displayName = reader.GetAttribute("displayName");
                        PlugInData plugInData = new PlugInData(pluginInstance, displayName);
						
                        // Plug-ins are unique by AssemblyFullName: the first one listed for an
                        // assembly is kept, and later ones are dropped without a log entry.
                        bool dulication = false;
                        foreach (PlugInData data in this.LoadedPlugIns)
                        {
                            if (data.AssemblyFullName == plugInData.AssemblyFullName)
                            {
                                dulication = true;
                                break;
                            }
                        }

                        if (dulication == false)
						{
							int recordIndex = this.LoadedPlugIns.Add(plugInData);
						}
                    }
                }
			}

			}
			finally
			{
				// the list file is not kept open once it is read
				reader.Close();
			}

			// Validate all plug-ins were loaded
			PlugInDataList failedList = new PlugInDataList();
			// Each plug-in that passed the XML step is checked by reading all types from its
			// assembly. A GetTypes failure marks the whole plug-in as failed.
			foreach( PlugInData plugInData in _loadedPlugIns )
			{
				Assembly pluginAssembly = plugInData.PlugIn.GetType().Assembly;
				// Read all types in the assembly
				try
				{			
					TypeList typeList = new TypeList(pluginAssembly.GetTypes());
					foreach(Type objType in typeList)
					{
						foreach( Type inter in objType.GetInterfaces() )
						{
							// GetInterfaces also returns inherited interfaces, so a type that gets
							// IBaseObject through a base class counts too.
							if( inter.Equals( typeof( IBaseObject ) ) && objType.IsAbstract == false )
							{
								plugInData.BaseObjects.Add(objType);
							}
						}
					}
				}
				catch
				{
					// Plug-in didn't load so remove it
					int newItem = failedList.Add( plugInData );
				}
					
			}

			// Remove all failed plug-ins from the loaded plug-in list
			foreach( PlugInData plugInData in failedList )
			{
				// Failed entries are removed in a separate loop so _loadedPlugIns isn't changed
				// while the loop above enumerates it.
				_loadedPlugIns.Remove(plugInData);
			}
		}
        
		#endregion

		#region Properties

		public string FileName
		{
			get { return _filename; }
			set	{ _filename = value; }
		}

        #endregion
	}
}
