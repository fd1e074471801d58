/*
 * Carries why a dialog change was raised, plus an optional update level, payload, tag and the
 * event args that triggered it. CyDialog passes it to OnDialogMayChanged with the FinishingDialog
 * or ApplyData reason, wrapping the finishing or click args.
 */
namespace Brivelin.CyGUI.Base
{
	using System;

	public class CyDialogChangeEventArgs : EventArgs
	{
		#region Members

		private DialogChangeReason m_reason;
		private Int32 m_updateLevel;
		private Object m_data;
		private Object m_tag;

		private EventArgs m_eventArgs;

		/// <summary>
		/// Update levels; 0 means unspecified and every constructor starts there. No code shown
		/// compares them.
		/// </summary>
		public const Int32 UpdateLevelUnspecified = 0;
		public const Int32 UpdateLevelLow = 100;
		public const Int32 UpdateLevelMedium = 300;
		public const Int32 UpdateLevelHigh = 500;

		#endregion Members

		public CyDialogChangeEventArgs()
		{
			m_reason = DialogChangeReason.Unknown;
			m_updateLevel = UpdateLevelUnspecified;
			m_data = null;
			m_tag = null;

			m_eventArgs = null;
		}

		public CyDialogChangeEventArgs(DialogChangeReason reason, Object data)
		{
			m_reason = reason;
			m_updateLevel = UpdateLevelUnspecified;
			m_data = data;
			m_tag = null;

			m_eventArgs = null;
		}

		/// <summary>
		/// Called with an EventArgs argument, overload resolution picks this constructor over the
		/// Object one, so the args land in InnerEventArgs, not Data.
		/// </summary>
		public CyDialogChangeEventArgs(DialogChangeReason reason, EventArgs embeddedDialogEventArgs)
		{
			m_reason = reason;
			m_updateLevel = UpdateLevelUnspecified;
			m_data = null;
			m_tag = null;

			m_eventArgs = embeddedDialogEventArgs;
		}

		public DialogChangeReason Reason
		{
			get { return m_reason; }
			set { m_reason = value; }
		}

		public Int32 UpdateLevel
		{
			get { return m_updateLevel; }
			set { m_updateLevel = value; }
		}

		public Object Data
		{
			get { return m_data; }
			set { m_data = value; }
		}

		public Object Tag
		{
			get { return m_tag; }
			set { m_tag = value; }
		}

		public EventArgs InnerEventArgs
		{
			get { return m_eventArgs; }
		}
	}
}
