using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;

namespace Brivelin.CyCore.Text
{
	using System;

	/// <summary>
	/// Summary description for ChildTextLabelType.
	/// </summary>
	public enum ChildTextLabelType{ PlainText, BaseLine, RoundBoxItemText, RoundBox, Rect,
 // names of another version 010 uses
 Allround = RoundBox,
 // names of another version 024 uses
 Note = PlainText
 }

	/// <summary>
	/// Bit flags; for example ShowItemText with ShowSeparator gives 0x11.
	/// </summary>
	[Flags]
	public enum ChildTextLabelFlags{ ShowItemText = 0x01, AutoItemText = 0x02, ShowItemDescription = 0x04, AutoItemDescription = 0x08, ShowSeparator = 0x10 }

	/// <summary>
	/// Summary description for IChildTextProvider.
	/// </summary>
	public interface IChildTextProvider
	{
		/// <summary>
		/// Each auto value is looked up by the index of the child text.
		/// </summary>
		string GetAutoText(int childTextIndex);
		Vector3 GetAutoPosition(int childTextIndex);
		double GetAutoAngle(int childTextIndex);
		/// <summary>
		/// Horizontal alignment for the child text at that index.
		/// </summary>
		HAlignment GetAutoHAlign(int childTextIndex);
		VAlignment GetAutoVAlign(int childTextIndex);
	}

	/// <summary>
	/// Summary description for IItemTextProvider.
	/// </summary>
	public interface IItemTextProvider
	{
		/// <summary>
		/// The text shown as item text for this object.
		/// </summary>
		string ItemText{ get; set; }
	}
}
