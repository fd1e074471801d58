/*
 * Loader contract that reads an ISceneNode from a file name or a stream. Its AsyncLoad variants
 * return an AsyncIoSink, beside the AsynchronousSupport flag.
 */
using System;
using System.IO;
using Brivelin.PrilaZo.IO;
using Brivelin.MeltaBex.Collections;
using Brivelin.MeltaBex.Files;

namespace Brivelin.MeltaBex.Public
{
	public interface ISceneNodeLoader : ILoader, ILoaderPreviewProvider
	{
    bool AsynchronousSupport
    {
      get;
    }
		ISceneNode Load( String fileName );
		ISceneNode Load( Stream inStream );
    AsyncIoSink AsyncLoad(AsyncIoData data);
    AsyncIoSink AsyncLoad();
	}
}
