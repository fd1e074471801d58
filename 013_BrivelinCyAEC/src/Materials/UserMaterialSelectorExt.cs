/*
 * Wraps an AECMaterialSelectorExt and passes its selection changes on through a MaterialChanged
 * event of its own. InitMaterialSelector builds the selector, fills the one-entry material list
 * and subscribes to the selector. Until then, AecMaterial returns a clone of AECMaterial.Default,
 * added to the list by the constructor. On each selector change, the handler first stores the
 * selector's material and then raises MaterialChanged. Subscribers can therefore read AecMaterial
 * from inside the event.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyGUI;
using Brivelin.PrilaZo;
using Brivelin.CyAEC.Collections;

namespace Brivelin.CyAEC.Materials
{
	/// <summary>
	/// Custom user control to select a AEC material.
	/// </summary>
	public class UserMaterialSelectorExt : System.Windows.Forms.UserControl
	{
		private AECMaterial mMaterial;
		private AECMaterialSelectorExt mMaterialSelector;
		private System.ComponentModel.IContainer components;

		#region Event implementations
		/// <summary>
		/// Backing delegate for MaterialChanged; it is null while nobody is subscribed.
		/// </summary>
		private EventHandler eventHandler;
		/// <summary>Occurs when the selected material has changed.</summary>
		[Description("Occurs when the user selected another material and the property 'Material' has changed.")]
		public event EventHandler MaterialChanged 
		{
			add
			{
				EventHandler handler;
				// Lock-free update: build the combined delegate from a snapshot, and swap it in
				// only if the field still holds that snapshot.
				EventHandler handlerCurrentValue = eventHandler;
				
				do 
				{
					handler = handlerCurrentValue;
					EventHandler handlerNew = (EventHandler)System.Delegate.Combine(handler, value);
					// CompareExchange returns the field's prior value. If another thread added
					// handler B between the read and this call, that value differs from the
					// snapshot. The loop then repeats with B included, so neither subscription is
					// lost.
					handlerCurrentValue = System.Threading.Interlocked.CompareExchange(ref eventHandler, handlerNew, handler);
				} while (handlerCurrentValue != handler);
			}
			remove
			{
				EventHandler handler;
				EventHandler handlerCurrentValue = eventHandler;
				
				do 
				{
					handler = handlerCurrentValue;
					// Removing a handler that is not subscribed leaves the list unchanged.
					// Removing the last one sets the field back to null.
					EventHandler handlerNew = (EventHandler)System.Delegate.Remove(handler, value);
					handlerCurrentValue = System.Threading.Interlocked.CompareExchange(ref eventHandler, handlerNew, handler);
				} while (handlerCurrentValue != handler);
			}
		}


		/// <summary>This function fires the MaterialChanged event.</summary>
		protected virtual void FireMaterialChanged(System.EventArgs e)
		{
			// With no subscribers, nothing is raised.
			if (eventHandler != null)
				eventHandler(this, e);
		}
		#endregion

		/// <summary>Default Constructor</summary>
		public UserMaterialSelectorExt() : base()
		{
			InitializeComponent();

			mMaterial = AECMaterial.Default.Clone() as AECMaterial;
			// mMaterialList is declared further down, but field initializers run before the
			// constructor body, so it already exists here.
			int x = mMaterialList.Add(mMaterial);
		}

		/// <summary>Gets the selected material.</summary>
		public IAECMaterial AecMaterial
		{
			get
			{
				return mMaterial;
			}
		}

		private Brivelin.CyAEC.Collections.AECMaterialList mMaterialList = new AECMaterialList();

		/// <summary>Initializes the material selector</summary>
		public void InitMaterialSelector(IAECMaterial defaultMaterial)
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UserMaterialSelectorExt));

			// Each call creates, adds and subscribes to a new selector.
			this.mMaterialSelector = new AECMaterialSelectorExt();

			int xloc = 0;
			int yloc = 0;
			this.mMaterialSelector.Location = new System.Drawing.Point(xloc, yloc);


			((System.ComponentModel.ISupportInitialize)(this.mMaterialSelector)).BeginInit();
			this.Controls.Add(this.mMaterialSelector);
			// 
			// mMaterialSelector
			// 
			resources.ApplyResources(this.mMaterialSelector, "MaterialSelector");
			this.mMaterialSelector.Name = "MaterialSelector";
			this.mMaterialSelector.Dock = DockStyle.Fill;
			((System.ComponentModel.ISupportInitialize)(this.mMaterialSelector)).EndInit();

			if (mMaterialSelector != null)
			{
				// With a null default, the list keeps its current entry, which is the
				// constructor's clone on a first call.
				if (defaultMaterial != null)
				{
					// Clearing first keeps exactly one entry, so index 0 below selects the new
					// default.
					this.mMaterialList.Clear();
					mMaterial = defaultMaterial.Clone() as AECMaterial;
					int x = mMaterialList.Add(mMaterial);
				}
				
				this.mMaterialSelector.InitializeSelection(this.mMaterialList, 0);

				this.mMaterialSelector.MaterialChanged += new System.EventHandler(this.MaterialSelectorMaterialChangedEventHandler);
			}
		}

		/// <summary>Event listener for the selector's MaterialChanged event.</summary>
		private void MaterialSelectorMaterialChangedEventHandler(object sender, System.EventArgs e)
		{
			// Any exception from reading the selection or from subscribers is logged; a failing
			// handler still stops later subscribers.
			try
			{
				// Stored as returned, with no clone and no null check, so AecMaterial may become
				// null.
				mMaterial = this.mMaterialSelector.Material;

				FireMaterialChanged(e);// bubble the event up to the parent
			}
			catch (Exception ex)
			{
				Logging.Log(this, "MaterialSelectorMaterialChangedEventHandler", ex, LoggingType.Error);
			}
		}


		protected override void Dispose(bool disposing)
		{
			if(disposing)
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.SuspendLayout();
			// 
			// UserMaterialSelectorExt
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Name = "UserMaterialSelectorExt";
			this.Size = new System.Drawing.Size(341, 150);
			this.ResumeLayout(false);
		}
		#endregion
	}
}
