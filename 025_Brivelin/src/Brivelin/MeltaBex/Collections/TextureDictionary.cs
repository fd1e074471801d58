using System;
using System.Collections.Generic;

using Brivelin.MeltaBex.Public;

namespace Brivelin.MeltaBex.Collections
{
	/// <summary>
	/// texture dictionary
	/// </summary>
	public class TextureDictionary : Dictionary<Guid, ITexture>
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="TextureDictionary"/> class.
		/// </summary>
		public TextureDictionary() : base()
		{
		}
	}
}
