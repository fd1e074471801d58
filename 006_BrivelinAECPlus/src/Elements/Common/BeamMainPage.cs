/*
 * Edits a beam's properties in a dialog page. It copies length, width, height, part name, comment
 * and two flag checkboxes between the controls and the element's properties, and it lets the user
 * pick one of nine cross-section reference points, which moves the beam axis. OnInitDialogPage
 * must run first: it captures the edited element, a clone of its properties and the nine point
 * offsets, which the later methods read. UpdateDialogData moves data in either direction; while it
 * fills the controls, the updatingDialogData flag stops the radio-button handler from moving the
 * axis. ShowCrossSection refreshes the preview, and OnFinishingDialogPage undoes preview changes
 * and applies the flags when the dialog closes with OK.
 */
namespace Brivelin.AECPlus.Elements.Common
{
	using System;
	using System.Drawing;
	using System.Diagnostics;
	using System.Windows.Forms;
	
	using Brivelin.CyGUI;
	using Brivelin.CyGUI.Base;
	using Brivelin.CyGUI.Controls;
	using Brivelin.CyNcStruct;
	using Brivelin.CyNcStruct.CAM;
	using Brivelin.CyMath;

	using Brivelin.AECPlus.Elements.BeamTools;
	using Brivelin.AECPlus.Elements.Beams;
	using Infragistics.Win.Misc;
    using Infragistics.Win.UltraWinEditors;
    using ResourceHelper = Brivelin.AECPlus.ResourceHelper;

    //=======================================================================

	/// <summary>
	/// Hauptseite für Eigenschaften eines Balkens.
	/// </summary>
	public partial class BeamMainPage: CyUserDialogPage
	{
		#region =============================================== Felder

		private System.Windows.Forms.Label labelWidth;
		private Brivelin.CyGUI.Controls.NumericEditor numeditWidth;
		private System.Windows.Forms.Label labelHeight;
		private Brivelin.CyGUI.Controls.NumericEditor numeditHeight;
		private Infragistics.Win.Misc.UltraGroupBox groupboxGeometricalData;
		private System.Windows.Forms.Label labelPartName;
		private System.Windows.Forms.ComboBox comboboxPartName;
		private System.Windows.Forms.GroupBox groupBoxComment;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor checkboxIsManuell;
		private System.Windows.Forms.Label labelPartComment;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor checkboxShowComment;
		private System.Windows.Forms.ComboBox comboboxComment;
		private System.Windows.Forms.RadioButton radiobuttonCS_RightUp;
		private System.Windows.Forms.RadioButton radiobuttonCS_LeftDown;
		private System.Windows.Forms.RadioButton radiobuttonCS_LeftCenter;
		private System.Windows.Forms.RadioButton radiobuttonCS_StandardUp;
		private System.Windows.Forms.RadioButton radiobuttonCS_StandardDown;
		private System.Windows.Forms.RadioButton radiobuttonCS_LeftUp;
		private System.Windows.Forms.RadioButton radiobuttonCS_RightDown;
		private System.Windows.Forms.RadioButton radiobuttonCS_RightCenter;
		private System.Windows.Forms.RadioButton radiobuttonCS_Center;
		private System.Windows.Forms.PictureBox picturebox;
		private System.Windows.Forms.PictureBox picturebox1;
		private System.Windows.Forms.PictureBox picturebox2;
		private System.Windows.Forms.PictureBox picturebox3;
		private System.Windows.Forms.PictureBox picturebox4;
		private System.Windows.Forms.PictureBox picturebox5;
		/// <summary>
		/// Holds the nine cross-section radio buttons. Its Enabled state also acts as a switch:
		/// radiobuttonCS_CheckedChanged moves the axis only while this panel is enabled.
		/// </summary>
		private Infragistics.Win.Misc.UltraGroupBox panelGeometricalData;
		private Brivelin.CyGUI.Controls.NumericEditor numeditLength;
		private System.Windows.Forms.Label labelLength;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor checkboxCNC;
		private System.ComponentModel.Container components;

		/// <summary>
		/// Built in OnInitDialogPage from the beam's Bough. Its matrix is composed with the
		/// cross-section translation before the Bough is transformed.
		/// </summary>
		private NcPage cross_section_page;

		#endregion Felder

		#region =============================================== Konstruktoren

		/// <summary>
		/// Konstruktor
		/// </summary>
		public BeamMainPage(): this(false)
		{
		}

		/// <summary>
		/// Konstruktor
		/// </summary>
        public BeamMainPage(bool preInitialize)
		{
            // With preInitialize set, no controls are built yet. Only the minimum size and caption
            // are read from resources, and PostInitialize calls InitializeComponent later.
            if (preInitialize)
			{
				this.preInitialized = true;

				// The resources are looked up by the runtime type, so a derived page reads its own
				// resource set.
				System.Resources.ResourceManager rm = new System.Resources.ResourceManager(this.GetType());

				this.preInitSize = (Size) rm.GetObject("$this.MinimumSize");
				this.preInitText = rm.GetString("$this.Text");
			}
            else { InitializeComponent (); }
		}

		#endregion Konstruktoren

		#region =============================================== Überschreibungen

		/// <summary>
		/// Dispose()
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// Owned components are released only on an explicit Dispose, not when called from a
			// finalizer.
			if (disposing)
			{
				if(this.components != null)
				{
					this.components.Dispose();
				}
			}

			base.Dispose(disposing);
		}

		/// <summary>
		/// Gets the tool beam base.
		/// </summary>
		/// <value>The tool beam base.</value>
		private ToolBeamBase ToolBeamBase
		{
			get
			{
				// Walks Data to its parent beam and then to that beam's tool. A null at any step
				// returns null, and callers treat null as "no interactive tool", which selects the
				// view-object rebuild path.
				BaseNcBeamProperties beam_properties = this.Data as BaseNcBeamProperties;
				if (beam_properties == null) return null;
				BaseNcBeam beam = beam_properties.Parent as BaseNcBeam;
				if (beam == null) return null;

				return beam.multiTool3D as ToolBeamBase;
			}
		}

        /// <summary>
        /// Stays -1 until GetCrosssectionInfo reports a point in UpdateDialogData; -1 means no
        /// reference point is known.
        /// </summary>
        private int cross_section_index = -1;

        /// <summary>
        /// Offsets for points 0..8, in the same order GetChecked_CrosssectionIndex uses.
        /// OnInitDialogPage fills them from the dimensions at that time.
        /// </summary>
        private Vector3[] cross_section_centerpoints = new Vector3[ 9 ];

		/// <summary>
		/// The element being edited, taken from Data.Parent at init. The preview without a tool
		/// writes straight into its properties.
		/// </summary>
		AECNcNodeElement neu;

		/// <summary>
		/// Snapshot of the element's properties before any edits. OnFinishingDialogPage restores
		/// from it, and it must be non-null before the cross-section panel can be enabled.
		/// </summary>
		AECNcNodeElementProperties neu_original;

		/// <summary>
		/// Zeigt eine vom Nutzer geänderte Querschnittsdarstellung.
		/// </summary>
		private void ShowCrossSection(Keys key)
		{
			BaseNcBeamProperties properties = this.Data as BaseNcBeamProperties;
			// Does nothing unless Data holds beam properties.
			if (properties == null) return;
			ToolBeamBase tool = this.ToolBeamBase;
			
			if (tool != null)
			{
				// neue Visualisierung erzeugen
				tool.CrossSectionWidth  = properties.Width;
				tool.CrossSectionHeight = properties.Height;

				// Moves the target point along the P1-to-target direction so it sits at distance
				// Length from P1. Example: P1 (0,0,0), target (3,4,0), Length 10 gives direction
				// (0.6,0.8,0) and a new target of (6,8,0).
				if (properties.lenXEditable)
				{
					Vector3 dplength = tool.TargetPoint - tool.P1;
					// When the two points coincide there is no direction to normalize, so the
					// target stays unchanged.
					if (dplength.Length > 1e-5)
					{
						// dplength is multiplied by Length on the next line, so Normalize is
						// relied on to scale it to unit length in place.
						double dplength2 = dplength.Normalize();	// new Längen eines Balkenschusses ermitteln und Richtung zulässig normieren
						Vector3 B2 = tool.P1 + dplength * properties.Length;

						tool.TargetPoint.CopyValuesFrom(B2);		// der Zielpunkt des Tools darf wegen ShowCursorInAllViews nicht einzeln kopiert werden
					}
				}

				// UpdateDialogData passes F5 after writing values back, which always redraws. Any
				// other key redraws only when ChangeCursorStyle reports a change of mode.
				if (key == Keys.F5)			// Querschnitt neu zeichnen, wenn Button "Übernehmen" gewählt wurde 
				{
					tool.ShowCursorInAllViews();	// Cursorpunkte neu zeichnen
				}
				else
				{
					if (tool.ChangeCursorStyle(key))	// bestimme anzuwendenden Modus
					{
						tool.ShowCursorInAllViews();	// Cursorpunkte neu zeichnen
					}
				}
			}
			else
			{
				// kein Tool: neue Visualisierung erzeugen
				if (this.neu == null) return;
				// This changes the live element's properties, which is why OnFinishingDialogPage
				// compares against neu_original and may restore it.
				this.neu.NcBeamProperties.CopyValuesFrom(properties);
				this.neu.CreateAECNcNodeElementViewObject();
			}
		}

		/// <summary>
		/// Aktualisiert einen Elementdialog von einem selektierten AECNCNodeElement.
		/// </summary>
		/// <returns>Ergebnis der Aktualisierung</returns>
		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			// Setting control values below can fire change events that call back into this page.
			// Returning UpdateCanceled stops those nested updates from overwriting the data.
			if (this.updatingDialogData) return UpdateDialogDataResult.UpdateCanceled;

			AECNcNodeElementProperties properties = this.Data as AECNcNodeElementProperties;
			if (properties == null) return UpdateDialogDataResult.Error;

			UpdateDialogDataResult result;

			AECNcNodeElement parent_aecnode;

			// false fills the controls from the properties; true writes the control values back
			// into the properties.
			if (!updateDialogData)
			{
				this.updatingDialogData = true;

				// Editor für Länge einstellen
				this.numeditLength.Editable = properties.lenXEditable;

                // Checkbouttons Geometrische Daten, CNC setzen
                this.checkboxIsManuell.Checked = properties.IsManuel(ComponentManuelFlags.geometrical);
                bool removed_CNC = properties.IsManuel(ComponentManuelFlags.removed_CNC);
                this.checkboxCNC.Checked = !removed_CNC;

				this.numeditLength.Value  = properties.Length;
				// Valley boards show Height in the width editor and Width in the height editor.
				// The write-back path swaps them back when the axis is straight.
				if (properties is BeamValleyBoardProperties)
				{
					this.numeditWidth.Value  = properties.Height;
					this.numeditHeight.Value = properties.Width;
				}
				else
				{
					this.numeditWidth.Value  = properties.Width;
					this.numeditHeight.Value = properties.Height;
				}
				this.comboboxPartName.Text = properties.Name;

				string   stxt     = this.comboboxComment.Text;
				bool     svisible = this.checkboxShowComment.Checked;
				// The current control values are passed in as defaults and replaced by the stored
				// comment and visibility.
				bool comment = properties.GetComment(ref stxt, ref svisible);
				this.comboboxComment.Text = stxt;
				this.checkboxShowComment.Checked = svisible;

				// Wenn ein ElementPositionPage gedockt ist, werden die Inhalte der Controls von diesem gesetzt
                bool element_position_page_present = false;
                // Assumes the page node has a parent. Any sibling ElementPositionPage takes over
                // the position controls, so the cross-section picker is then disabled.
                foreach (CyPageNode page_node in this.PageNode.Parent.PageNodes)
                {
                    if (page_node.DialogPage is ElementPositionPage)
                    {
                        element_position_page_present = true;
                        break;
                    }
                }

				// The picker is enabled only when there is no ElementPositionPage, init captured a
				// snapshot, and GetCrosssectionInfo succeeds.
				if (!element_position_page_present)
				{
                    if (this.neu_original != null)
                    {
                        int index = -1;
                        Matrix34 matrix = null;

                        /// zeige den Querschnitt der Axe
                        /// 0    : unterer linker Punkt
                        /// 1    : unterer mittlerer Punkt
                        /// 2    : unterer rechter Punkt
                        /// 3    : seitlicher linker Punkt
                        /// 4    : seitlicher rechter Punkt
                        /// 5    : oberer linker Punkt
                        /// 6    : oberer mittlerer Punkt
                        /// 7    : oberer rechter Punkt
                        /// 8    : Schwerpunkt des Querschnitts
                        if (properties.GetCrosssectionInfo(out index, out matrix))
                        {
                            this.panelGeometricalData.Enabled = true;
                            this.cross_section_index = index;

                            // This runs while updatingDialogData is true, so the CheckedChanged
                            // handler raises the page-changed event but does not move the axis.
                            Set_CheckedCrosssectionIndex(index);
                        }
                        else
                        {
                            this.panelGeometricalData.Enabled = false;
                        }

                    }
                    else
                    {
                        this.panelGeometricalData.Enabled = false;
                    }                
				}
				else
				{
					this.panelGeometricalData.Enabled = false;
				}
				result = UpdateDialogDataResult.NoOperation;
			}
			else
			{
				// Length is assigned only when it differs by more than 1e-4. For example, an
				// editor showing 2.00005 against a stored 2.0 leaves the stored value untouched.
				if (!Util.NearEqual(properties.Length, this.numeditLength.Value, 1.0e-4))
				{
					properties.Length = (double) this.numeditLength.Value;
				}
				properties.Width  = (double) this.numeditWidth.Value;
				properties.Height = (double) this.numeditHeight.Value;

				// This undoes the swap made when the controls were filled. With a curved axis the
				// editor values stay in Width and Height as entered.
				if (properties is BeamValleyBoardProperties)	// Stempelbrett soll immer in Y-Richtung verlaufen.
				{
					if (!properties.WithCurvedAxis)
					{
                    properties.Height = (double)this.numeditWidth.Value;
                    properties.Width  = (double)this.numeditHeight.Value;
					}
				}
				properties.Name   = this.comboboxPartName.Text;
				properties.SetComment(this.comboboxComment.Text, this.checkboxShowComment.Checked);
				result = UpdateDialogDataResult.Changed;

                // Zeigen eventuell geändert Daten.
                this.ShowCrossSection(Keys.F5);
			}

			// Runs after both directions. The comment group is enabled according to whether the
			// parent element allows manual state.
			parent_aecnode = properties.Parent as AECNcNodeElement;
			if (parent_aecnode != null)
			{
				groupBoxComment.Enabled = parent_aecnode.IsManualPossible;
			}

			// Refreshes the manual checkbox caption to match its checked state.
			this.UpdateAttributes();

			this.updatingDialogData = false;
			return result;
		}

		/// <summary>
		/// Initialisiert die Seite und zeigt die ersten zugehörigen Daten an.
		/// </summary>
		protected override void OnInitDialogPage(object sender, CyInitDialogEventArgs e)
		{
			// Reset here so a snapshot from an earlier init cannot enable the picker when the
			// current Data has no beam properties.
			this.neu_original = null;               
			Trace.WriteLine("BeamMainPage.OnInitializeDialogPage()");

			AECNcNodeElementProperties face_properties = this.Data as AECNcNodeElementProperties;
			if (face_properties != null)
			{
				this.neu = face_properties.Parent as AECNcNodeElement;
				if (this.neu != null)
				{
					if (this.neu.NcBeamProperties != null)
					{
						// Taken before any edit, so it can undo preview changes made through
						// ShowCrossSection.
						this.neu_original = this.neu.NcBeamProperties.Clone() as AECNcNodeElementProperties;
                        this.cross_section_page = new NcPage(face_properties.Bough, eRefPageTyp.beam, true);

						// The offsets come from the dimensions at init time, and later width or
						// height edits do not recompute them.
						this.cross_section_centerpoints[ 0 ] = face_properties.GetCrosssectionCenterMovement(0);
						this.cross_section_centerpoints[ 1 ] = face_properties.GetCrosssectionCenterMovement(1);
						this.cross_section_centerpoints[ 2 ] = face_properties.GetCrosssectionCenterMovement(2);
						this.cross_section_centerpoints[ 3 ] = face_properties.GetCrosssectionCenterMovement(3);
						this.cross_section_centerpoints[ 4 ] = face_properties.GetCrosssectionCenterMovement(4);
						this.cross_section_centerpoints[ 5 ] = face_properties.GetCrosssectionCenterMovement(5);
						this.cross_section_centerpoints[ 6 ] = face_properties.GetCrosssectionCenterMovement(6);
						this.cross_section_centerpoints[ 7 ] = face_properties.GetCrosssectionCenterMovement(7);
						this.cross_section_centerpoints[ 8 ] = face_properties.GetCrosssectionCenterMovement(8);
					}
				}
			}

			base.OnInitDialogPage(sender, e);	// Wichtig für Update-Meachanismus auf CyDialogData
		}

		/// <summary>
		/// Verschiebt die Balkenachse auf den gewählten Querschnittspunkt.
		/// </summary>
		private void radiobuttonCS_CheckedChanged(object sender, EventArgs e)
		{
			RadioButton radiobutton = sender as RadioButton;
			if (radiobutton == null) return;
			// CheckedChanged fires both for the button being cleared and for the one being set.
			// Acting only on the newly checked one gives a single move per selection.
			if (radiobutton.Checked)
			{
				AECNcNodeElementProperties properties = this.Data as AECNcNodeElementProperties;
				if (properties != null)
				{
					// Skipped while UpdateDialogData is filling the controls, so loading a stored
					// index does not move the axis again.
					if (this.panelGeometricalData.Enabled && !this.updatingDialogData)
					{
						// The sender is checked and all nine buttons share one container, so the
						// index is the sender's, in the range 0..8.
						int crosssection_index = this.GetChecked_CrosssectionIndex();
						Vector3 move = this.cross_section_centerpoints[ crosssection_index ];

						// The shift has no x part, only y and z, and it is composed with the
						// cross-section page matrix before being applied to the Bough.
						Matrix34 translate = Matrix34.Translation(0.0, move.y, move.z);
						translate *= this.cross_section_page.matrix;
						properties.Bough.TransformCoordinates(true, translate);

						bool ok = AECNcNodeElement.MoveAxis(properties.Bough, crosssection_index);
					}
				}

                this.OnDialogPageChanged(sender, e);    // Propagiert das Event weiter.
			}
		}

		/// <summary>
		/// Ermittelt den checked Crosssectionlindex.
		/// </summary>
		private int GetChecked_CrosssectionIndex()
		{
			// Returns -1 when no button is checked. It is the inverse of
			// Set_CheckedCrosssectionIndex.
			int checked_index = -1;

			if (radiobuttonCS_LeftDown.Checked)
			{
				checked_index = 0;
			}
			else
				if (radiobuttonCS_StandardDown.Checked)
			{
				checked_index = 1;
			}
			else
				if (radiobuttonCS_RightDown.Checked)
			{
				checked_index = 2;
			}
			else
				if (radiobuttonCS_LeftCenter.Checked)
			{
				checked_index = 3;
			}
			else
				if (radiobuttonCS_RightCenter.Checked)
			{
				checked_index = 4;
			}
			else
				if (radiobuttonCS_LeftUp.Checked)
			{
				checked_index = 5;
			}
			else
				if (radiobuttonCS_StandardUp.Checked)
			{
				checked_index = 6;
			}
			else
				if (radiobuttonCS_RightUp.Checked)
			{
				checked_index = 7;
			}
			else
				if (radiobuttonCS_Center.Checked)
			{
				checked_index = 8;
			}

			return checked_index;
		}

		/// <summary>
		/// Selektiert den Radiobutton der durch den Index bestimmt wird.
		/// </summary>
		private void Set_CheckedCrosssectionIndex(int index)
		{
			// Checking one button clears the others through radio-button grouping. Indices outside
			// -1..8 change nothing.
			switch (index)
			{
				default:
					break;

				case -1:
					// -1 means no known reference point, so the picker is disabled and every
					// button is cleared.
					this.panelGeometricalData.Enabled = false;
					this.radiobuttonCS_LeftDown.Checked = false;
					this.radiobuttonCS_RightUp.Checked = false;
					this.radiobuttonCS_RightDown.Checked = false;
					this.radiobuttonCS_LeftUp.Checked = false;
					this.radiobuttonCS_LeftCenter.Checked = false;
					this.radiobuttonCS_StandardDown.Checked = false;
					this.radiobuttonCS_StandardUp.Checked = false;
					this.radiobuttonCS_Center.Checked = false;
					this.radiobuttonCS_RightCenter.Checked = false;
					break;

				case 0:
					this.radiobuttonCS_LeftDown.Checked = true;
					break;

				case 1:
					this.radiobuttonCS_StandardDown.Checked = true;
					break;

				case 2:
					this.radiobuttonCS_RightDown.Checked = true;
					break;

				case 3:
					this.radiobuttonCS_LeftCenter.Checked = true;
					break;

				case 4:
					this.radiobuttonCS_RightCenter.Checked = true;
					break;

				case 5:
					this.radiobuttonCS_LeftUp.Checked = true;
					break;

				case 6:
					this.radiobuttonCS_StandardUp.Checked = true;
					break;

				case 7:
					this.radiobuttonCS_RightUp.Checked = true;
					break;

				case 8:
					this.radiobuttonCS_Center.Checked = true;
					break;
			}
		}

		#endregion Überschreibungen

        #region =============================================== InitializeComponent

        /// <summary>
        /// Initialisiert den Inhalt.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BeamMainPage));
            this.labelWidth = new System.Windows.Forms.Label();
            this.numeditWidth = new Brivelin.CyGUI.Controls.NumericEditor();
            this.labelHeight = new System.Windows.Forms.Label();
            this.numeditHeight = new Brivelin.CyGUI.Controls.NumericEditor();
            this.groupboxGeometricalData = new Infragistics.Win.Misc.UltraGroupBox();
            this.panelGeometricalData = new Infragistics.Win.Misc.UltraGroupBox();
            this.radiobuttonCS_RightCenter = new System.Windows.Forms.RadioButton();
            this.radiobuttonCS_Center = new System.Windows.Forms.RadioButton();
            this.radiobuttonCS_RightUp = new System.Windows.Forms.RadioButton();
            this.radiobuttonCS_LeftDown = new System.Windows.Forms.RadioButton();
            this.radiobuttonCS_LeftCenter = new System.Windows.Forms.RadioButton();
            this.radiobuttonCS_StandardUp = new System.Windows.Forms.RadioButton();
            this.radiobuttonCS_StandardDown = new System.Windows.Forms.RadioButton();
            this.radiobuttonCS_RightDown = new System.Windows.Forms.RadioButton();
            this.radiobuttonCS_LeftUp = new System.Windows.Forms.RadioButton();
            this.picturebox5 = new System.Windows.Forms.PictureBox();
            this.picturebox4 = new System.Windows.Forms.PictureBox();
            this.picturebox3 = new System.Windows.Forms.PictureBox();
            this.picturebox2 = new System.Windows.Forms.PictureBox();
            this.picturebox1 = new System.Windows.Forms.PictureBox();
            this.picturebox = new System.Windows.Forms.PictureBox();
            this.labelPartName = new System.Windows.Forms.Label();
            this.comboboxPartName = new System.Windows.Forms.ComboBox();
            this.groupBoxComment = new System.Windows.Forms.GroupBox();
            this.checkboxIsManuell = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.labelPartComment = new System.Windows.Forms.Label();
            this.checkboxShowComment = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.comboboxComment = new System.Windows.Forms.ComboBox();
            this.numeditLength = new Brivelin.CyGUI.Controls.NumericEditor();
            this.labelLength = new System.Windows.Forms.Label();
            this.checkboxCNC = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            ((System.ComponentModel.ISupportInitialize)(this.numeditWidth)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numeditHeight)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupboxGeometricalData)).BeginInit();
            this.groupboxGeometricalData.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.panelGeometricalData)).BeginInit();
            this.panelGeometricalData.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picturebox5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.picturebox4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.picturebox3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.picturebox2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.picturebox1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.picturebox)).BeginInit();
            this.groupBoxComment.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numeditLength)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // labelWidth
            // 
            resources.ApplyResources(this.labelWidth, "labelWidth");
            this.labelWidth.Name = "labelWidth";
            // 
            // numeditWidth
            // 
            this.numeditWidth.BackColor = System.Drawing.Color.Transparent;
            this.numeditWidth.DecimalPlaces = -4;
            resources.ApplyResources(this.numeditWidth, "numeditWidth");
            this.numeditWidth.MaxValue = 1000;
            this.numeditWidth.MinValue = -1000;
            this.numeditWidth.Name = "numeditWidth";
            this.numeditWidth.Value = 1;
            this.numeditWidth.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // labelHeight
            // 
            resources.ApplyResources(this.labelHeight, "labelHeight");
            this.labelHeight.Name = "labelHeight";
            // 
            // numeditHeight
            // 
            this.numeditHeight.BackColor = System.Drawing.Color.Transparent;
            this.numeditHeight.DecimalPlaces = -4;
            resources.ApplyResources(this.numeditHeight, "numeditHeight");
            this.numeditHeight.MaxValue = 1000;
            this.numeditHeight.MinValue = -1000;
            this.numeditHeight.Name = "numeditHeight";
            this.numeditHeight.Value = 1;
            this.numeditHeight.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // groupboxGeometricalData
            // 
            this.groupboxGeometricalData.Controls.Add(this.labelHeight);
            this.groupboxGeometricalData.Controls.Add(this.numeditHeight);
            this.groupboxGeometricalData.Controls.Add(this.numeditWidth);
            this.groupboxGeometricalData.Controls.Add(this.labelWidth);
            this.groupboxGeometricalData.Controls.Add(this.panelGeometricalData);
            resources.ApplyResources(this.groupboxGeometricalData, "groupboxGeometricalData");
            this.groupboxGeometricalData.Name = "groupboxGeometricalData";
            // 
            // panelGeometricalData
            // 
            this.panelGeometricalData.Controls.Add(this.radiobuttonCS_RightCenter);
            this.panelGeometricalData.Controls.Add(this.radiobuttonCS_Center);
            this.panelGeometricalData.Controls.Add(this.radiobuttonCS_RightUp);
            this.panelGeometricalData.Controls.Add(this.radiobuttonCS_LeftDown);
            this.panelGeometricalData.Controls.Add(this.radiobuttonCS_LeftCenter);
            this.panelGeometricalData.Controls.Add(this.radiobuttonCS_StandardUp);
            this.panelGeometricalData.Controls.Add(this.radiobuttonCS_StandardDown);
            this.panelGeometricalData.Controls.Add(this.radiobuttonCS_RightDown);
            this.panelGeometricalData.Controls.Add(this.radiobuttonCS_LeftUp);
            this.panelGeometricalData.Controls.Add(this.picturebox5);
            this.panelGeometricalData.Controls.Add(this.picturebox4);
            this.panelGeometricalData.Controls.Add(this.picturebox3);
            this.panelGeometricalData.Controls.Add(this.picturebox2);
            this.panelGeometricalData.Controls.Add(this.picturebox1);
            this.panelGeometricalData.Controls.Add(this.picturebox);
            resources.ApplyResources(this.panelGeometricalData, "panelGeometricalData");
            this.panelGeometricalData.Name = "panelGeometricalData";
            // 
            // radiobuttonCS_RightCenter
            // 
            resources.ApplyResources(this.radiobuttonCS_RightCenter, "radiobuttonCS_RightCenter");
            this.radiobuttonCS_RightCenter.Name = "radiobuttonCS_RightCenter";
            this.radiobuttonCS_RightCenter.TabStop = true;
            this.radiobuttonCS_RightCenter.UseVisualStyleBackColor = true;
            this.radiobuttonCS_RightCenter.CheckedChanged += new System.EventHandler(this.radiobuttonCS_CheckedChanged);
            // 
            // radiobuttonCS_Center
            // 
            resources.ApplyResources(this.radiobuttonCS_Center, "radiobuttonCS_Center");
            this.radiobuttonCS_Center.Name = "radiobuttonCS_Center";
            this.radiobuttonCS_Center.TabStop = true;
            this.radiobuttonCS_Center.UseVisualStyleBackColor = true;
            this.radiobuttonCS_Center.CheckedChanged += new System.EventHandler(this.radiobuttonCS_CheckedChanged);
            // 
            // radiobuttonCS_RightUp
            // 
            resources.ApplyResources(this.radiobuttonCS_RightUp, "radiobuttonCS_RightUp");
            this.radiobuttonCS_RightUp.Name = "radiobuttonCS_RightUp";
            this.radiobuttonCS_RightUp.TabStop = true;
            this.radiobuttonCS_RightUp.UseVisualStyleBackColor = true;
            this.radiobuttonCS_RightUp.CheckedChanged += new System.EventHandler(this.radiobuttonCS_CheckedChanged);
            // 
            // radiobuttonCS_LeftDown
            // 
            resources.ApplyResources(this.radiobuttonCS_LeftDown, "radiobuttonCS_LeftDown");
            this.radiobuttonCS_LeftDown.Name = "radiobuttonCS_LeftDown";
            this.radiobuttonCS_LeftDown.TabStop = true;
            this.radiobuttonCS_LeftDown.UseVisualStyleBackColor = true;
            this.radiobuttonCS_LeftDown.CheckedChanged += new System.EventHandler(this.radiobuttonCS_CheckedChanged);
            // 
            // radiobuttonCS_LeftCenter
            // 
            resources.ApplyResources(this.radiobuttonCS_LeftCenter, "radiobuttonCS_LeftCenter");
            this.radiobuttonCS_LeftCenter.Name = "radiobuttonCS_LeftCenter";
            this.radiobuttonCS_LeftCenter.TabStop = true;
            this.radiobuttonCS_LeftCenter.UseVisualStyleBackColor = true;
            this.radiobuttonCS_LeftCenter.CheckedChanged += new System.EventHandler(this.radiobuttonCS_CheckedChanged);
            // 
            // radiobuttonCS_StandardUp
            // 
            resources.ApplyResources(this.radiobuttonCS_StandardUp, "radiobuttonCS_StandardUp");
            this.radiobuttonCS_StandardUp.Name = "radiobuttonCS_StandardUp";
            this.radiobuttonCS_StandardUp.TabStop = true;
            this.radiobuttonCS_StandardUp.UseVisualStyleBackColor = true;
            this.radiobuttonCS_StandardUp.CheckedChanged += new System.EventHandler(this.radiobuttonCS_CheckedChanged);
            // 
            // radiobuttonCS_StandardDown
            // 
            resources.ApplyResources(this.radiobuttonCS_StandardDown, "radiobuttonCS_StandardDown");
            this.radiobuttonCS_StandardDown.Name = "radiobuttonCS_StandardDown";
            this.radiobuttonCS_StandardDown.TabStop = true;
            this.radiobuttonCS_StandardDown.UseVisualStyleBackColor = true;
            this.radiobuttonCS_StandardDown.CheckedChanged += new System.EventHandler(this.radiobuttonCS_CheckedChanged);
            // 
            // radiobuttonCS_RightDown
            // 
            resources.ApplyResources(this.radiobuttonCS_RightDown, "radiobuttonCS_RightDown");
            this.radiobuttonCS_RightDown.Name = "radiobuttonCS_RightDown";
            this.radiobuttonCS_RightDown.TabStop = true;
            this.radiobuttonCS_RightDown.UseVisualStyleBackColor = true;
            this.radiobuttonCS_RightDown.CheckedChanged += new System.EventHandler(this.radiobuttonCS_CheckedChanged);
            // 
            // radiobuttonCS_LeftUp
            // 
            resources.ApplyResources(this.radiobuttonCS_LeftUp, "radiobuttonCS_LeftUp");
            this.radiobuttonCS_LeftUp.Name = "radiobuttonCS_LeftUp";
            this.radiobuttonCS_LeftUp.TabStop = true;
            this.radiobuttonCS_LeftUp.UseVisualStyleBackColor = true;
            this.radiobuttonCS_LeftUp.CheckedChanged += new System.EventHandler(this.radiobuttonCS_CheckedChanged);
            // 
            // picturebox5
            // 
            this.picturebox5.BackColor = System.Drawing.Color.Black;
            resources.ApplyResources(this.picturebox5, "picturebox5");
            this.picturebox5.Name = "picturebox5";
            this.picturebox5.TabStop = false;
            // 
            // picturebox4
            // 
            this.picturebox4.BackColor = System.Drawing.Color.Black;
            resources.ApplyResources(this.picturebox4, "picturebox4");
            this.picturebox4.Name = "picturebox4";
            this.picturebox4.TabStop = false;
            // 
            // picturebox3
            // 
            this.picturebox3.BackColor = System.Drawing.Color.Black;
            resources.ApplyResources(this.picturebox3, "picturebox3");
            this.picturebox3.Name = "picturebox3";
            this.picturebox3.TabStop = false;
            // 
            // picturebox2
            // 
            this.picturebox2.BackColor = System.Drawing.Color.Black;
            resources.ApplyResources(this.picturebox2, "picturebox2");
            this.picturebox2.Name = "picturebox2";
            this.picturebox2.TabStop = false;
            // 
            // picturebox1
            // 
            this.picturebox1.BackColor = System.Drawing.Color.Black;
            resources.ApplyResources(this.picturebox1, "picturebox1");
            this.picturebox1.Name = "picturebox1";
            this.picturebox1.TabStop = false;
            // 
            // picturebox
            // 
            this.picturebox.BackColor = System.Drawing.Color.Black;
            resources.ApplyResources(this.picturebox, "picturebox");
            this.picturebox.Name = "picturebox";
            this.picturebox.TabStop = false;
            // 
            // labelPartName
            // 
            resources.ApplyResources(this.labelPartName, "labelPartName");
            this.labelPartName.Name = "labelPartName";
            // 
            // comboboxPartName
            // 
            this.comboboxPartName.FormattingEnabled = true;
            resources.ApplyResources(this.comboboxPartName, "comboboxPartName");
            this.comboboxPartName.Name = "comboboxPartName";
            // 
            // groupBoxComment
            // 
            this.groupBoxComment.Controls.Add(this.checkboxCNC);
            this.groupBoxComment.Controls.Add(this.checkboxIsManuell);
            resources.ApplyResources(this.groupBoxComment, "groupBoxComment");
            this.groupBoxComment.Name = "groupBoxComment";
            this.groupBoxComment.TabStop = false;
            // 
            // checkboxIsManuell
            // 
            resources.ApplyResources(this.checkboxIsManuell, "checkboxIsManuell");
            this.checkboxIsManuell.Name = "checkboxIsManuell";
            // 
            // labelPartComment
            // 
            resources.ApplyResources(this.labelPartComment, "labelPartComment");
            this.labelPartComment.Name = "labelPartComment";
            // 
            // checkboxShowComment
            // 
            resources.ApplyResources(this.checkboxShowComment, "checkboxShowComment");
            this.checkboxShowComment.Name = "checkboxShowComment";
            // 
            // comboboxComment
            // 
            this.comboboxComment.FormattingEnabled = true;
            resources.ApplyResources(this.comboboxComment, "comboboxComment");
            this.comboboxComment.Name = "comboboxComment";
            // 
            // numeditLength
            // 
            this.numeditLength.BackColor = System.Drawing.Color.Transparent;
            this.numeditLength.DecimalPlaces = -4;
            resources.ApplyResources(this.numeditLength, "numeditLength");
            this.numeditLength.MaxValue = 1000;
            this.numeditLength.MinValue = -1000;
            this.numeditLength.Name = "numeditLength";
            this.numeditLength.Value = 1;
            this.numeditLength.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // labelLength
            // 
            resources.ApplyResources(this.labelLength, "labelLength");
            this.labelLength.Name = "labelLength";
            // 
            // checkboxCNC
            // 
            resources.ApplyResources(this.checkboxCNC, "checkboxCNC");
            this.checkboxCNC.Name = "checkboxCNC";
            // 
            // BeamMainPage
            // 
            this.Controls.Add(this.labelLength);
            this.Controls.Add(this.comboboxComment);
            this.Controls.Add(this.numeditLength);
            this.Controls.Add(this.checkboxShowComment);
            this.Controls.Add(this.labelPartComment);
            this.Controls.Add(this.groupBoxComment);
            this.Controls.Add(this.comboboxPartName);
            this.Controls.Add(this.labelPartName);
            this.Controls.Add(this.groupboxGeometricalData);
            resources.ApplyResources(this, "$this");
            this.Name = "BeamMainPage";
            this.Load += new System.EventHandler(this.BeamMainPage_Load);
            ((System.ComponentModel.ISupportInitialize)(this.numeditWidth)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numeditHeight)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupboxGeometricalData)).EndInit();
            this.groupboxGeometricalData.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.panelGeometricalData)).EndInit();
            this.panelGeometricalData.ResumeLayout(false);
            this.panelGeometricalData.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picturebox5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.picturebox4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.picturebox3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.picturebox2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.picturebox1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.picturebox)).EndInit();
            this.groupBoxComment.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.numeditLength)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);

		}

        #endregion Design

        #region =============================================== Initialisierung

		/// <summary>
		/// Seiteninitialisierung
		/// </summary>
		public override void PostInitialize()
		{
			// Builds the controls here for pages constructed with preInitialize set, since that
			// constructor skipped InitializeComponent.
			base.PostInitialize ();

            this.InitializeComponent();
		}

        #endregion Initialisierung

        #region =============================================== Events

		/// <summary>
		/// Event nach dem Laden des Dialogs.
		/// </summary>
		private void BeamMainPage_Load(object sender, System.EventArgs e)
		{
			// ComboBox mit Standardwerten initialisieren
			// DropList
			this.comboboxPartName.Items.Clear();
            // The lists are cleared first, so each Load rebuilds them without duplicates. Item
            // order follows the order of the Add calls.
            this.comboboxPartName.Items.Add(ResourceHelper.GetString(191821));
			int index_lattice_beam = this.comboboxPartName.Items.Add(ResourceHelper.GetString(192843));
			int index_half_post    = this.comboboxPartName.Items.Add(ResourceHelper.GetString(193267));
			this.comboboxPartName.Items.Add(ResourceHelper.GetString(193226));
			int index_tiebeam      = this.comboboxPartName.Items.Add(ResourceHelper.GetString(193139));
		int index_beam         = this.comboboxPartName.Items.Add ( ResourceHelper.GetString ( 192810 ) );
			int index_skip_block	= this.comboboxPartName.Items.Add(ResourceHelper.GetString(192905));
			int index_scaffold      = this.comboboxPartName.Items.Add(ResourceHelper.GetString(192975));
			int index_head_beam     = this.comboboxPartName.Items.Add(ResourceHelper.GetString(192938));
			int index_gable = this.comboboxPartName.Items.Add ( ResourceHelper.GetString ( 192878 ) );
			this.comboboxPartName.Items.Add(ResourceHelper.GetString(192777));
			this.comboboxPartName.Items.Add(ResourceHelper.GetString(193176));
			int index_end_beam = this.comboboxPartName.Items.Add ( ResourceHelper.GetString ( 193116 ) );
			this.comboboxPartName.Items.Add(ResourceHelper.GetString(193041));
			int index_link_beam = this.comboboxPartName.Items.Add(ResourceHelper.GetString(193062));
			int index_cap = this.comboboxPartName.Items.Add ( ResourceHelper.GetString ( 193201 ) );
			this.comboboxPartName.Items.Add(ResourceHelper.GetString(193300));
			int index_wafer = this.comboboxPartName.Items.Add(ResourceHelper.GetString(193097));
			int index_rubble      = this.comboboxPartName.Items.Add(ResourceHelper.GetString(193008));
			this.comboboxPartName.Items.Add(ResourceHelper.GetString(193389));
			int index_x44 = this.comboboxPartName.Items.Add ( ResourceHelper.GetString ( 193333 ) );
			int index_panel_93 = this.comboboxPartName.Items.Add(ResourceHelper.GetString(193360));

			// Fixed choices for the comment box. The user may still type other text, which
			// UpdateDialogData stores through SetComment.
			this.comboboxComment.Items.Clear();
			int index_rough  = this.comboboxComment.Items.Add(ResourceHelper.GetString(193535));
			int index_unused = this.comboboxComment.Items.Add(ResourceHelper.GetString(193552));
			int index_planed = this.comboboxComment.Items.Add(ResourceHelper.GetString(193502));
			int index_half   = this.comboboxComment.Items.Add(ResourceHelper.GetString(193463));
		}

		/// <summary>
		/// Aktualisiert die angezigten Informationen. 
		/// </summary>
		private void UpdateAttributes()
		{
            // The caption reflects the current state of the manual checkbox; it is called at the
            // end of each UpdateDialogData.
            if (this.checkboxIsManuell.Checked)
            {
                this.checkboxIsManuell.Text = ResourceHelper.GetString(194172);
            }
            else
            {
                this.checkboxIsManuell.Text = ResourceHelper.GetString(194215);
            }
        }

        #endregion Events

        #region =============================================== GUI

        /// <summary>
        /// Übernahme der Daten.
        /// </summary>
        protected override void OnFinishingDialogPage(object sender, CyFinishDialogEventArgs e)
        {
            // Needs both the element and its snapshot from OnInitDialogPage; otherwise only the
            // base handler runs.
            if (this.neu != null && this.neu_original != null)
            {
                // Only the no-tool preview wrote into the live element, so only that case needs
                // restoring here.
                if (this.ToolBeamBase == null)
                {
                    AECNcNodeElementProperties properties_original = neu.NcBeamProperties;
                    // Only width and height are compared. If either differs from the snapshot, all
                    // snapshot values are copied back and the view is rebuilt, so a change to
                    // Length or name alone triggers no restore.
                    if (!Util.NearEqual(properties_original.Width, neu_original.Width) ||
                        !Util.NearEqual(properties_original.Height, neu_original.Height))
                    {
                        this.neu.NcBeamProperties.CopyValuesFrom(this.neu_original);
                        this.neu.CreateAECNcNodeElementViewObject();
                    }

                    // Kreation der CNC-Daten beim AECBeam.
                    if (e.Result == DialogResult.OK)
                    {
                        AECNcNodeElementProperties properties = this.Data as AECNcNodeElementProperties;
                        if (properties != null)
                        {
                            // A checked CNC box means the removed_CNC flag is clear, the inverse
                            // of how UpdateDialogData loaded it.
                            if (this.checkboxCNC.Checked)
                            {
                                properties.RemoveManuelFlag(ComponentManuelFlags.removed_CNC);
                            }
                            else
                            {
                                properties.SetManuelFlag(ComponentManuelFlags.removed_CNC);
                            }

                            if (this.checkboxIsManuell.Checked)
                            {
                                properties.SetManuelFlag(ComponentManuelFlags.geometrical);
                            }
                            else
                            {
                                // Unchecking clears every geometrical flag, but only when the
                                // geometrical flag was set before.
                                if (properties.IsManuel(ComponentManuelFlags.geometrical))
                                {
                                    properties.RemoveAllGeometricalFlags();
                                }
                            }
                        }
                    }
                }
            }

            // Runs last in every case, after the restore and flag changes.
            base.OnFinishingDialogPage(sender, e);
        }

        #endregion GUI
	}
}
