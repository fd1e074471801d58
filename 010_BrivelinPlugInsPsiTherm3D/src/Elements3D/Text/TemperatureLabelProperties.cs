/*
 * Holds the settings of a temperature label: item text, a label type, line and fill styles, a
 * fixed temperature and a flag that selects automatic temperature. TemperatureLabel clones one
 * instance into its property list, draws its connector lines with LineProps, and reads AutoTemp
 * and Temperature to build its text, writing the looked-up plot temperature back into Temperature
 * when automatic. Values travel between instances through the private typed CopyValuesTo, which
 * the copy constructor, Clone and the dialog-data override all use. The class also adds a dialog
 * page for itself and loads or saves its item text and styles as configuration defaults.
 */
using System;
using System.Drawing;
using System.Runtime.Serialization;
using System.Text;
using System.Windows.Forms;

using Brivelin.CyCore;
using Brivelin.CyCore.Text;

// convenience
using ENT=Brivelin.PlugIns.PsiTherm3D.Elements3D;
using TXT=Brivelin.PlugIns.PsiTherm3D.Elements3D.Text;
using PG=Brivelin.PlugIns.PsiTherm3D.Elements3D.Pages;

using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Configuration;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Text
{
[Serializable]
public class TemperatureLabelProperties : BaseProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
{
	// Data Members
	string itemText;					// the custom text to be rendered in addition to the position data
	/// <summary>
	/// Only copied and serialized here; no shown code reads it to change behavior.
	/// </summary>
	ChildTextLabelType labelType;		
	LineProperties lineProps = null;	// line properties of the label, null if none
	FillProperties fillProps = null;	// fill properties of the label, null if none
	/// <summary>
	/// Used as the shown value only when autoTemp is false; otherwise it caches the last
	/// temperature found on the parent plot.
	/// </summary>
	double temperature = 0.0;
	/// <summary>
	/// Defaults to true, so a new label shows the plot temperature at its position, or "?" if none
	/// is found.
	/// </summary>
	bool autoTemp = true;
	// Constructors
	// construct a new LabelProperties object with some default values
	public TemperatureLabelProperties() : base(typeof(TemperatureLabel), 0)
	{
		itemText = String.Empty;
		// new label type
		labelType = ChildTextLabelType.Allround ;
		lineProps = new LineProperties();
		fillProps = new FillProperties();
	}
	// construct a new LabelProperties object based off another
	public TemperatureLabelProperties(TemperatureLabelProperties source) : base(source)
	{
	if (source == null)
			throw new BaseArgumentNullException("const_src", "Null argument: source");
		// Resolves to the private typed overload because this has the exact type. Field
		// initializers have just set lineProps and fillProps to null, so that overload builds
		// fresh copies rather than copying into shared instances.
		source.CopyValuesTo(this);
	}
	// deserialization constructor
	protected TemperatureLabelProperties(SerializationInfo info, StreamingContext context) : base(info, context)
	{
		// restore members
		itemText = info.GetString("itemText");
		// new label type
		labelType = (ChildTextLabelType) info.GetValue("labelType", typeof(ChildTextLabelType));
		lineProps = (LineProperties) info.GetValue("lineProps", typeof(LineProperties));		
		fillProps = (FillProperties) info.GetValue("fillProps", typeof(FillProperties));
		// The keys must match those written in GetObjectData; GetValue throws if a key is absent
		// from the stream.
		temperature = (double)info.GetValue("temperature", typeof(double));
		autoTemp = (bool)info.GetValue("autoTemp", typeof(bool));
	}

	// Properties
	[AssignableProperty(typeof(ResourceHelper), "strLabelItemText", AssignablePropertyType.Input)]
	public string ItemText
	{
		get { return itemText; }
		set { itemText = value; }
	}

	[AssignableProperty(typeof(ResourceHelper), "strLineProperties", AssignablePropertyType.Property)]
	public LineProperties LineProps
	{
		get { return lineProps; }
	}

	[AssignableProperty(typeof(ResourceHelper), "strFillProperties", AssignablePropertyType.Property)]
	public FillProperties FillProps
	{
		get { return fillProps; }
	}
	
	[AssignableProperty(typeof(ResourceHelper), "strTemperature", AssignablePropertyType.Property)]
	public double Temperature
	{
		get {return temperature;}
		set{ temperature = value;}
	}
	
	[AssignableProperty(typeof(ResourceHelper), "strAutoTemp", AssignablePropertyType.Property)]
	public bool AutoTemp
	{
		get {return autoTemp;}
		set{ autoTemp = value;}
	}
	
	private BaseObject ParentBaseObject
	{
		get
		{
			// Returns the object two levels up, the parent of the owning BChildTextLabel, and null
			// when the owner is anything else.
			BChildTextLabel bctl = base.Parent as BChildTextLabel;
			if (bctl != null)
				return bctl.Parent;
			return null;
		}
	}
	private IItemTextProvider ParentItemTextProvider
	{
		get
		{
			return ParentBaseObject as IItemTextProvider;
		}
	}

	// Methods
	public override void CopyValuesTo(CyDialogData destination)
	{
		if (destination == null)
			throw new BaseArgumentNullException("dlg_dest");
		// Copying onto itself is a no-op, which avoids copying the styles into themselves.
		if (destination == this)
			return;
		TemperatureLabelProperties dest = destination as TemperatureLabelProperties;
		if (dest == null)
			throw new BaseArgumentException("CopyValuesTo: Destination object must not be null and must be of type TemperatureLabelProperties");

		// The argument is statically typed TemperatureLabelProperties, so this calls the private
		// overload and does not recurse.
		this.CopyValuesTo(dest);
	}

	public bool AddDialogPages(CyDialogPageArgs args)
	{
		if (args == null)
			return false;

		PG.TemperatureLabelPage labPage = new PG.TemperatureLabelPage();
		// The two icons are loaded as embedded resources relative to the PsiTherm3D type's
		// assembly.
		labPage.ListImage = new Bitmap(typeof(PsiTherm3D), "textProperties.ico");
		labPage.TreeImage = new Bitmap(typeof(PsiTherm3D), "textInfos.ico");
		labPage.SetDataReference(this);

		// The page nests under the given parent node when there is one, else it goes at the
		// container's top level.
		if (args.ParentPageNode != null)
			args.ParentPageNode.PageNodes.Add(labPage);
		else
			args.PageContainer.PageNodes.Add(labPage);

		return true;
	}

	public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
	{
		CyConfigCategory baseCat = eventArgs.ConfigCategory;
		if (baseCat == null)
			return false;
		CyConfigOption opt = null;
		// item text
		opt = baseCat.Options["str_ItemText"];
		if (opt != null)
		{
			// A missing option or null value leaves the current item text unchanged.
			if (opt.Value != null)
				this.itemText = (string)opt.Value;
		}

		// line and fill properties
		lineProps.ReadDefaults(eventArgs);
		bool fillToRead = fillProps.ReadDefaults(eventArgs);

		return true;
	}

	public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
	{
		CyConfigCategory baseCat = eventArgs.ConfigCategory;
		if (baseCat == null)
			return false;

		CyConfigOption opt = null;
		// item text
		opt = baseCat.Options["str_ItemText", true];
		if (opt != null)
			opt.Value = this.itemText;
		// line and fill properties
		bool lineToWrite = lineProps.WriteDefaults(eventArgs);

		bool fillToWrite = fillProps.WriteDefaults(eventArgs);

		// The result reports only whether the configuration persisted; the line and fill write
		// results do not affect it.
		return baseCat.Configuration.PersistChanges();
	}

	/// <summary>Copies the object.</summary>
	/// <returns>A copy of the TemperatureLabelProperties object.</returns>
	public override object Clone()
	{
		return new TemperatureLabelProperties(this);
	}

	/// <summary>Serializes the data of this object. This is part of the ISerializable pattern.</summary>
	public override void GetObjectData(SerializationInfo info, StreamingContext context)
	{
		// save base class members first
		base.GetObjectData(info, context);
		// now save the derived class members
		info.AddValue("itemText", itemText);
		// new label type
		info.AddValue("labelType", labelType);
		info.AddValue("lineProps", lineProps);
		info.AddValue("fillProps", fillProps);
		info.AddValue("temperature", temperature);
		info.AddValue("autoTemp", autoTemp);
	}

	void CopyValuesTo(TemperatureLabelProperties dest)
	{
		dest.itemText = itemText;
		dest.labelType = labelType;
		dest.autoTemp = autoTemp;
		dest.temperature = temperature;
		// A null destination style gets a new copy built from this one; otherwise values are
		// copied into the existing instance, so objects already holding it see the change.
		if(dest.lineProps == null)
			dest.lineProps = new LineProperties(this.lineProps);
		else
			lineProps.CopyValuesTo(dest.lineProps);
		if (dest.fillProps == null)
			dest.fillProps = new FillProperties(this.fillProps);
		else
			fillProps.CopyValuesTo(dest.fillProps);
	}
}
}
