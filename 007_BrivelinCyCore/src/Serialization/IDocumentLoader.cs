/*
 * Loader contract that turns a file name or a stream into a Document, passes an EventHandlerList
 * along and exposes an ExceptionStack as BugStack.
 */
using System.ComponentModel;
using System.IO;
using Brivelin.PrilaZo.IO;

namespace Brivelin.CyCore.Serialization
{
	/// <summary>
	/// Summary description for IDocumentLoader.
	/// </summary>
	public interface IDocumentLoader: ILoader, ILoaderPreviewProvider
	{  
		ExceptionStack BugStack { get;	}


    Document Load(string fileName, EventHandlerList documentDelegates);
    Document Load(Stream inStream, EventHandlerList documentDelegates);

	}
}
