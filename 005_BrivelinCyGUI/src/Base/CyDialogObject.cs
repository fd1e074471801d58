/*
 * Holds the data a dialog edits and runs the dialog round trip. ShowDialog picks a list or tree
 * dialog from the first data object's preference. AddDialogPages hands a copy of the data to each
 * item that provides pages. ApplyDataToObject copies edited values back by position or by
 * DataIndex. Serialization keeps only the data list and version, and Dispose disposes each data
 * item.
 */
using System;
using System.Windows.Forms;
using System.Collections;
using System.Runtime.Serialization;
using Brivelin.PrilaZo;


namespace Brivelin.CyGUI.Base
{
	[Serializable]
	public abstract class CyDialogObject : ICyDialogObject, ICyDialogService, IDisposable, ISerializable
	{
		protected CyDialogDataList dataObjects;
		/// <summary>
		/// Stays null unless a derived class fills it; HasFellowObjects checks for null.
		/// </summary>
		protected CyDialogFellowObjectList fellowObjects;
		protected int objectVersion;

		public CyDialogObject() : base()
		{
			this.dataObjects = new CyDialogDataList(this, 1);
			this.objectVersion = 0;
		}

		public CyDialogObject(CyDialogObject source) : base()
		{
			// The data list is copied the same way as a deep copy in GetDataFromObject, and fellow
			// objects are cloned only when present.
			this.dataObjects = source.dataObjects.Copy();
			this.fellowObjects = source.fellowObjects == null ? null : (CyDialogFellowObjectList) source.fellowObjects.Clone();
			this.objectVersion = source.objectVersion;
		}

		protected CyDialogObject(SerializationInfo info, StreamingContext context)
		{
			// Only data and version are restored, matching the keys GetObjectData writes, so
			// fellowObjects stays null.
			this.dataObjects = (CyDialogDataList) info.GetValue("dataObjects", typeof(CyDialogDataList));
			this.objectVersion = (int) info.GetValue("objectVersion", typeof(int));
		}
				

		/// <summary>
		/// Returns a copy of the data objects for this object.
		/// </summary>
		public CyDialogDataList DataObjects
		{
			// The field itself is returned; GetDataFromObject is where copies are made.
			get { return this.dataObjects; }
		}


		public virtual Type DialogType
		{
			get { return null; }
		}


		public virtual string DialogTitle
		{
			get { return ResourceHelper.GetString(ResourceIDs.DlgTitle); }
		}


		public System.Windows.Forms.DialogResult ShowDialog()
		{
			// With no owner given, all seven listed buttons are enabled.
			DialogCreateFlags createFlags = DialogCreateFlags.ApplyButton | DialogCreateFlags.DefaultButton |
											DialogCreateFlags.HelpButton | DialogCreateFlags.PresetNewButton |
											DialogCreateFlags.PresetOpenButton | DialogCreateFlags.PresetSaveButton |
											DialogCreateFlags.Preview3DButton;

			IWin32Window owner = null;

			return this.ShowDialog(owner, createFlags);
		}


		public System.Windows.Forms.DialogResult ShowDialog(IWin32Window owner)
		{
			DialogCreateFlags createFlags = DialogCreateFlags.ApplyButton | DialogCreateFlags.DefaultButton |
											DialogCreateFlags.HelpButton | DialogCreateFlags.PresetNewButton |
											DialogCreateFlags.PresetOpenButton | DialogCreateFlags.PresetSaveButton |
											DialogCreateFlags.Preview3DButton;

			return this.ShowDialog(owner, createFlags);
		}

		public System.Windows.Forms.DialogResult ShowDialog(IWin32Window owner, DialogCreateFlags createFlags)
		{
			return this.ShowDialog(owner, createFlags, 0);
		}

		public System.Windows.Forms.DialogResult ShowDialog(IWin32Window owner, DialogCreateFlags createFlags, int preselectPageNode)
		{
			CyPageDialog dialog = null;

			// Data preferring neither list nor tree leaves dialog null, so Abort is returned
			// without showing anything. With no data, a list dialog is used.
			if(this.dataObjects.Count > 0)
			{
				if(this.dataObjects[0].PreferedPageDialog == PageDialogType.ListDialog)
					dialog = new CyListDialog(createFlags);
				else if(this.dataObjects[0].PreferedPageDialog == PageDialogType.TreeDialog)
					dialog = new CyTreeDialog(createFlags);
			}
			else
			{
				dialog = new CyListDialog(createFlags);
			}

			if(dialog != null)
				return dialog.ShowDialog(owner, this, preselectPageNode);

			return DialogResult.Abort;
		}
		

		public virtual String GetTypeName(TypeNameCase nameCase) 
		{
			switch(nameCase)
			{
				case TypeNameCase.Singular:
					return ResourceHelper.GetString(ResourceIDs.TypeNameSingular);
				case TypeNameCase.Plural:
					return ResourceHelper.GetString(ResourceIDs.TypeNamePlural);
				case TypeNameCase.Genitive:
					return ResourceHelper.GetString(ResourceIDs.TypeNameGenitive);
				default:
					// Any other case falls back to the singular name.
					return ResourceHelper.GetString(ResourceIDs.TypeNameSingular);
			}
		}

		public virtual IList PreparePageDialog(CyDialogPageArgs args)
		{
			// Logs an error and returns null when args or its PageDialog is missing.
			if(args == null || args.PageDialog == null)
			{
				Logging.Log(this, "CyDialogObject.PreparePageDialog", "Invalid PageDialog", LoggingType.Error);
				return null;
			}
			else
				return this.AddDialogPages(args);
		}

		public virtual IList AddDialogPages(CyDialogPageArgs args)
		{
			// Pages work on this copy, deep or shallow per args. The returned list keeps the order
			// of dataObjects, which the list overload of ApplyDataToObject relies on.
			IList data = this.GetDataFromObject(args.DeepCopyDataObjects);

			foreach(CyDialogData d in data)
			{
				if(d is ICyDialogPageProvider)
				    ((ICyDialogPageProvider) d).AddDialogPages(args);
			}

			return data;
		}


		public virtual IList GetDataFromObject(bool deepCopyDataObjects)
		{
			if(deepCopyDataObjects == true)
				return this.dataObjects.Copy();
			else
				return (CyDialogDataList) this.dataObjects.Clone();
		}

		public virtual bool ApplyDataToObject(IList modifiedDataObjects, CyDialogChangeEventArgs eventArgs)
		{
			// A null list or a count mismatch returns false before any value is copied.
			if(modifiedDataObjects == null || modifiedDataObjects.Count != this.dataObjects.Count)
				return false;

			for(int i = 0; i < modifiedDataObjects.Count; i++)
				this.dataObjects[i].CopyValuesFrom(modifiedDataObjects[i] as CyDialogData);
			return true;
		}

		public virtual bool ApplyDataToObject(CyDialogData modifiedData, CyDialogChangeEventArgs eventArgs)
		{
			// DataIndex picks the target, and only 0 to Count - 1 is accepted.
			if(modifiedData == null || modifiedData.DataIndex < 0 || modifiedData.DataIndex >= this.dataObjects.Count)
				return false;

			this.dataObjects[modifiedData.DataIndex].CopyValuesFrom(modifiedData);
			return true;
		}

		public virtual bool InitializeUpdate()
		{
			return true;
		}

		public virtual void FinalizeUpdate(bool initializeResult)
		{
		}


		public virtual bool HasFellowObjects
		{
			get 
			{
				return this.fellowObjects != null && this.fellowObjects.Count > 0;
			}
		}


		public virtual CyDialogFellowObjectList FellowObjects
		{
			get
			{
				// Callers get a read-only wrapper, not the list itself.
				return CyDialogFellowObjectList.ReadOnly(this.fellowObjects);
			}
		}


		
		#region IDisposable implementation.

	    protected virtual void Dispose(bool disposing) 
        {	
			// Data items are disposed once and only on explicit disposal, though disposed is set
			// either way.
			if (!this.disposed) 
			{
				if(disposing) 
				{
					foreach(CyDialogData cd in this.dataObjects)
					{
						cd.Dispose();
					}
				}
			}
	
			this.disposed = true;
		}
		
		public void Dispose() 
		{
			this.Dispose(true);
		}
        #endregion

		#region ISerializable Members

		public virtual void GetObjectData(SerializationInfo info,
										  StreamingContext context) 
		{
			// These key names must match the deserialization constructor.
			info.AddValue("dataObjects", this.dataObjects);
			info.AddValue("objectVersion", this.objectVersion);
		}

		#endregion


		#region Members

		private bool disposed = false;

		#endregion

	} // end of class CyDialogObject

	#region Event Arguments

	/// <summary>
	/// The one-argument constructor leaves parent and data null; the CyDialogPageArgs constructor
	/// leaves data null.
	/// </summary>
	public class AddDialogPagesEventArgs : System.EventArgs
	{
		private CyPageDialog pageDialog;
		private CyPageNode parentPageNode;
		private System.Collections.IList dataObjects;

		public AddDialogPagesEventArgs(CyPageDialog pageDialog) : this(pageDialog, null, null)
		{
		}
		
		public AddDialogPagesEventArgs(CyDialogPageArgs pageArgs) : this(pageArgs.PageDialog, pageArgs.ParentPageNode, null)
		{
		}


		public AddDialogPagesEventArgs(CyPageDialog pageDialog,
									   CyPageNode parentPageNode,
									   System.Collections.IList dataObjects)
		{
			this.pageDialog = pageDialog;
			this.parentPageNode = parentPageNode;
			this.dataObjects = dataObjects;
		}


		public CyPageDialog PageDialog
		{
			get { return this.pageDialog; }
		}


		public CyDialogPageContainer PageContainer
		{
			// Read through the dialog on each access rather than stored.
			get { return this.pageDialog.PageContainer; }
		}


		public CyPageNode ParentPageNode
		{
			get { return this.parentPageNode; }
		}


		public System.Collections.IList DataObjects
		{
			get { return this.dataObjects; }
		}

	} // end of class AddDialogPagesEventArgs

	#endregion

} // end of namespace Brivelin.CyGUI.Base
