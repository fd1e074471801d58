/*
 * Declares the COM-visible texture. It covers identity, a factory link, pixel size with a uint[]
 * Pixels array and an alpha flag, physical size, a reference count and a dispose lock. It also
 * declares creation from a size or a Bitmap, conversion back to a Bitmap, texel lookup, copying
 * and chunk serialization. Unlike ISceneNode, it carries no DispId attributes.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using Brivelin.CyMath;

namespace Brivelin.MeltaBex.Public
{
  [Guid("737A2E37-979D-4497-9BC1-72BE590CD147")]
  [InterfaceType(ComInterfaceType.InterfaceIsDual)]
  [ComVisible(true)]
  public interface ITexture : ICloneable
  {
    String
      Name
      {
        get;
        set;
      }
    System.Guid
    GUID
    {
      get;
      set;
    }
    ITextureFactory
    Factory
    {
      get;
    }
    int
      Width
      {
        get;
      }
    int
      Height
      {
        get;
      }
    bool
      AlphaChannel
      {
        get;
        set;
      }
    uint[]
      Pixels
      {
        get;
      }
    object
    Tag
    {
      get;
      set;
    }
    int
    ReferenceCount
    {
      get;
      set;
    }
    bool
		LockDispose
    {
      get;
      set;
    }
    void
      CreateNew(
      int newWidth,
      int newHeight);
    /// <summary>
    /// CreateFromImage reports success as a bool, while CreateNew returns nothing.
    /// </summary>
    bool
      CreateFromImage(Bitmap image);
    void
      Clear(uint value);
    Bitmap
      CreateBitmap();
    /// <summary>
    /// outColor has no out or ref modifier, so the sampled color reaches the caller only if Color4
    /// is a reference type.
    /// </summary>
    void
    GetTexel(double u, double v, bool filter, Color4 outColor);
    void
      CopyFrom(ITexture sourceTexture);
    void
      CopyTo(ITexture targetTexture);
    int
      WriteChunk(System.IO.Stream inStream);
    bool
      ReadChunk(System.IO.Stream inStream, int dataLen);
    double
      PhysicalWidth
      {
        get;
        set;
      }
    double
      PhysicalHeight
      {
        get;
        set;
      }

  }
}
