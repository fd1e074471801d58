/*
 * Declares the arguments of a preview pick: the wrapped IObjectPickedEventArgs plus read-only
 * face, plate and base object references.
 */
using System;
using Brivelin.Preview;

namespace Brivelin.MeltaBex.EasyPreview
{
    public interface IPreviewObjectPickedEventArgs
    {
        IObjectPickedEventArgs EventArgs { get; }
        IVisuFace FaceObject { get; }
        IVisuPlate PlateObject { get; }
        IVisuBaseObject BaseObject { get; }
    }
}
