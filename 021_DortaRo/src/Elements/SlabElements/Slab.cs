using System.Windows.Forms;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.MeltaBex;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Controls;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Public;
using Brivelin.CySolid;
using DortaRo.Elements;
using DortaRo.Elements.BarElements;
using Brivelin.AECPlus.Elements.Common;
using Brivelin.CyNcStruct;
using Brivelin.CyAEC;


namespace DortaRo.Elements.SlabElements
{
	#region //-- Enumeration Slabtype
	/// <summary>
	/// Legt die Lage der Decke fest.
	/// </summary>
	public enum eSlabLocation
	{
		/// <summary>
		/// bottom has the value 0, so a slab whose location is never set is treated as bottom.
		/// Reordering these members changes stored or defaulted values.
		/// </summary>
		bottom, 
		middle,
		top
	}

	/// <summary>
	/// Legt die Sweep-Richtung der Decken fest.
	/// </summary>
	public enum eSlabSweepDirection
	{
		/// <summary>
		/// local_angled has the value 0 and is the default sweep direction. Reordering the members
		/// changes the meaning of stored values.
		/// </summary>
		local_angled,
		global_verticalmiddle,
		// names of another version 010 uses
		SweepDownwards = global_verticalmiddle,
		sweepBack
	}
	#endregion
}
