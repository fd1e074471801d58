/*
 * Tool contract with one Initialize call taking a file name.
 */
using System;

using Brivelin.PrilaZo.IO;
using Brivelin.MeltaBex.Public;

namespace Brivelin.CyCore.Tools
{
	public interface IFileBasedTool
	{   
		void Initialize(String fileName);
	}
}
