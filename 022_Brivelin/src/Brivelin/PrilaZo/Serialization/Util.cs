using System;
using System.Security.Permissions;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using Microsoft.Win32;

namespace Brivelin.PrilaZo.Serialization
{
	public sealed class Util
	{
		private	Util() {}

		/// <summary>
		/// stand-in: the hidden-string lookup behind these keys is in no file; gives the key back
		/// as text ("#key").
		/// </summary>
		public	static	string	GetLoading(string key)
		{
			return "#" + key;
		}

		static IFormatter _Default;
		public	static IFormatter	DefaultFormatter 
		{
			get
			{
				if (_Default == null)
				{
					_Default = new BinaryFormatter(null, new StreamingContext(System.Runtime.Serialization.StreamingContextStates.All, new SerializationContext()));
					((BinaryFormatter)_Default).AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple;
					_Default.Binder = new DefaultSerializationBinder();
				}
				return _Default;
			}
		}

		/// <summary>
		/// A formatter set up as DefaultFormatter and sharing its context, whose binder decides
		/// which types a read may make.
		/// </summary>
		public	static IFormatter	CreateFormatter(SerializationBinder binder)
		{
			BinaryFormatter formatter = new BinaryFormatter(null, DefaultFormatter.Context);
			formatter.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple;
			formatter.Binder = binder;
			return formatter;
		}

		/// <summary>
		/// Returns a string containing the full name of a Type you give it and the name of its assembly
		/// (the full assembly name is kept only for System assemblies.)
		/// </summary>

		public	static	string	GetSmartTypeDescription(Type type)
		{
			if (type == null) return string.Empty;

			string assemblyName = type.Assembly.FullName;
			int strip = assemblyName.IndexOf(",");
			if (strip >= 0)
			{
				if (!assemblyName.StartsWith("System"))
					assemblyName = assemblyName.Substring(0, strip);
			}
			return string.Format("{0}, {1}", type.FullName, assemblyName);
		}

		/// <summary>
		/// Tries to deserialize a value from a SerializationInfo.
		/// If it cannot find a value by that name, it will return the defaultValue.
		/// This function will never fail.
		/// </summary>

		public	static	TValue	Deserialize<TValue>(SerializationInfo info, string valueName, TValue defaultValue)
		{
			try
			{
				foreach (SerializationEntry se in info) { if (se.Name == valueName) return  (TValue)info.GetValue(valueName, defaultValue == null ? typeof(TValue) : defaultValue.GetType()); }
			}
			catch {}
			return defaultValue;
		}
	}
}
