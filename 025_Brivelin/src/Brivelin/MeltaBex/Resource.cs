// stand-in: the resource class of the part's Resources.resx (not had); its texts are read through
// LN.GetTextFrom, which gives the key as text.
using System.Resources;

namespace Brivelin.MeltaBex
{
	internal static class Resource
	{
		static ResourceManager resourceManager;

		internal static ResourceManager ResourceManager
		{
			get
			{
				if (resourceManager == null)
					resourceManager = new ResourceManager("Brivelin.MeltaBex.Resource", typeof(Resource).Assembly);
				return resourceManager;
			}
		}
	}
}
