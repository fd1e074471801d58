using System;
using System.IO;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;


namespace Brivelin.PrilaZo.IO
{
	/// <summary>
	/// Encodes and decodes serializable objects as Base64 strings.
	/// </summary>
	public class EncodingHandler
	{
		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="EncodingHandler"/> class.
		/// </summary>
		public EncodingHandler()
		{
		}

		#endregion

		#region Methods

		/// <summary>
		/// Returns a boolean value indicating whether or not the <paramref name="type"/> supports <see cref="ISerializable"/>.
		/// </summary>
		/// <param name="type">
		/// A <see cref="Type"/> object that represents the object type that may support <see cref="ISerializable"/>.
		/// </param>
		/// <returns>
		/// <see langword="true"/> if the object supports serialization; otherwise, <see langword="false"/>.
		/// </returns>
		public static bool SupportsISerializableInterface(Type type)
		{
			return null != type.GetInterface(typeof(System.Runtime.Serialization.ISerializable).FullName);
		}

		/// <summary>
		/// Bas64 encodes an <see cref="object"/> instance.
		/// </summary>
		/// <param name="instance">
		/// The binary serializable instance to encode.
		/// </param>
		/// <param name="type">
		/// The type of <paramref name="instance"/>.
		/// </param>
		/// <param name="base64String"> 
		/// Contains the encoded instance, if successful; otherwise, <see langword="null"/>.
		/// </param>
		/// <returns>
		/// <see langword="true"/> if the <paramref name="instance"/> was successfully Base64 encoded or <see langword="false"/> if not.
		/// </returns>
		/// 
		/// <remarks>
		/// <para>The <paramref name="type"/> passed must support binary serialization.</para>
		/// </remarks>
		public static bool Base64Encode(object instance, Type type, out string base64String)
		{
			base64String = null;

			if (EncodingHandler.SupportsISerializableInterface(type) || type.IsSerializable)
			{
				BinaryFormatter formatter = new BinaryFormatter();

				using (System.IO.MemoryStream ms = new System.IO.MemoryStream())
				{
					formatter.Serialize(ms, instance);

					return null != (base64String = System.Convert.ToBase64String(ms.GetBuffer(), 0, (int)ms.Length));
				}
			}
			
			return false;
		}

		/// <summary>
		/// Bas64 decodes an <see cref="object"/> instance.
		/// </summary>
		/// <param name="base64String">The string to decode.</param>
		/// <param name="instance"> 
		/// Contains the decoded instance if successful; otherwise, <see langword="null"/>.
		/// </param>
		/// <returns>
		/// <see langword="true"/> if the string was successfully Base64 decoded or <see langword="false"/> if not.
		/// </returns>
		public static bool Base64Decode(string base64String, out object instance)
		{
			instance = null;

			BinaryFormatter formatter = new BinaryFormatter();
			MemoryStream ms = new MemoryStream(System.Convert.FromBase64String(base64String));

			try
			{
				return null != (instance = formatter.Deserialize(ms));
			}
			finally
			{
				if (ms != null)
					((IDisposable)ms).Dispose();
			}
		}

		#endregion
	}
}
