/*
 * Publishes six static events that all share the (sender, AECEventArgs) signature, each with its
 * own delegate type, plus a static Fire method per event that other code calls to raise it.
 * Because the events are static, a handler attached anywhere receives every raise for the life of
 * the process, and the caller can read returnedData back from the args after a Fire call returns.
 * Five Fire methods do nothing when no handler is attached. The select-change one shows a message
 * box instead.
 */
using Brivelin.CyMath;
using Brivelin.CyGUI.Controls;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyCore;
using Brivelin.CySolid;
using Brivelin.PrilaZo;
using Brivelin.CyAEC;
using Brivelin.MeltaBex;




namespace Brivelin.AECPlus
{
	/// <summary>
	/// Brivelin.AECPlus.AECEvents publish some usefull events
	/// </summary>
	public class AECEvents
	{
		public AECEvents() {}

		#region defining events
		public delegate void OnLineStyleChangeEventHandler(object sender, AECEventArgs args);
		public delegate void OnSelectChangeEventHandler(object sender, AECEventArgs args);
		public delegate void OnInsertObjectEventHandler(object sender, AECEventArgs args);
		public delegate void OnPlaceCncEventHandler(object sender, AECEventArgs args);
		public delegate void OnCreateBoxElementEventHandler(object sender, AECEventArgs args);
		public delegate void OnRafterLetteringEventHandler(object sender, AECEventArgs args);
		#endregion

		#region declaring events
		/// <summary>
		/// Static events hold their subscribers' delegates until they are removed, so every Fire
		/// call reaches all handlers attached so far.
		/// </summary>
		public static event OnLineStyleChangeEventHandler OnLineStyleChange;
		public static event OnSelectChangeEventHandler OnSelectChange;
		public static event OnInsertObjectEventHandler OnInsertObject;
		public static event OnPlaceCncEventHandler OnPlaceCnc;
		public static event OnCreateBoxElementEventHandler OnCreateBoxElement;
		public static event OnRafterLetteringEventHandler OnRafterLettering;
		#endregion

		#region event firing methods
		/// <summary>
		/// Fire OnLineStyleChange
		/// </summary>
		public static void FireOnLineStyleChangeBaseObject(object sender, AECEventArgs args)
		{
			// The null check is required because invoking an event with no handlers throws
			// NullReferenceException.
			if(OnLineStyleChange != null) OnLineStyleChange(sender, args);
		}

		/// <summary>
		/// Fire OnSelectChange
		/// </summary>
		public static void FireOnSelectChangeBaseObject(object sender, AECEventArgs args)
		{
			// With no subscriber, a message box shows a string looked up through ResourceHelper.
			// The dialog result is not used, and the event is not raised.
			if(OnSelectChange == null) 
			{
				System.Windows.Forms.DialogResult res = System.Windows.Forms.MessageBox.Show(Brivelin.AECPlus.ResourceHelper.GetString(A.SL.L(1))); //$NON-NLS-1
				return;
			}
			OnSelectChange(sender, args);
		}

		/// <summary>
		/// Fire OnInsertObject
		/// </summary>
		public static void FireOnInsertBaseObject(object sender, AECEventArgs args)
		{
			if(OnInsertObject != null) OnInsertObject(sender, args);
		}

		/// <summary>
		/// Fire OnPlaceCnc
		/// </summary>
		public static void FireOnPlaceCnc(object sender, AECEventArgs args)
		{
			if(OnPlaceCnc != null) OnPlaceCnc(sender, args);
		}

		/// <summary>
		/// Fire OnCreateBoxElement
		/// </summary>
		public static void FireOnCreateBoxElement(object sender, AECEventArgs args)
		{
			if(OnCreateBoxElement != null) OnCreateBoxElement(sender, args);
		}

		/// <summary>
		/// Fire OnRafterLettering
		/// </summary>
		public static void FireOnRafterLettering(object sender, AECEventArgs args)
		{
			if(OnRafterLettering != null) OnRafterLettering(sender, args);
		}
		#endregion
	}
}
