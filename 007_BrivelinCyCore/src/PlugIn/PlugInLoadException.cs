using System;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore.PlugIn
{
	/// <summary>
	/// Provides a special exception-type to throw and keep track of loaded plug-ins.
	/// </summary>
	public class PlugInLoadException : BaseException
	{
		/// <summary>
		/// Initilizes an instance of the class. Requires a message and a reference to another exception.
		/// </summary>
		/// <param name="plugInName">Plug-In name.</param>
		/// <param name="inner">Inner exception object.</param>
		public PlugInLoadException( string plugInName , Exception inner )
			: base(plugInName, inner)
		{
			// A null name is stored as an empty string, so PlugInName never returns null. The base
			// constructor still receives the original argument.
			if (plugInName != null)
			{
				m_PlugInName = plugInName;
			}
		}

		/// <summary>
		/// The plug-in's name.
		/// </summary>
		private string m_PlugInName = "";

		/// <summary>
		/// The plug-in's name.
		/// </summary>
		public string PlugInName 
		{
			get { return m_PlugInName; }
		}
	}
}
