/*
 * Holds the dialog-data properties of NC beam elements on top of the node-element properties base.
 * The constructors pass to that base the element type, the beam subtype as an int and any copy
 * source. CopyValuesTo and CopyValuesFrom reject a null or wrongly typed partner and return early
 * when the partner is this instance. Otherwise they let the base copy its values first and then
 * run the beam-specific helper. Dialog pages are offered by firing the adding and added events in
 * turn with one shared event-args object.
 */
using System;
using System.Runtime.Serialization;
using Brivelin.CyAEC;
using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyNcStruct;
using Brivelin.PrilaZo;

namespace Brivelin.AECPlus.Elements.Beams
{
  [Serializable]
  public class BaseNcBeamProperties : AECNcNodeElementProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
  {
    #region CTORS
    /// <summary>
    /// The subtype enum reaches the base only as its integer value.
    /// </summary>
    public BaseNcBeamProperties(Type baseObjectType, eNcBeamTypes subType, bool createDefaultMaterials)
      : base(baseObjectType, (int)subType, createDefaultMaterials) { }

    public BaseNcBeamProperties(BaseNcBeamProperties source)
      : base(source) { }

    public BaseNcBeamProperties(BaseNcBeamProperties source, NcNode ncNode)
      : base(source, ncNode) { }

    /// <summary>
    /// A copy of the source whose beam node is moved by matrix (the beam's local frame).
    /// </summary>
    public BaseNcBeamProperties(BaseNcBeamProperties source, Matrix34 matrix)
      : base(source)
    {
      // The base copy constructor copies the source before this runs, so only the copy's node
      // coordinates are transformed and the source keeps its own.
      mNode.TransformCoordinates(true, matrix);
    }

    #endregion
    // CTORS

    #region implementation of ISerializable

    protected BaseNcBeamProperties(SerializationInfo info, StreamingContext context) : base(info, context) { }

    public override void GetObjectData(SerializationInfo info, StreamingContext context)
    {
      base.GetObjectData(info, context);
    }

    #endregion


    #region override methods of CyDialogData

    /// <summary>
    /// Cloning goes through the copy constructor, so the clone starts with the same base state as
    /// this instance.
    /// </summary>
    public override object Clone()
    {
      return new BaseNcBeamProperties(this);
    }

    public override void CopyValuesTo(CyDialogData destination)
    {
      // The null check comes before the self check, so a null destination throws even though
      // copying onto itself does nothing.
      if (destination == null)
      {
        throw new BaseArgumentNullException("destination");
      }
      else if (destination == this) return;

      BaseNcBeamProperties dest = destination as BaseNcBeamProperties;
      if (dest == null)
        throw new BaseArgumentException("CYDIALOGDATA_DESTINATION_INVALID_TYPE", "destination");

      // Base values are copied first, then the beam-specific step runs with dest as target and
      // this instance as source.
      base.CopyValuesTo(destination);
      CopyValuesToImpl(dest, this);

    }

    public override void CopyValuesFrom(CyDialogData source)
    {
      if (source == null)
      {
        throw new BaseArgumentNullException("source");
      }
      else if (source == this) return;

      BaseNcBeamProperties s = source as BaseNcBeamProperties;
      if (s == null)
        throw new BaseArgumentException("CYDIALOGDATA_DESTINATION_INVALID_TYPE", "source");

      base.CopyValuesFrom(source);
      // The roles are the reverse of CopyValuesTo: this instance is the target and s is the
      // source.
      CopyValuesToImpl(this, s);
    }

    private static void CopyValuesToImpl(
      BaseNcBeamProperties dest,
      BaseNcBeamProperties src,
      bool copyPersistent)
    {
    }

    private static void CopyValuesToImpl(
  BaseNcBeamProperties dest,
  BaseNcBeamProperties src)
    {
    }
    #endregion // override methods of CyDialogData

    #region implementation of ICyDialogPageProvider

    /// <summary>
    /// Both events get the same args object, so pages added by adding-listeners are visible to
    /// added-listeners. The method returns true in every case.
    /// </summary>
    public bool AddDialogPages(CyDialogPageArgs args)
    {
      AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs(args);

      this.FireAddingDialogPages(eventArgs);
      this.FireAddedDialogPages(eventArgs);
      return (true);
    }
    #endregion // implementation of ICyDialogPageProvider
  }
}
