using System;
using System.Collections;
using System.ComponentModel;
using System.Data;
using System.Runtime.Serialization;
using System.Windows.Forms;

using Brivelin.CyGUI;
using Brivelin.CyGUI.Controls;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;

using Brivelin.CyMath;
using Brivelin.MeltaBex;

namespace Brivelin.CyGUI.Base
{
	/// <summary>
	///   <para>Represents the data behind a <see cref="CyDialog"/>.</para>
	///   <note type="note">
	///     Objects that derive from this class will enable them to be created into dialogs.
	///     Dialogs will enable the user to modify the object with an easy GUI, and previewing
	///     its result.
	///   </note>
	/// </summary>
	[Serializable]
	public abstract class CyDialogData
		:
		ICloneable,
		IDisposable,
		ISerializable,
		IDeserializationCallback,
		ICyDialogService,
        ICyConfigCategoryProvider,
        ICopyable<CyDialogData>
	{
		private object	parent;
		private int		dataIndex;
		private	bool	changing,
						changed,
						validated = true;
		private IList	dialogDataObjects;
		private int		dataVersion;
		private bool	disposed;

		protected PageDialogType preferedPageDialog;

		/// <summary>
		///   <para>Constructor.</para>
		/// </summary>
		public CyDialogData()
		{
			dataVersion = 0;
		}

		/// <summary>
		///   <para>Copy constructor.</para>
		/// </summary>
		/// <param name="source">Data object to copy the public preferences from.</param>
		public CyDialogData(CyDialogData source)
		{
			parent = source.parent;
			dataIndex = source.dataIndex;
			changing = source.changing;
			changed = source.changed;
			validated = source.validated;
			// Only the list reference is copied, so the copy and the source share one list and
			// changes to it show in both.
			dialogDataObjects = source.dialogDataObjects;
			preferedPageDialog = source.preferedPageDialog;
			dataVersion = source.dataVersion;
		}

		/// <summary>
		///   <para>Copy values to specified object.</para>
		/// </summary>
		/// <param name="destination">Destination object.</param>
		public abstract void CopyValuesTo(CyDialogData destination);

		#region Serialization

		/// <summary>
		///   <para>Initializes a new instance of the <see cref="CyDialogData"/> class with
		///   specified serialization information and streaming context.</para>
		/// </summary>
		/// <param name="info">Serialization information.</param>
		/// <param name="context">Streaming context.</param>
		protected CyDialogData(SerializationInfo info,
			StreamingContext context)
		{
            // These two keys must match the names written in GetObjectData. Every other field
            // keeps its initializer or default here: validated is true, parent and the list are
            // null, and the index is 0.
            preferedPageDialog =
				(PageDialogType)info.GetValue("PreferedPageDialog", typeof(PageDialogType));
            dataVersion = (int)info.GetValue("DataVersion", typeof(int));
		}
				
		#endregion

		#region Event handling

		#region DialogRequest

		/// <summary>
		///   <para>Occurs when this dialog requests different tasks to this dialog.</para>
		/// </summary>
		[Description("May be fired by this data object to perform different tasks on the parent page dialog.")]
		[Category("CyDialogData")]
		public event CyDialogRequestEventHandler DialogRequest;

		#endregion

		#region UpdateDialog

		/// <summary>
		///   <para>Occurs when the dialog needs to be updated after its data has been changed.</para>
		/// </summary>
		[Description("Occurs when the dialog needs to be updated after its data has been changed.")]
		[Category("CyDialogData")]
		public event CyUpdateDialogEventHandler UpdateDialog;

		#endregion

		#region UpdateDialogUI

		/// <summary>
		///   <para>Occurs when the dialog's UI needs to be updated.</para>
		/// </summary>
		[Description("Occurs when the dialog's UI needs to be updated.")]
		[Category("CyDialogData")]
		public event CyUpdateDialogEventHandler UpdateDialogUI;

		#endregion

		#region AppliedToObject

		/// <summary>
		///   <para>Occurs after this data object has been applied to its parent object.</para>
		/// </summary>
		[Description("Occurs after this data object has been applied to its parent object.")]
		[Category("CyDialogData")]
		public event CyUpdateDialogEventHandler AppliedToObject;

		#endregion

		#region AppliedToData

		/// <summary>
		///   <para>Occurs after this data object has been applied to itself.</para>
		/// </summary>
		[Description("Occurs after this data object has been applied to itself.")]
		[Category("CyDialogData")]
		public event CyUpdateDialogEventHandler AppliedToData;

		#endregion

		#region Internal events

		/// <summary>
		///   <para>Fire <see cref="UpdateDialog"/> event.</para>
		/// </summary>
		protected virtual void FireUpdateDialog(System.EventArgs e)
		{
			if (UpdateDialog != null)
				UpdateDialog(this, null);
            // The argument is typed EventArgs, so this calls the EventArgs overload that refreshes
            // previews and resets the state flags, not the object overload that raises
            // AppliedToObject.
            OnFireUpdateDialog(e);
		}

		protected virtual void FireUpdateDialogUI()
		{
			if (UpdateDialogUI != null)
				UpdateDialogUI(this, null);
		}

		/// <summary>
		/// Raises AppliedToObject first on the entry at this object's DataIndex in the target's
		/// data list, then on this instance. If the target is not an ICyDialogObject, only this
		/// instance's handlers run.
		/// </summary>
		internal void OnFireUpdateDialog(object target)
		{
			var dialogDataObjectProvider = target as ICyDialogObject;

			if (dialogDataObjectProvider != null)
			{
				var dialogDataObjects = dialogDataObjectProvider.GetDataFromObject(false);
				// This guards against a negative or stale index when the target's list is shorter
				// than expected.
				if (dataIndex >= 0 && dataIndex < dialogDataObjects.Count)
				{
					var dataObject = dialogDataObjects[dataIndex] as CyDialogData;
					if (dataObject != null && dataObject.AppliedToObject != null)
						dataObject.AppliedToObject(this, new CyUpdateDialogEventArgs(target));
				}
			}

			if (AppliedToObject != null)
				AppliedToObject(this, new CyUpdateDialogEventArgs(target));
		}

        internal void OnFireUpdateDialog()
        {
            if (AppliedToData != null)
                AppliedToData(this, new CyUpdateDialogEventArgs());
        }

		/// <summary>
		///   <para>Fire <see cref="DialogRequest"/> event.</para>
		/// </summary>
		protected virtual void FireDialogRequest(CyDialogRequestEventArgs eventArgs)
		{
			if (DialogRequest != null)
				DialogRequest(this, eventArgs);
		}

		#endregion

		#endregion

		#region Methods

		#region public

		/// <summary>
		///   <para>Retrieves the first data object of the specified type contained in the
		///   <see cref="DialogDataObjects"/>.</para>
		/// </summary>
		/// <param name="dataType">The type of the data being retrieved.</param>
		/// <returns>The first object of the specified type; otherwise, <c>null</c>.</returns>
		public CyDialogData GetDialogDataByType(Type dataType)
		{
			// Only exact type matches count, so subclasses of dataType are not returned. A null
			// list gives null.
			if (dialogDataObjects != null)
				foreach (var dataObject in dialogDataObjects)
					if (dataObject.GetType() == dataType)
						return dataObject as CyDialogData;

			return null;
		}

		/// <summary>
		///   <para>Invokes a specified dialog event.</para>
		/// </summary>
		/// <param name="eventType">The type of the event being fired.</param>
		/// <param name="target">The target object the event.</param>
		/// <param name="eventArgs">Required parameter, not always necessary.</param>
		public void InvokeEvent(DialogDataEventType eventType, object target, EventArgs eventArgs)
		{
			switch (eventType)
			{
				case DialogDataEventType.AppliedToData:
					OnFireUpdateDialog(); break;

				case DialogDataEventType.AppliedToObject:
					// With target typed as object, this calls the object overload, which raises
					// AppliedToObject.
					OnFireUpdateDialog(target); break;

				case DialogDataEventType.DialogRequest:
					// Any arguments that are not CyDialogRequestEventArgs reach the handlers as
					// null.
					FireDialogRequest(eventArgs as CyDialogRequestEventArgs); break;

				case DialogDataEventType.UpdateDialog:
					FireUpdateDialog(eventArgs); break;

				case DialogDataEventType.UpdateDialogUI:
					FireUpdateDialogUI(); break;
			}
		}

		internal protected virtual void OnWrittenDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
		}
		#endregion

		#endregion

		#region Properties

		/// <summary>
		///   <para>Gets or sets the parent object of the data.</para>
		/// </summary>
		public object Parent
		{
			get { return parent; }
			set { parent = value; }
		}

		/// <summary>
		///   <para>Gets or sets the whether changes are being made.</para>
		/// </summary>
		public bool Changing
		{
			get { return changing; }
			set { changing = value; }
		}

		/// <summary>
		///   <para>Gets or sets the whether changes have just been made.</para>
		/// </summary>
		public bool Changed
		{
			get { return changed; }
			set
			{
				// UpdateDialogUI fires only on a real transition, so assigning the same value
				// twice raises it once.
				if (changed != value)
				{
					changed = value;
					FireUpdateDialogUI();
				}
			}
		}

		/// <summary>
		///   <para>Gets or sets the whether the data has been validated.</para>
		/// </summary>
		public bool Validated
		{
			get { return validated; }
			set { validated = value; }
		}

		/// <summary>
		///   <para>Gets the prefered type of page dialog.</para>
		/// </summary>
		public PageDialogType PreferedPageDialog
		{
			get { return preferedPageDialog; }
		}

		/// <summary>
		///   <para>Gets or sets the data index.</para>
		/// </summary>
		public int DataIndex
		{
			get { return dataIndex; }
			set { dataIndex = value; }
		}

		/// <summary>
		///   <para>Gets or sets the dialog data objects.</para>
		/// </summary>
		public IList DialogDataObjects
		{
            get { return dialogDataObjects; }
			set { dialogDataObjects = value; }
		}

		/// <summary>
		///   <para>Gets or sets the version of the data object.</para>
		/// </summary>
		protected int DataVersion
		{
			get { return dataVersion; }
			// The setter never lowers the version: with version 3, assigning 2 leaves 3 and
			// assigning 5 gives 5.
			set { dataVersion = Util.Max(dataVersion, value); }
		}

		/// <summary>
		///   <para>Gets the type of the dialog that this object is represented with.</para>
		/// </summary>
		/// <remarks>
		///   This property will return <c>null</c> if <see cref="ICyDialogPageProvider"/>
		///   is implemented.
		/// </remarks>
		public virtual Type DialogType
		{
			get { return null; }
		}

		/// <summary>
		///   <para>Gets the title of the dialog.</para>
		/// </summary>
		public virtual string DialogTitle
		{
			get { return ResourceHelper.GetString("CyDialogData_Title"); }
		}

		#endregion

		#region Other methods

		public virtual DialogResult ShowDialog()
		{
			// The parameterless overload shows an unowned dialog with the full default button set.
			return ShowDialog(null, DialogCreateFlags.ApplyButton | DialogCreateFlags.DefaultButton
				| DialogCreateFlags.HelpButton | DialogCreateFlags.PresetNewButton
				| DialogCreateFlags.PresetOpenButton | DialogCreateFlags.PresetSaveButton
				| DialogCreateFlags.Preview3DButton);
		}

		public DialogResult ShowDialog(IWin32Window owner)
		{
			return ShowDialog(owner, DialogCreateFlags.ApplyButton | DialogCreateFlags.DefaultButton
				| DialogCreateFlags.HelpButton | DialogCreateFlags.PresetNewButton
				| DialogCreateFlags.PresetOpenButton | DialogCreateFlags.PresetSaveButton
				| DialogCreateFlags.Preview3DButton);
		}

		public DialogResult ShowDialog(IWin32Window owner, DialogCreateFlags createFlags)
		{
			DialogResult retv;

			// A page provider always gets a multi-page dialog, even if DialogType is also
			// overridden.
			if (this is ICyDialogPageProvider)
			{
				// Multiple page dialog.
				CyPageDialog dialog;

				switch (preferedPageDialog)
				{
					// Any unrecognised page dialog type falls back to the list dialog.
					default:
					case PageDialogType.ListDialog:
						dialog = new CyListDialog(createFlags);
						break;

					case PageDialogType.TreeDialog:
						dialog = new CyTreeDialog(createFlags);
						break;
				}

				try
				{
					retv = dialog.ShowDialog(owner, this);
				}
				finally
				{
					dialog.Dispose();
				}
			} else if (DialogType != null)
			{	// Single dialog.
				// DialogType must be a CyDialog subclass with a public parameterless constructor.
				// Otherwise the cast or the activator throws.
				using (CyDialog singleDialog = (CyDialog)Activator.CreateInstance(this.DialogType))
					retv = singleDialog.ShowDialog(owner, this);
			}
			else
			{	// No dialog.
				// Abort tells callers that this data has no editor to show.
				retv = DialogResult.Abort;
			}

			return retv;
		}

		#endregion

		#region ICyConfigCategoryProvider members

		public virtual string GetCategoryName(CyConfigCategoryType type)
		{
			return GlobalConfig.GetCategoryName(type, this);
		}

		#endregion

		public virtual void CopyValuesFrom(CyDialogData source)
		{
			if (source == null)
				throw new BaseArgumentNullException("source");

			// Copying onto itself is skipped. Otherwise the source's CopyValuesTo decides what is
			// copied, so the source's concrete type governs the copy.
			if (source == this)
				return;

			source.CopyValuesTo(this);
		}
    
        #region Cloning
        public abstract object Clone();
        #endregion

		internal void OnFireUpdateDialog(EventArgs e)
		{
			var previewProvider = this as ICyDialogPreviewProvider;
			if (previewProvider != null)
			{
				// A class may implement both preview interfaces, and then both are updated.
				// Arguments of any other type are passed on as null.
				if (e != null && e is CyDialogChangeEventArgs)
				{
					previewProvider.UpdatePreviewObject(e as CyDialogChangeEventArgs);
				} else
				{
					previewProvider.UpdatePreviewObject(null);
				}
			}

			var previewUpdater = this as ICyDialogPreviewUpdater;
			if (previewUpdater != null)
			{
				if (e != null && e is CyDialogChangeEventArgs)
				{
					previewUpdater.UpdatePreviewObject(e as CyDialogChangeEventArgs);
				} else
				{
					previewUpdater.UpdatePreviewObject(null);
				}
			}

			// Previews are updated before the flags change. Changed raises UpdateDialogUI only
			// when it was false before this call.
			Changing = false;
			Changed = true;
			Validated = true;
		}

		#region IDisposable Members

		protected virtual void Dispose(bool disposing)
		{
			// Only the flag is set here; derived classes release their own resources in an
			// override.
			disposed = true;
		}

		public void Dispose()
		{
			Dispose(true);
		}

		#endregion

		#region ISerializable Members

		public virtual void GetObjectData(SerializationInfo info,
			StreamingContext context)
		{
			// The keys must stay in step with the serialization constructor, which reads exactly
			// these two.
			info.AddValue("PreferedPageDialog", (object)preferedPageDialog);
			info.AddValue("DataVersion", dataVersion);
		}

		#endregion

		#region IDeserializationCallback Members

		public virtual void OnDeserialization(object sender)
		{
		}

		#endregion
	}
}
