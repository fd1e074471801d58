/*
 * Holds one decoded material together with the texture, normal-map and name GUIDs read beside it,
 * until those references are resolved after all chunks are loaded.
 */
namespace Brivelin.CyCore.Serialization
{
	#region uses

	using System;
	using Brivelin.MeltaBex.Public;


	#endregion

	/// <summary>
	/// Summary description for LoadMaterialAndReferences.
	/// </summary>
	internal class LoadMaterialAndReferences
	{
		#region members

		internal IMaterial       Mat;
		internal Guid            FirstTextureRef;
		internal Guid            SecondTextureRef;
		internal Guid            NormalMapRef;
		internal Guid            MaterialNameRef;
		
		#endregion
	}
}
