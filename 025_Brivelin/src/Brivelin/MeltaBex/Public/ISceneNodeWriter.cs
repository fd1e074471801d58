/*
 * Writer contract for scene nodes. Write accepts one ISceneNode or an ISceneNodeList and sends it
 * to a file name, or to a stream together with an ext string, reporting success as a bool. The
 * AsyncWrite variants return an AsyncIoSink, beside the AsynchronousSupport flag.
 */
using System;
using System.IO;
using System.IO.Compression;
using Brivelin.PrilaZo.IO;
using Brivelin.MeltaBex.Collections;
using Brivelin.MeltaBex.Files;


namespace Brivelin.MeltaBex.Public
{
	public interface ISceneNodeWriter : IWriter
	{
    bool AsynchronousSupport
    {
      get;
    }
		bool Write( ISceneNode node, String fileName );
    bool Write(ISceneNode obj, Stream inStream, String ext);
    bool Write(ISceneNodeList nodes, String fileName);
		bool Write( ISceneNodeList objs, Stream inStream, String ext );
    AsyncIoSink AsyncWrite(AsyncIoData data);
    AsyncIoSink AsyncWrite();
	}
}
