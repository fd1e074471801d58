/*
 * Builds a WinForms user control with two stacked Infragistics group boxes of drawing options for
 * a boundary condition. The top box holds four check boxes and a nested regenerator info box. The
 * lower box holds two float editors beside the labels "Breite" and "Querschnittsanteil". All
 * layout, captions and value ranges are fixed in InitializeComponent, which the constructor calls
 * once. The class exposes no members besides its constructor, so it reads and writes no model
 * itself. The conductivity editor's ValueChanged is wired to a handler with an empty body, and
 * Dispose releases the designer container before the base class releases the child controls.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyGUI.Controls;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;

namespace Brivelin.PlugIns.PsiTherm.Elements.Boundarys
{
	/// <summary>
	/// The total height of 261 px splits into 177 for the top box, docked to the top, and 84 for
	/// the lower box, which fills the rest; both share the width of 285.
	/// </summary>
	public class BoundaryDrawPropsCrtl : System.Windows.Forms.UserControl
	{
		/// <summary>
		/// Designer container for non-visual components, disposed together with this control.
		/// </summary>
		private IContainer components;
		/// <summary>
		/// Top group holding the four check boxes and the regenerator info box.
		/// </summary>
		private Infragistics.Win.Misc.UltraGroupBox ugbPresentation;
		/// <summary>
		/// Lower group, docked to fill the space left under ugbPresentation, holding both numeric
		/// editors and their labels.
		/// </summary>
		private Infragistics.Win.Misc.UltraGroupBox _ultraGroupBox1;
		private Infragistics.Win.Misc.UltraLabel lblSize;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkFlip;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkPressure;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkTemperature;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkExpert;
		/// <summary>
		/// Nested inside ugbPresentation below the check boxes; it contains only the bold info
		/// label.
		/// </summary>
		private Infragistics.Win.Misc.UltraGroupBox _gbRegenerator;
		private Infragistics.Win.Misc.UltraLabel lblInfoRegenerator;
		/// <summary>
		/// Float editor on the second row of _ultraGroupBox1, level with the label
		/// "Querschnittsanteil"; no event handler is attached to it here.
		/// </summary>
		private NumericEditor editAreaRegenerator;
		private Infragistics.Win.Misc.UltraLabel lblAreaRegenerator;
		/// <summary>
		/// Float editor on the first row of _ultraGroupBox1, level with lblSize ("Breite"); its
		/// ValueChanged event goes to Regenerator_ValueChanged.
		/// </summary>
		private NumericEditor editConductivityRegenerator;

		/// <summary>
		/// Konstruktor
		/// </summary>
		public BoundaryDrawPropsCrtl()
		{
			// This call is required by the Windows.Forms Designer.
            InitializeComponent();
        }

        /// <summary>
        /// Receives ValueChanged only from editConductivityRegenerator; the body is empty, so edits
        /// there cause no action in this class.
        /// </summary>
        private void Regenerator_ValueChanged(object sender, EventArgs e)
        {
        }

        /// <summary>
		/// Die verwendeten Ressourcen bereinigen.
		/// </summary>
		/// <param name="disposing">True, wenn verwaltete Ressourcen gelöscht werden sollen; andernfalls False.</param>
		protected override void Dispose (bool disposing)
		{
			// Managed objects are released only on an explicit Dispose call; when called from a
			// finalizer (disposing false), other managed objects may already be collected and must
			// not be touched.
			if (disposing)
			{
				// InitializeComponent never creates the container, so it can still be null here,
				// and calling Dispose on it unchecked would throw.
				if (components != null)
				{
					components.Dispose();
				}
			}
			// The base call disposes the child controls in Controls, so all group boxes, labels
			// and editors are released here even though none of them is in components.
			base.Dispose(disposing);
		}

		#region Vom Komponenten-Designer generierter Code

		/// <summary>
		/// Erforderliche Methode für die Designerunterstützung. Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
		/// </summary>
		private void InitializeComponent ()
		{
            // Each label gets its own Appearance instance, so changing the alignment of one label
            // later does not shift the others.
            Infragistics.Win.Appearance _appBasic = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance _appCondutivity = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance _appAreaReg = new Infragistics.Win.Appearance();
            this.ugbPresentation = new Infragistics.Win.Misc.UltraGroupBox();
            this._gbRegenerator = new Infragistics.Win.Misc.UltraGroupBox();
            this.lblInfoRegenerator = new Infragistics.Win.Misc.UltraLabel();
            this.chkFlip = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.chkPressure = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.chkTemperature = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.chkExpert = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this._ultraGroupBox1 = new Infragistics.Win.Misc.UltraGroupBox();
            this.lblSize = new Infragistics.Win.Misc.UltraLabel();
            this.editConductivityRegenerator = new Brivelin.CyGUI.Controls.NumericEditor();
            this.editAreaRegenerator = new Brivelin.CyGUI.Controls.NumericEditor();
            this.lblAreaRegenerator = new Infragistics.Win.Misc.UltraLabel();
            ((System.ComponentModel.ISupportInitialize)(this.ugbPresentation)).BeginInit();
            // BeginInit lets each Infragistics control accept property values in any order and
            // apply them together at EndInit. SuspendLayout defers layout until every child is
            // added and positioned, so docking and anchoring are computed against final sizes.
            // Every BeginInit and SuspendLayout here is paired with an EndInit or ResumeLayout at
            // the end.
            this.ugbPresentation.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._gbRegenerator)).BeginInit();
            this._gbRegenerator.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.chkFlip)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkPressure)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkTemperature)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkExpert)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._ultraGroupBox1)).BeginInit();
            this._ultraGroupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.editConductivityRegenerator)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.editAreaRegenerator)).BeginInit();
            this.SuspendLayout();
            // 
            // ugbPresentation
            // 
            this.ugbPresentation.Controls.Add(this._gbRegenerator);
            // The check boxes are placed by Location rather than docked, so the order of these Add
            // calls affects only their z-order, not where they appear.
            this.ugbPresentation.Controls.Add(this.chkExpert);
            this.ugbPresentation.Controls.Add(this.chkTemperature);
            this.ugbPresentation.Controls.Add(this.chkPressure);
            this.ugbPresentation.Controls.Add(this.chkFlip);
            // Docked to the top with a height of 177, so its height stays fixed while its width
            // follows the control.
            this.ugbPresentation.Dock = System.Windows.Forms.DockStyle.Top;
            this.ugbPresentation.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.ugbPresentation.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopInsideBorder;
            this.ugbPresentation.Location = new System.Drawing.Point(0, 0);
            this.ugbPresentation.Name = "ugbPresentation";
            this.ugbPresentation.Size = new System.Drawing.Size(285, 177);
            this.ugbPresentation.TabIndex = 29;
            this.ugbPresentation.Text = "Darstellung in Zeichnung";
            this.ugbPresentation.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2000;
            // 
            // _gbRegenerator
            // 
            this._gbRegenerator.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this._gbRegenerator.Controls.Add(this.lblInfoRegenerator);
            this._gbRegenerator.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this._gbRegenerator.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopInsideBorder;
            // Starts at y 118 and is 51 high, so it ends at 169 and leaves 8 px to the bottom of
            // its 177-high parent; the Top|Left|Right anchor stretches it with the parent's width.
            this._gbRegenerator.Location = new System.Drawing.Point(8, 118);
            this._gbRegenerator.Name = "_gbRegenerator";
            this._gbRegenerator.Size = new System.Drawing.Size(268, 51);
            this._gbRegenerator.TabIndex = 37;
            this._gbRegenerator.Text = "Regenerator";
            this._gbRegenerator.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2000;
            // 
            // lblInfoRegenerator
            // 
            _appCondutivity.TextHAlignAsString = "Left";
            _appCondutivity.TextVAlignAsString = "Middle";
            this.lblInfoRegenerator.Appearance = _appCondutivity;
            // Fill docking overrides the Location and Size below. Those values already match the
            // inner area: 268 − 6 = 262 wide, and 30 high from y 18 down to 3 px above the bottom
            // of the 51-high box.
            this.lblInfoRegenerator.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblInfoRegenerator.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblInfoRegenerator.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.lblInfoRegenerator.Location = new System.Drawing.Point(3, 18);
            this.lblInfoRegenerator.Name = "lblInfoRegenerator";
            this.lblInfoRegenerator.Size = new System.Drawing.Size(262, 30);
            this.lblInfoRegenerator.TabIndex = 34;
            this.lblInfoRegenerator.Text = "Für die Darstellung beider Werte als Regenerator-Puffermeteriel";
            // 
            // chkFlip
            // 
            this.chkFlip.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            // BackColor and BackColorInternal are both set to transparent on all four check boxes,
            // so the background of the Office2000 group box shows through.
            this.chkFlip.BackColor = System.Drawing.Color.Transparent;
            this.chkFlip.BackColorInternal = System.Drawing.Color.Transparent;
            // The four check boxes sit at y 21, 44, 68 and 92, each 20 high. The last one ends at
            // 112, 6 px above the regenerator box at 118.
            this.chkFlip.Location = new System.Drawing.Point(8, 21);
            this.chkFlip.Name = "chkFlip";
            this.chkFlip.Size = new System.Drawing.Size(271, 20);
            this.chkFlip.TabIndex = 28;
            this.chkFlip.Text = "Randbedingungs-Icon horizontal spiegeln";
            // 
            // chkPressure
            // 
            this.chkPressure.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.chkPressure.BackColor = System.Drawing.Color.Transparent;
            this.chkPressure.BackColorInternal = System.Drawing.Color.Transparent;
            this.chkPressure.Location = new System.Drawing.Point(8, 44);
            this.chkPressure.Name = "chkPressure";
            this.chkPressure.Size = new System.Drawing.Size(271, 20);
            this.chkPressure.TabIndex = 29;
            this.chkPressure.Text = "Druck mit Opazität für Randbedingung darstellen";
            // 
            // chkTemperature
            // 
            this.chkTemperature.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.chkTemperature.BackColor = System.Drawing.Color.Transparent;
            this.chkTemperature.BackColorInternal = System.Drawing.Color.Transparent;
            this.chkTemperature.Location = new System.Drawing.Point(8, 68);
            this.chkTemperature.Name = "chkTemperature";
            this.chkTemperature.Size = new System.Drawing.Size(271, 20);
            this.chkTemperature.TabIndex = 30;
            this.chkTemperature.Text = "Temperatur farbig darstellen";
            // 
            // chkExpert
            // 
            this.chkExpert.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.chkExpert.BackColor = System.Drawing.Color.Transparent;
            this.chkExpert.BackColorInternal = System.Drawing.Color.Transparent;
            this.chkExpert.Location = new System.Drawing.Point(8, 92);
            this.chkExpert.Name = "chkExpert";
            this.chkExpert.Size = new System.Drawing.Size(271, 20);
            this.chkExpert.TabIndex = 31;
            this.chkExpert.Text = "Darstellung der den allgemeinen Einstellungen abweichender Zustandswerte";
            // 
            // _ultraGroupBox1
            // 
            this._ultraGroupBox1.Controls.Add(this.editAreaRegenerator);
            this._ultraGroupBox1.Controls.Add(this.lblAreaRegenerator);
            this._ultraGroupBox1.Controls.Add(this.editConductivityRegenerator);
            this._ultraGroupBox1.Controls.Add(this.lblSize);
            // Fill takes whatever height is left after ugbPresentation; at the default control
            // height of 261, that is 261 − 177 = 84, which matches the Size below.
            this._ultraGroupBox1.Dock = System.Windows.Forms.DockStyle.Fill;
            this._ultraGroupBox1.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this._ultraGroupBox1.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopInsideBorder;
            this._ultraGroupBox1.Location = new System.Drawing.Point(0, 177);
            this._ultraGroupBox1.Name = "_ultraGroupBox1";
            this._ultraGroupBox1.Size = new System.Drawing.Size(285, 84);
            this._ultraGroupBox1.TabIndex = 36;
            this._ultraGroupBox1.Text = "Randbedingungs-Icon Größe";
            this._ultraGroupBox1.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2000;
            // 
            // lblSize
            // 
            _appBasic.TextVAlignAsString = "Middle";
            this.lblSize.Appearance = _appBasic;
            this.lblSize.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.lblSize.Location = new System.Drawing.Point(8, 22);
            this.lblSize.Name = "lblSize";
            this.lblSize.Size = new System.Drawing.Size(111, 21);
            this.lblSize.TabIndex = 34;
            this.lblSize.Text = "Breite";
            // 
            // editConductivityRegenerator
            // 
            this.editConductivityRegenerator.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.editConductivityRegenerator.BackColor = System.Drawing.Color.Transparent;
            // Four decimals, a range from −10000 to 10000, a start value of 1 and the Float value
            // type; editAreaRegenerator is configured with the same settings.
            this.editConductivityRegenerator.DecimalPlaces = 4;
            this.editConductivityRegenerator.LabelWidth = 40;
            this.editConductivityRegenerator.Location = new System.Drawing.Point(165, 21);
            this.editConductivityRegenerator.MaxValue = 10000;
            this.editConductivityRegenerator.MinValue = -10000;
            this.editConductivityRegenerator.Name = "editConductivityRegenerator";
            this.editConductivityRegenerator.Size = new System.Drawing.Size(112, 21);
            this.editConductivityRegenerator.TabIndex = 35;
            this.editConductivityRegenerator.Value = 1;
            this.editConductivityRegenerator.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Float;
            // This is the only event subscription made in InitializeComponent.
            this.editConductivityRegenerator.ValueChanged += new System.EventHandler(this.Regenerator_ValueChanged);
            // 
            // editAreaRegenerator
            // 
            this.editAreaRegenerator.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.editAreaRegenerator.BackColor = System.Drawing.Color.Transparent;
            this.editAreaRegenerator.DecimalPlaces = 4;
            this.editAreaRegenerator.LabelWidth = 40;
            // Sits 26 px below the first editor (47 versus 21), on the same row as
            // lblAreaRegenerator at y 48.
            this.editAreaRegenerator.Location = new System.Drawing.Point(165, 47);
            this.editAreaRegenerator.MaxValue = 10000;
            this.editAreaRegenerator.MinValue = -10000;
            this.editAreaRegenerator.Name = "editAreaRegenerator";
            this.editAreaRegenerator.Size = new System.Drawing.Size(112, 21);
            this.editAreaRegenerator.TabIndex = 37;
            this.editAreaRegenerator.Value = 1;
            this.editAreaRegenerator.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Float;
            // 
            // lblAreaRegenerator
            // 
            _appAreaReg.TextVAlignAsString = "Middle";
            this.lblAreaRegenerator.Appearance = _appAreaReg;
            this.lblAreaRegenerator.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.lblAreaRegenerator.Location = new System.Drawing.Point(8, 48);
            this.lblAreaRegenerator.Name = "lblAreaRegenerator";
            this.lblAreaRegenerator.Size = new System.Drawing.Size(111, 21);
            this.lblAreaRegenerator.TabIndex = 36;
            this.lblAreaRegenerator.Text = "Querschnittsanteil";
            // 
            // BoundaryDrawPropsCrtl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            // Font scaling uses a base character cell of 6×13. When the actual font differs, all
            // positions and sizes above are scaled by the ratio of its dimensions to that base.
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.Transparent;
            // Docking runs from the highest Controls index down, so ugbPresentation, added last,
            // claims the top 177 px first. _ultraGroupBox1, added first, then fills what remains.
            // Swapping these two Add calls would let the Fill box take the whole area, with the
            // top box lying over it.
            this.Controls.Add(this._ultraGroupBox1);
            this.Controls.Add(this.ugbPresentation);
            this.Name = "BoundaryDrawPropsCrtl";
            this.Size = new System.Drawing.Size(285, 261);
            ((System.ComponentModel.ISupportInitialize)(this.ugbPresentation)).EndInit();
            // ResumeLayout(false) re-enables layout for the nested containers without forcing an
            // immediate layout pass.
            this.ugbPresentation.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this._gbRegenerator)).EndInit();
            this._gbRegenerator.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.chkFlip)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkPressure)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkTemperature)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkExpert)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._ultraGroupBox1)).EndInit();
            this._ultraGroupBox1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.editConductivityRegenerator)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.editAreaRegenerator)).EndInit();
            // The control itself is resumed last, after every child container, which reverses the
            // order of the SuspendLayout calls.
            this.ResumeLayout(false);

        }
		#endregion
	}
}
