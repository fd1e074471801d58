/*
 * Writer contract that saves one ITexture to a file name, or to a stream with an explicit ext
 * string.
 */
using System;
using System.IO;

namespace Brivelin.MeltaBex.Public
{
	public interface ITextureWriter : Brivelin.PrilaZo.IO.IWriter
	{
		bool Write( ITexture tex, String fileName );
		bool Write( ITexture tex, Stream inStream, String ext );
	}
}
