/*
 * Builds the plug-in list from an application configuration section and fills in the IBaseObject
 * types of each plug-in. When the section is registered with this handler,
 * ConfigurationManager.GetSection calls Create with the section's XML. LoadPlugIns keeps that
 * result in _list, so the section is read only on the first call. It then scans each plug-in's
 * assembly for concrete types that implement IBaseObject and adds them to that plug-in's
 * BaseObjects. Errors in Create and in GetSection are shown in a message box rather than thrown.
 */
using System;
using Brivelin.CyCore.Collections;
using System.Windows.Forms;
using System.Xml;
using System.Configuration;
using Brivelin.DalraVel;

namespace Brivelin.CyCore.PlugIn
{
	public class SectionHandlerPlugInProvider : IConfigurationSectionHandler, IPlugInProvider
	{
		/// <summary>
		/// Null until LoadPlugIns first runs; the finally block there makes it non-null afterwards.
		/// </summary>
		private PlugInDataList _list;

		public SectionHandlerPlugInProvider()
		{
            
		}

        #region IConfigurationSectionHandler Members

        /// <summary>
        /// Each child node with a type attribute becomes one PlugInData with no display name. Nodes
        /// without a type attribute are skipped, and a type that doesn't implement IPlugIn is
        /// dropped by the as cast.
        /// </summary>
        public object Create(object parent, object configContext, System.Xml.XmlNode section)
        {
            PlugInDataList pluginCollection = new PlugInDataList();
            
            foreach (System.Xml.XmlNode pluginNode in section.ChildNodes)
            {
                try
                {
                    if (pluginNode.Attributes != null)
                    {
                        if (pluginNode.Attributes["type"] != null)
                        {
                            IPlugIn pluginInstance = Activator.CreateInstance(Type.GetType(pluginNode.Attributes["type"].Value)) as IPlugIn;
                            if (pluginInstance != null)
                            {
                                pluginCollection.Add(new PlugInData(pluginInstance, null));
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    // A failure on one node is reported and the loop continues with the next node.
                    // One such failure is an unresolved type name, which makes Type.GetType return
                    // null for CreateInstance.
                    DialogResult result = MessageBox.Show(ex.Message);
                }
            }

            return pluginCollection;
        }

        #endregion

        #region IPlugInProvider Members

        public PlugInDataList LoadedPlugIns
        {
            get { return _list; }
        }

        public void LoadPlugIns()
        {
            if (_list == null)
            {
                try
                {
                    _list = ConfigurationManager.GetSection(DalraVelHost.PlugInConfigSection) as PlugInDataList;
                }
                catch (Exception ex)
                {
                    DialogResult result = MessageBox.Show(ex.Message);
                }
                finally
                {
                    if (_list == null)
                    {
                        _list = new PlugInDataList();
                    }
                    else
                    {
                        foreach (PlugInData plugInData in _list)
                        {
                            // Load all base object instances
                            Type[] assemblyTypes;
                            try
                            {
                                // If some types can't load, GetTypes throws
                                // ReflectionTypeLoadException, whose Types array holds null for
                                // each failed type; only the non-null ones are scanned.
                                assemblyTypes = plugInData.PlugIn.GetType().Assembly.GetTypes();
                            }
                            catch (System.Reflection.ReflectionTypeLoadException typeLoadEx)
                            {
                                // Keep the types that could be loaded.
                                assemblyTypes = Array.FindAll(typeLoadEx.Types, delegate(Type t) { return t != null; });
                            }
                            TypeList typeList = new TypeList(assemblyTypes);
                            foreach (Type objType in typeList)
                            {
                                foreach (Type inter in objType.GetInterfaces())
                                {
                                    if (inter.Equals(typeof(IBaseObject)) && objType.IsAbstract == false)
                                    {
                                        plugInData.BaseObjects.Add(objType);
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        #endregion
	}
}
