using System;
using Brivelin.CyCore.Collections;
using Brivelin.DalraVel;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore.PlugIn
{
	/// <summary>
	/// This class is used to save information about a plug-in.
	/// </summary>
	[Serializable]
	public class PlugInData
	{
		/// <summary>
		/// The plug-in.
		/// </summary>
		private IPlugIn plugIn;
		/// <summary>
		/// The base objects handed over by the plug-in.
		/// </summary>
		private TypeList baseObjects;
		/// <summary>
		/// The plug-in's assembly full name string.
		/// </summary>
		private string assemblyFullName = "";
		/// <summary>
		/// The plug-in's data string.
		/// </summary>
		private string dataString = "";

		/// <summary>
		/// Initializes an instance of the class. Requires the plug-in instance and its data string.
		/// </summary>
		/// <param name="plugIn">Required. The plug-in.</param>
		/// <param name="dataString">The plug-in's data string.</param>
		public PlugInData( IPlugIn plugIn , string dataString )
		{
			// The plug-in is required because its assembly full name is read here; that name is
			// the key GetPluginDataString matches on.
			if ( plugIn == null )
				throw new BaseArgumentNullException( "plugIn" );
			this.plugIn = plugIn;
			// Starts as an empty list, so BaseObjects is never null.
			baseObjects = new TypeList();
			// Stored as given, so DataString can be null despite the empty default.
			this.dataString = dataString;
			Type type = plugIn.GetType();
			if ( type == null )
				throw new BaseInvalidOperationException( "Objektinstanz vom Typ 'type' ist null: " );
			System.Reflection.Assembly assembly = type.Assembly;
			if ( assembly == null )
				throw new BaseInvalidOperationException( "Assembly 'assembly' ist null: " );
			assemblyFullName = assembly.FullName;
		}
		#region Properties
		/// <summary>
		/// The plug-in.
		/// </summary>
		public IPlugIn PlugIn
		{
			get { return plugIn; }
		}
		/// <summary>
		/// The plug-in's base objects handed over to the application.
		/// </summary>
		public TypeList BaseObjects
		{
			get { return baseObjects; }
		}

		/// <summary>
		/// The plug-in's assembly full name string.
		/// </summary>
		public string AssemblyFullName
		{
			get { return assemblyFullName; }
		}

		/// <summary>
		/// The plug-in's data string.
		/// </summary>
		public string DataString
		{
			get { return dataString; }
		}
		#endregion
	}
}
