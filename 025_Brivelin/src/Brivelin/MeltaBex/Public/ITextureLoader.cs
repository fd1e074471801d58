/*
 * Loader contract returning an ITexture from a file name or a stream, with no asynchronous
 * variants.
 */
using System;
using System.IO;

namespace Brivelin.MeltaBex.Public
{
	public interface ITextureLoader : Brivelin.PrilaZo.IO.ILoader, Brivelin.PrilaZo.IO.ILoaderPreviewProvider
	{
		ITexture Load( String fileName );
		ITexture Load( Stream inStream );
	}
}
