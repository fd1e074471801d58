/*
 * Holds a room's editable properties: its name and the apartment it belongs to. It connects them
 * to the dialog and serialization framework. At runtime the apartment is an object reference, but
 * it is written to the stream as that apartment's ObjectGuid. Deserialization restores only the
 * Guid, so OnReconstructReferences has to run afterwards, with a BaseObject parent, to look the
 * apartment up in the document. Clone, the copy constructor and CopyValuesTo all go through
 * CopyPropertiesTo. AddDialogPages binds a RoomPropertiesPage to this instance as its data.
 */
using Brivelin.CyCore;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Configuration;
using System;
using System.Runtime.Serialization;

namespace Brivelin.CyAEC.Model;

[Serializable]
public class RoomProperties : BaseProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
{
    /// <summary>
    /// Reference to the owning apartment, or null when the room has none; it is persisted as that
    /// apartment's Guid.
    /// </summary>
    private BApartment apartment;

    /// <summary>
    /// Holds the Guid read during deserialization until OnReconstructReferences resolves it.
    /// Setting Apartment later does not update it.
    /// </summary>
    private Guid apartmentGuid;

    [AssignableProperty(typeof(ResourceHelper), "strObjectName", AssignablePropertyType.String)]
    public override string ObjectName
    {
        get
        {
            return base.ObjectName;
        }
        set
        {
            base.ObjectName = value;
        }
    }

    public BApartment Apartment
    {
        get
        {
            return apartment;
        }
        set
        {
            apartment = value;
        }
    }

    /// <summary>
    /// New instances start at DataVersion 1, the layout that carries the Apartment entry.
    /// </summary>
    public RoomProperties()
        : base(typeof(BRoom), 0)
    {
        base.DataVersion = 1;
    }

    /// <summary>
    /// The apartment object is shared with source, not duplicated, because CopyPropertiesTo assigns
    /// the reference.
    /// </summary>
    public RoomProperties(RoomProperties source)
        : base(source)
    {
        if (source == null)
        {
            throw new BaseArgumentNullException("source", "RoomProperties");
        }
        source.CopyPropertiesTo(this);
    }

    protected RoomProperties(SerializationInfo info, StreamingContext context)
        : base(info, context)
    {
        // Streams older than version 1 have no Apartment entry, so apartmentGuid stays Guid.Empty
        // and the room resolves to no apartment.
        if (base.DataVersion >= 1)
        {
            apartmentGuid = (Guid)info.GetValue("Apartment", typeof(Guid));
        }
    }

    public override void OnReconstructReferences()
    {
        base.OnReconstructReferences();
        // Guid.Empty is what GetObjectData writes for a null apartment, so it maps back to null.
        // If Parent is not a BaseObject, apartment is left as it was. The as cast yields null when
        // the found object is not a BApartment.
        if (apartmentGuid == Guid.Empty)
        {
            apartment = null;
        }
        else if (base.Parent is BaseObject baseObject)
        {
            apartment = baseObject.Document.FindBaseObjectByGuid(apartmentGuid) as BApartment;
        }
    }

    public override void CopyValuesTo(CyDialogData destination)
    {
        if (destination == null)
        {
            throw new BaseArgumentNullException("destination");
        }
        // Copying onto itself does nothing. Any other target must be a RoomProperties, or an
        // argument exception is thrown.
        if (destination != this)
        {
            if (!(destination is RoomProperties destination2))
            {
                throw new BaseArgumentException("destination");
            }
            CopyPropertiesTo(destination2);
        }
    }

    /// <summary>
    /// Returns false without adding a page when args is null. Otherwise the page is nested under
    /// ParentPageNode when one is given, or else added at the top level of PageContainer.
    /// </summary>
    public bool AddDialogPages(CyDialogPageArgs args)
    {
        if (args == null)
        {
            return false;
        }
        CyDialogPage dialogPage = new RoomPropertiesPage();
        dialogPage.ListImage = ResourceHelper.LoadBitmap(ResourceHelper.Names.Bmp24_Room_24.ToString());
        dialogPage.TreeImage = ResourceHelper.LoadBitmap(ResourceHelper.Names.Bmp16_Room_16.ToString());
        dialogPage.SetDataReference(this);
        if (args.ParentPageNode != null)
        {
            args.ParentPageNode.PageNodes.Add(dialogPage);
        }
        else
        {
            args.PageContainer.PageNodes.Add(dialogPage);
        }
        return true;
    }

    /// <summary>
    /// Rooms keep no stored defaults, so this and WriteDefaults only report whether a config
    /// category was supplied.
    /// </summary>
    public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
    {
        if (eventArgs.ConfigCategory == null)
        {
            return false;
        }
        return true;
    }

    public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
    {
        if (eventArgs.ConfigCategory == null)
        {
            return false;
        }
        return true;
    }

    public override object Clone()
    {
        return new RoomProperties(this);
    }

    public override void GetObjectData(SerializationInfo info, StreamingContext context)
    {
        // Version 1 is stamped before the base writes its data, so readers expect the Apartment
        // entry added below.
        base.DataVersion = 1;
        base.GetObjectData(info, context);
        info.AddValue("Apartment", (apartment == null) ? Guid.Empty : apartment.ObjectGuid);
    }

    /// <summary>
    /// Only objectName and apartment are copied; apartmentGuid is not.
    /// </summary>
    private void CopyPropertiesTo(RoomProperties destination)
    {
        destination.objectName = objectName;
        destination.apartment = apartment;
    }
}
