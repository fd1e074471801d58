/*
 * Lets the user enter an angle and a length and, on OK, moves a 3D point passed in by the caller
 * by that polar offset in the x-y plane. The two numeric editors feed angle and len through
 * UpdateDialogData. OnFinishingDialog then computes the new position and writes it into point,
 * while pointBackup keeps a clone of the starting point. A static event tells subscribers about
 * the init step, each editor change and the finish, and passes along the objectTool given to the
 * constructor.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.PrilaZo;
using Infragistics.Win;
using Infragistics.Win.Misc;

namespace Brivelin.CyGUI {
	/// <summary>
	/// Summary description for EditAngleAndLengthDialog.
	/// </summary>
	public class EditAngleAndLengthDialog : CyDialog {
		/// <summary>
		/// This form leaves point and pointBackup null, so UpdateDialogData returns NoOperation and
		/// pressing OK ends with e.Cancel set.
		/// </summary>
		public EditAngleAndLengthDialog () : base (DialogCreateFlags.HelpButton) {
			InitializeComponent ();
			initiallyFocusedControl = numericStepHeight;
		}

		public EditAngleAndLengthDialog (Vector3 point, double angle, double length) : this (){
			this.point = point;
			pointBackup = (Vector3)point.Clone ();
			this.len = length;
			this.angle = angle;
		}

		public EditAngleAndLengthDialog (Vector3 point, double angle, double length, object objectTool) : this () {
			this.point = point;
			this.len = length;
			this.angle = angle;
			this.objectTool = objectTool;
			// The init event is raised from inside the constructor, before pointBackup is set. It
			// reaches every subscriber of the static event, not only one tied to this dialog.
			if (OnEditAngleAndLengthDialogEvent != null)
				OnEditAngleAndLengthDialogEvent (this, new EventHandlerArgs (eEventType.init, objectTool, this.point, null));
			pointBackup = (Vector3)point.Clone ();
		}

		protected override void Dispose(bool disposing) {
			if (disposing) {
				if (components != null) {
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// sets the Title for the Dialog
		/// </summary>
		public string Title {
			set {this.Text = value;}
		}

		public Vector3 Point3D {
			// Returns the clone taken at construction, so it still holds the starting point after
			// OK has moved point.
			get {return pointBackup;}
			set {pointBackup = value;}
		}

		public double Angle {
			get {return angle;}
			set {angle = value;}
		}

		public double Length {
			get {return len;}
			set {len = value;}
		}
		


		#region UpdateDialogData
		
		/// <summary>
		/// Updates the dialog data either to or from the dialog/control
		/// </summary>
		protected override UpdateDialogDataResult UpdateDialogData (bool updateDialogData) {
			// The flag guards against re-entry. If writing an editor's Value raises ValueChanged,
			// the nested UpdateDialogData(true) returns NoOperation instead of overwriting angle
			// or len with a half-updated pair.
			if ((updatingDialogData) || (pointBackup == null))
				return UpdateDialogDataResult.NoOperation;
			updatingDialogData = true;

			UpdateDialogDataResult result;
			if (updateDialogData) {
				// Transfer data from the dialog controls to the backup (for error checking, then later into the properties)
				angle = numericOrientationZ.Value;
				len = numericStepHeight.Value;
				result = UpdateDialogDataResult.DataValidated;
			}
			else {
				// transfer data the other way round ;)
				numericOrientationZ.Value = angle;
				numericStepHeight.Value = len;
				result = UpdateDialogDataResult.DialogUpdated;
			}
			// Clear the flag
			updatingDialogData = false;
			return result;
		}
		#endregion


		#region OnFinishingDialog

		protected override void OnFinishingDialog (object sender, CyFinishDialogEventArgs e) {
			base.OnFinishingDialog (sender, e);

			// Only do things if "Ok" was clicked
			if (e.Result != DialogResult.OK) {
				if (OnEditAngleAndLengthDialogEvent != null)
					OnEditAngleAndLengthDialogEvent (this, new EventHandlerArgs (eEventType.finished, objectTool, null, e));
				return;
			}

			// Validate and transfer settings from the main dialog to the respecting values if possible
			if (UpdateDialogData (true) == UpdateDialogDataResult.DataValidated) {
				// Adds a polar offset to the current point and forces z to 0. For point (1, 2, 5),
				// angle 0 and length 3 the result is (1 + 3, 2 + 0, 0) = (4, 2, 0).
				Vector3 newVector = new Vector3 (this.point.x + Util.Cos (angle) * len, this.point.y + Util.Sin (angle) * len, 0);
				// Writes into the existing point object rather than replacing the reference, so a
				// caller holding that Vector3 sees the new coordinates.
				point.CopyValuesFrom (newVector);
			}
			else
				e.Cancel = true;
			
			// This event is raised both after a validated OK and after a cancelled one. Handlers
			// can tell the two apart through args.e.Cancel.
			if (OnEditAngleAndLengthDialogEvent != null)
				OnEditAngleAndLengthDialogEvent (this, new EventHandlerArgs (eEventType.finished, objectTool, point, e));
		}

		#endregion

		#region Event Handling

		public enum eEventType {
			nothing,
			init,
			changeCoordinate,	// Koordinate wurde verändert
			finished			// Events benachrichtigen, dass Prozess beendet wurde
		}

		public class EventHandlerArgs {
			public eEventType type;
			public object objectTool;
			public Vector3 orig3D;
			public CyFinishDialogEventArgs e;

			public EventHandlerArgs (eEventType t, object o, Vector3 v3, CyFinishDialogEventArgs e) {
				this.type = t;
				this.objectTool = o;
				this.orig3D = v3;
				this.e = e;
			}
		}

		public delegate void EditAngleAndLengthDialogEventHandler (object sender, EventHandlerArgs args);
		/// <summary>
		/// The event is static, so a handler attached here gets events from every instance. The
		/// constructor's init event only reaches handlers that are already attached.
		/// </summary>
		public static event EditAngleAndLengthDialogEventHandler OnEditAngleAndLengthDialogEvent = null;

		private void ValueChangedHandler (object sender, EventArgs e) {
			// The result is not checked. The changeCoordinate event carries no point, so handlers
			// read the new values through the dialog's Angle and Length properties.
			UpdateDialogDataResult ndhr = UpdateDialogData (true);

			if (OnEditAngleAndLengthDialogEvent != null)
				OnEditAngleAndLengthDialogEvent (this, new EventHandlerArgs (eEventType.changeCoordinate, objectTool, null, null));
		}

		#endregion

		/// <summary>
		/// Both editors accept -1000 to 1000, start at 1 and share ValueChangedHandler.
		/// numericStepHeight holds the length and numericOrientationZ holds the angle.
		/// </summary>
		private void InitializeComponent() {
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(EditAngleAndLengthDialog));
			this.groupBoxCoordinates = new Infragistics.Win.Misc.UltraGroupBox();
			this.labelStepHeight = new System.Windows.Forms.Label();
			this.numericStepHeight = new Brivelin.CyGUI.Controls.NumericEditor();
			this.numericOrientationZ = new Brivelin.CyGUI.Controls.NumericEditor();
			this.labelOrientationZ = new System.Windows.Forms.Label();
			((System.ComponentModel.ISupportInitialize)(this.groupBoxCoordinates)).BeginInit();
			this.groupBoxCoordinates.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.numericStepHeight)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.numericOrientationZ)).BeginInit();
			this.SuspendLayout();
			// 
			// groupBoxCoordinates
			// 
			this.groupBoxCoordinates.Controls.Add(this.labelStepHeight);
			this.groupBoxCoordinates.Controls.Add(this.numericStepHeight);
			this.groupBoxCoordinates.Controls.Add(this.numericOrientationZ);
			this.groupBoxCoordinates.Controls.Add(this.labelOrientationZ);
			resources.ApplyResources(this.groupBoxCoordinates, "groupBoxCoordinates");
			this.groupBoxCoordinates.Name = "groupBoxCoordinates";
			// 
			// labelStepHeight
			// 
			resources.ApplyResources(this.labelStepHeight, "labelStepHeight");
			this.labelStepHeight.Name = "labelStepHeight";
			// 
			// numericStepHeight
			// 
			this.numericStepHeight.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.numericStepHeight, "numericStepHeight");
			this.numericStepHeight.MaxValue = 1000;
			this.numericStepHeight.MinValue = -1000;
			this.numericStepHeight.Name = "numericStepHeight";
			this.numericStepHeight.Value = 1;
			this.numericStepHeight.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
			this.numericStepHeight.ValueChanged += new System.EventHandler(this.ValueChangedHandler);
			// 
			// numericOrientationZ
			// 
			this.numericOrientationZ.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.numericOrientationZ, "numericOrientationZ");
			this.numericOrientationZ.MaxValue = 1000;
			this.numericOrientationZ.MinValue = -1000;
			this.numericOrientationZ.Name = "numericOrientationZ";
			this.numericOrientationZ.Value = 1;
			this.numericOrientationZ.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Angle;
			this.numericOrientationZ.ValueChanged += new System.EventHandler(this.ValueChangedHandler);
			// 
			// labelOrientationZ
			// 
			resources.ApplyResources(this.labelOrientationZ, "labelOrientationZ");
			this.labelOrientationZ.Name = "labelOrientationZ";
			// 
			// EditAngleAndLengthDialog
			// 
			resources.ApplyResources(this, "$this");
			this.Controls.Add(this.groupBoxCoordinates);
			this.Name = "EditAngleAndLengthDialog";
			this.Controls.SetChildIndex(this.groupBoxCoordinates, 0);
			((System.ComponentModel.ISupportInitialize)(this.groupBoxCoordinates)).EndInit();
			this.groupBoxCoordinates.ResumeLayout(false);
			this.groupBoxCoordinates.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.numericStepHeight)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.numericOrientationZ)).EndInit();
			this.ResumeLayout(false);

		}
		
		#region Member variables

		private object objectTool;

		Vector3 point;
		Vector3 pointBackup;
		double angle;
		double len;
		
		private UltraGroupBox groupBoxCoordinates;
		private Brivelin.CyGUI.Controls.NumericEditor numericStepHeight;
		private System.Windows.Forms.Label labelStepHeight;
		private Brivelin.CyGUI.Controls.NumericEditor numericOrientationZ;
		private System.Windows.Forms.Label labelOrientationZ;
		private System.ComponentModel.IContainer components;
		#endregion
	}
}
