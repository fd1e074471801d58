/*
 * Named factory whose CreateTexture returns an ITexture. ITexture.Factory exposes an instance of
 * it.
 */
using System;

namespace Brivelin.MeltaBex.Public
{
	public interface ITextureFactory
	{
		String Name
    {
      get;
    }
    ITexture CreateTexture();
  }
}
