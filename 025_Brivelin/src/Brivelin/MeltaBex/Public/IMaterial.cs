/*
 * Declares a COM-visible, cloneable material. Its identity is a name, two Guids and a read-only
 * factory. Its appearance is split into base colour, specular, emissive, transparency, texture and
 * normal-map groups, each with a read-only Has flag beside its settable values. Further members
 * clone and copy with a texture option, read and write stream chunks, compare materials, convert
 * colours to System.Drawing.Color, and hold a tag, a dispose lock and a reference count.
 */
using System;
using System.Runtime.InteropServices;
using System.Drawing;
using System.IO;

namespace Brivelin.MeltaBex.Public
{
	[Guid("FD98EDA8-21D8-42F0-BC2D-D82DF6B20785")]
	[InterfaceType(ComInterfaceType.InterfaceIsDual)]
	[ComVisible(true)]
	public interface IMaterial : ICloneable
	{
		/// <summary>
		/// Each DispId is the number late-bound callers use to reach the member. They run from 1 to
		/// 42 with 8 unassigned, so renumbering any of them breaks such callers.
		/// </summary>
		[DispId(1)]
		string Name { get; set; }
		
		[DispId(2)]
		Guid NameGUID { get; set; }
		
		[DispId(3)]
		Guid GUID { get; set; }
		
		[DispId(4)]
		IMaterialFactory Factory { get; }
		
		// Atrributes --------------------------------------------
		
		[DispId(5)]
		bool TwoSided { get; set; }
		
		// Base Color -------------
		
		[DispId(6)]
		bool HasColor { get; }
		
		[DispId(7)]
		Color4 BaseColor { get; set; }
		
		[DispId(9)]
		double DiffuseIntensity { get; set; }
		
		// Specular ---------------
		
		[DispId(10)]
		bool HasSpecular { get; }
		
		[DispId(11)]
		Color4 SpecularColor { get; set; }
		
		[DispId(12)]
		double SpecularIntensity { get; set; }
		
		[DispId(13)]
		double Shininess { get; set; }
		
		[DispId(14)]
		bool IsReflective { get; set; }
		
		// Emissive ---------------
		
		[DispId(15)]
		bool HasEmissive { get; }
		
		[DispId(16)]
		Color4 EmissiveColor { get; set; }
		
		[DispId(17)]
		double EmissiveIntensity { get; set; }
		
		// Transparency -----------
		
		[DispId(18)]
		bool HasTransparency { get; }
		
		[DispId(19)]
		double Transparency { get; set; }
		
		[DispId(20)]
		double Refraction { get; set; }
		
		// Texture ----------------
		
		[DispId(21)]
		bool HasTexture { get; }
		
		[DispId(22)]
		ITexture BaseTexture { get; set; }
		
		// Normal Map -------------
		
		[DispId(23)]
		bool HasNormalMap { get; }
		
		[DispId(24)]
		ITexture NormalMap { get; set; }
		
		[DispId(25)]
		double NormalMapGain { get; set; }
		
		// Misc -------------------
		
		[DispId(26)]
		bool ReflectionMap { get; set; }
		
		[DispId(27)]
		bool TextureModulation { get; set; }
		
		[DispId(28)]
		double TextureMix { get; set; }
		
		// Further members --------------------------------------
		
		[DispId(29)]
		object Tag { get; set; }
		
		[DispId(30)]
		bool LockDispose { get; set; }
		
		/// <summary>
		/// Adds a cloneTextures flag and an IMaterial return type to the object-returning
		/// ICloneable.Clone.
		/// </summary>
		[DispId(31)]
		IMaterial Clone(bool cloneTextures);
		
		[DispId(32)]
		void CopyFrom(IMaterial sourceMaterial, bool cloneTextures);
		
		[DispId(33)]
		void CopyTo(IMaterial targetMaterial, bool cloneTextures);

		/// <summary>
		/// WriteChunk returns an int, while ReadChunk must be given dataLen; both take the stream
		/// as a parameter named inStream.
		/// </summary>
		[DispId(34)]
		int WriteChunk(Stream inStream);
		
		[DispId(35)]
		bool ReadChunk(Stream inStream, int dataLen);
		
		[DispId(36)]
		bool IsEqualTo(IMaterial mat);
		
		[DispId(37)]
		bool IsEqualTo(IMaterial mat, bool ignoreName);
		
		[DispId(38)]
		System.Drawing.Color GetBaseColor();
		
		[DispId(39)]
		void SetBaseColor(System.Drawing.Color col);
		
		[DispId(40)]
		System.Drawing.Color GetSpecularColor();
		
		[DispId(41)]
		void SetSpecularColor(System.Drawing.Color col);
		
		[DispId(42)]
		int ReferenceCount { get; set; }
	}
}
