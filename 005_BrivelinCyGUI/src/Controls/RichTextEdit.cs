/*
 * Combines a TextVariableRichTextBox with two docked toolbars. The first toolbar holds the file,
 * clipboard, undo and paragraph buttons and the variable selector, and the second holds the text
 * property selector and the angle editor. All toolbar clicks go to one handler that dispatches on
 * the tool key. The selectors report back through events that insert variable keys or reapply
 * fonts. Every change of the box text and every property change is passed on to subscribers as
 * TextValueChanged, and PropsForWholeText decides whether a property change restyles all text or
 * only the selection.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyMath;
using Brivelin.CyGUI.Drawing;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.MeltaBex.Geometry;
using Infragistics.Win;
using Infragistics.Win.UltraWinTabControl;
using Infragistics.Win.UltraWinToolbars;

namespace Brivelin.CyGUI.Controls
{
	/// <summary>
	/// User control for editing a text, with toolbars for file and edit commands,
	/// text variables, text properties and the text angle.
	/// </summary>
	[DefaultEvent("TextChanged")]
	public class RichTextEdit : System.Windows.Forms.UserControl
	{
		/// <summary>
		/// Target of every toolbar command and of both selector events; its TextChanged feeds
		/// TextValueChanged.
		/// </summary>
		private TextVariableRichTextBox richTextBox;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager ultraToolbarsManager;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _RichTextEditUnpinnedTabAreaLeft;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _RichTextEditUnpinnedTabAreaRight;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _RichTextEditUnpinnedTabAreaBottom;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _RichTextEditToolbarsDockAreaTop;
		private System.Windows.Forms.ImageList ImageList;
		private System.ComponentModel.IContainer components;
		/// <summary>
		/// Holds the only copy of the text angle; nothing else in the class stores it.
		/// </summary>
		private NumericEditor angleEditor;
		private TextVariableSelector textVariableSelector;
		private TextDataSelector textDataSelector;

		/// <summary>
		/// Cached so the setter can skip work when the value does not change.
		/// </summary>
		private bool textPositionControlsEnabled = true;
		/// <summary>
		/// Read only by ApplyTextProps when a property change arrives; changing it does not restyle
		/// text already formatted.
		/// </summary>
		private bool propsForWholeText = true;

		#region CTor, Dtor

		/// <summary>
		/// Constructor - initialize the GUI.
		/// </summary>
		public RichTextEdit()
		{
			// Must run first because it creates richTextBox and wires every event handler; the
			// keyword color can only be set afterwards.
			InitializeComponent();

			//specify the keyword color
			richTextBox.Settings.KeywordColor = Color.Green;
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// Only the managed path disposes components, which owns the toolbars manager and the
			// image list; hosted child controls are released by the base class through the
			// Controls collection.
			if (disposing)
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		#endregion //CTor, Dtor

		#region Events

		/// <summary>
		/// Occurs if the text was changed.
		/// </summary>
		[Description("Occurs if the text has changed.")]
		public event EventHandler TextValueChanged;

		#endregion //Events

		#region Public members

		#region Text Box

		/// <summary>
		/// Gets the underlying text box object.
		/// </summary>
		[Browsable(false)]
		public TextVariableRichTextBox TextBox
		{
			get
			{
				return richTextBox;
			}
		}

		#endregion //Text Box

		#region Text Orientation

		/// <summary>
		/// Gets or sets the text angle.
		/// </summary>
		[Browsable(false)]
		public double TextAngle
		{
			get
			{
				// Passes straight through to the editor, so the value is bounded by the editor's
				// MaxValue of 2π set during initialization.
				return angleEditor.Value;
			}
			set
			{
				angleEditor.Value = value;
			}
		}

		#endregion //Text Orientation

		#region Text Position

		/// <summary>
		/// Indicates whether the controls for setting the text position are enabled.
		/// </summary>
		[Browsable(false)]
		public bool TextPositionControlsEnabled
		{
			get
			{
				return textPositionControlsEnabled;
			}
			set
			{
				// The angle editor and the selector's TextPositionControlsEnabled are toggled
				// together, and only when the flag actually changes.
				if(textPositionControlsEnabled != value)
				{
					textPositionControlsEnabled = value; 
					angleEditor.Enabled = textPositionControlsEnabled;
					textDataSelector.TextPositionControlsEnabled = textPositionControlsEnabled;
				}
			}
		}

		#endregion //Text Position

		#region Specific Properties

		/// <summary>
		/// Indicating whether the text properties apply to the whole text.
		/// </summary>
		[Description("Indicating whether the text properties apply to the whole text.")]
		[DefaultValue(true)]
		[Category("TextEditor")]
		public bool PropsForWholeText
		{
			get
			{
				return propsForWholeText;
			}
			set
			{
				// Only stored; the choice takes effect the next time the property selector raises
				// TextDataChanged.
				propsForWholeText = value; 
			}
		}

		#endregion //Specific Properties

		#region Text

		/// <summary>
		/// Set a text to be edited in this instance.
		/// </summary>
		/// <param name="text">The text to edit.</param>
		/// <param name="textData">The text properties.</param>
		public void SetText(string text, TextData textData)
		{
			// Color and font are applied before the text so the new content appears in them, and a
			// null textData throws before anything changes. Setting Text raises TextChanged and
			// therefore TextValueChanged, and the selector is updated last to show the same
			// properties.
			richTextBox.ForeColor = textData.Color;
			richTextBox.Font = textData.CreateFont();
			richTextBox.Text = text;
			textDataSelector.TextData = textData;
		}

		#endregion //Text

		#endregion //Public members

		#region Clicked members

		/// <summary>
		/// The click event for the toolbar item.
		/// </summary>
		private void ultraToolbarsManager_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
		{
			// Keys match the button tools built in InitializeComponent; label and container tools
			// match no case and do nothing here.
			switch(e.Tool.Key)
			{
				#region File
				case "New":
					richTextBox.Clear();
					break;
				case "Open":
					// Canceling the dialog leaves the text untouched.
					CyOpenFileDialog openDialog = new CyOpenFileDialog(CyFileType.Text);

					// Call the ShowDialog() method on the OpenFileDialog to display a Windows Open 
					// file-selection dialog box. 
					if(openDialog.ShowDialog(this) != DialogResult.OK)
						break;

					// If the chosen loader is not an ITextLoader, the as cast yields null and the
					// failure is only logged, leaving the box unchanged.
					ITextLoader textLoader = openDialog.ChosenLoader as ITextLoader;
					if(textLoader != null)
						textLoader.Load(richTextBox, openDialog.ChosenFile);
					else
						Logging.Log(this, "Loading File Failed", LoggingType.Error);
					break;
				case "Save":
					// Configure save file dialog box
					CySaveFileDialog saveDialog = new CySaveFileDialog(CyFileType.Text);

					// Call the ShowDialog() method on the SaveFileDialog to display a Windows Save 
					// file-selection dialog box. 
					if(saveDialog.ShowDialog(this) != DialogResult.OK)
						break;

					// Same pattern as Open: a writer that is not an ITextWriter gives null, and
					// only an error is logged.
					ITextWriter textWriter = saveDialog.ChosenWriter as ITextWriter;
					if(textWriter != null)
						textWriter.Write(richTextBox, saveDialog.ChosenFile);
					else
						Logging.Log(this, "Saving File Failed", LoggingType.Error);
					break;
				#endregion //File
				#region Edit
				case "Undo":
					// Checking CanUndo first makes a click with nothing to undo a no-op; Redo is
					// guarded the same way.
					if(richTextBox.CanUndo)
						richTextBox.Undo();
					break;
				case "Redo":
					if(richTextBox.CanRedo)
						richTextBox.Redo();
					break;
				case "Cut":
					richTextBox.Cut();
					break;
				case "Copy":
					richTextBox.Copy();
					break;
				case "Paste":
					richTextBox.Paste();
					break;
				#endregion //Edit
				#region Insert
				case "Paragraph":
					InsertParagraph();
					break;
				#endregion //Insert
			}
		}

		/// <summary>
		/// Raise the <see cref="TextValueChanged"/> event if the text was changed.
		/// </summary>
		private void OnTextValueChanged(object sender, EventArgs e)
		{
			//Raise the TextValueChanged event if the text was changed.
			if (TextValueChanged != null)
				TextValueChanged(sender, e); 
		}

		/// <summary>
		/// Sets the properties of the selected text.
		/// </summary>
		private void OnPropsChanged(object sender, TextDataChangedEventArgs e)
		{
			// Fonts are applied before the event is raised so subscribers see the restyled text;
			// the sender passed on is the selector, not this control.
			ApplyTextProps();

			//Raise the TextValueChanged event if the styles were changed
			OnTextValueChanged(sender, e); 
		}

		/// <summary>
		/// Applies the chosen text properties to the whole text or to the selected text.
		/// </summary>
		private void ApplyTextProps()
		{
			// In whole-text mode the selection is collapsed and the control-wide Font is replaced;
			// otherwise only SelectionFont changes, which with an empty selection affects text
			// typed next at the caret.
			if(propsForWholeText)
			{
				richTextBox.SelectionLength = 0;
				richTextBox.Font = textDataSelector.TextData.CreateFont();
			}
			else
				richTextBox.SelectionFont = textDataSelector.TextData.CreateFont();

			// Runs after every font change so the box redoes its highlighting over the new fonts.
			richTextBox.UpdateSyntaxHighlighting();
		}

		#endregion //Clicked members

		#region Variables

		/// <summary>
		/// Called if a text variable should be inserted.
		/// </summary>
		private void OnTextVariableInsert(object sender, TextVariableInsertEventArgs e)
		{
			// Assigning SelectedText replaces any selected text with the variable key, or inserts
			// it at the caret when nothing is selected.
			richTextBox.SelectedText = e.TextVariable.Key;
			// Moves the caret past the inserted key and collapses the selection, so a second
			// insert lands after the first instead of replacing it.
			richTextBox.SelectionStart = richTextBox.SelectionStart + richTextBox.SelectionLength;
			richTextBox.SelectionLength = 0;
			// Hands focus back from the selector so typing continues in the box.
			richTextBox.Focus();
		}

		#endregion //Variables

		#region Paragraphs
		
		/// <summary>
		/// Inserts a paragraph symbol at the selected position.
		/// </summary>
		private void InsertParagraph()
		{
			// The paragraph mark goes at the caret; any selected text is kept and the mark lands
			// before it. At the end of the text AppendText is enough. Anywhere else the mark is
			// inserted at the caret as selected text.
			if (richTextBox.SelectionStart == richTextBox.Text.Length)
				//No text is selected at the end of the text 
				richTextBox.AppendText("¶");	//insert a paragraph symbol
			else
			{
				//A text is selected - > insert a paragraph symbol at the selected position
				int selectedPos = richTextBox.SelectionStart;
				// For text "abc" with the caret at 1 and "bc" selected, the selection is collapsed
				// so "bc" survives; the result is "a¶bc" with the caret at 2.
				richTextBox.SelectionLength = 0;
				richTextBox.SelectedText = "¶";	//insert a paragraph symbol	
				// The caret is placed just after the inserted mark.
				richTextBox.SelectionStart = selectedPos + 1;
			}			
		}

		#endregion //Paragraphs

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(RichTextEdit));
			Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("UltraToolbar1");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("New");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Open");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Save");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool15 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Cut");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool17 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Copy");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool19 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Paste");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool22 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Paragraph");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool10 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Undo");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool12 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Redo");
			Infragistics.Win.UltraWinToolbars.LabelTool labelTool3 = new Infragistics.Win.UltraWinToolbars.LabelTool("VariablesLabel");
			Infragistics.Win.UltraWinToolbars.ControlContainerTool controlContainerTool4 = new Infragistics.Win.UltraWinToolbars.ControlContainerTool("TextVariableSelector");
			Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar2 = new Infragistics.Win.UltraWinToolbars.UltraToolbar("UltraToolbar2");
			Infragistics.Win.UltraWinToolbars.ControlContainerTool controlContainerTool5 = new Infragistics.Win.UltraWinToolbars.ControlContainerTool("TextDataSelector");
			Infragistics.Win.UltraWinToolbars.LabelTool labelTool2 = new Infragistics.Win.UltraWinToolbars.LabelTool("AngleLabel");
			Infragistics.Win.UltraWinToolbars.ControlContainerTool controlContainerTool6 = new Infragistics.Win.UltraWinToolbars.ControlContainerTool("AngleEditor");
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("New");
			Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Open");
			Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Save");
			Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool9 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Undo");
			Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool11 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Redo");
			Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool14 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Cut");
			Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool16 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Copy");
			Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool18 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Paste");
			Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool21 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Paragraph");
			Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ControlContainerTool controlContainerTool3 = new Infragistics.Win.UltraWinToolbars.ControlContainerTool("AngleEditor");
			Infragistics.Win.UltraWinToolbars.LabelTool labelTool1 = new Infragistics.Win.UltraWinToolbars.LabelTool("AngleLabel");
			Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ControlContainerTool controlContainerTool2 = new Infragistics.Win.UltraWinToolbars.ControlContainerTool("TextDataSelector");
			Infragistics.Win.UltraWinToolbars.LabelTool labelTool4 = new Infragistics.Win.UltraWinToolbars.LabelTool("VariablesLabel");
			Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ControlContainerTool controlContainerTool1 = new Infragistics.Win.UltraWinToolbars.ControlContainerTool("TextVariableSelector");
			this.textVariableSelector = new TextVariableSelector();
			this.textDataSelector = new TextDataSelector();
			this.angleEditor = new NumericEditor();
			this.richTextBox = new TextVariableRichTextBox();
			this.ultraToolbarsManager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
			this.ImageList = new System.Windows.Forms.ImageList(this.components);
			this._RichTextEditUnpinnedTabAreaLeft = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._RichTextEditUnpinnedTabAreaRight = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._RichTextEditUnpinnedTabAreaBottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._RichTextEditToolbarsDockAreaTop = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			((System.ComponentModel.ISupportInitialize)(this.angleEditor)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager)).BeginInit();
			this.SuspendLayout();
			// 
			// textVariableSelector
			// 
			resources.ApplyResources(this.textVariableSelector, "textVariableSelector");
			this.textVariableSelector.Name = "textVariableSelector";
			this.textVariableSelector.TextVariableInsert += new Brivelin.CyGUI.Controls.TextVariableInsertEventHandler(this.OnTextVariableInsert);
			// 
			// textDataSelector
			// 
			resources.ApplyResources(this.textDataSelector, "textDataSelector");
			this.textDataSelector.Name = "textDataSelector";
			this.textDataSelector.TextDataChanged += new Brivelin.CyGUI.Controls.TextDataChangedEventHandler(this.OnPropsChanged);
			// 
			// angleEditor
			// 
			this.angleEditor.BackColor = System.Drawing.Color.Transparent;
			this.angleEditor.LabelWidth = 24;
			resources.ApplyResources(this.angleEditor, "angleEditor");
			this.angleEditor.MaxValue = 6.2831853071795862;
			this.angleEditor.Name = "angleEditor";
			this.angleEditor.Value = 1;
			this.angleEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Angle;
			// 
			// richTextBox
			// 
			this.richTextBox.AutoWordSelection = true;
			this.richTextBox.CausesValidation = false;
			resources.ApplyResources(this.richTextBox, "richTextBox");
			this.richTextBox.Name = "richTextBox";
			this.richTextBox.TextChanged += new System.EventHandler(this.OnTextValueChanged);
			// 
			// ultraToolbarsManager
			// 
			this.ultraToolbarsManager.AlwaysShowMenusExpanded = Infragistics.Win.DefaultableBoolean.True;
			this.ultraToolbarsManager.DesignerFlags = 1;
			this.ultraToolbarsManager.DockWithinContainer = this;
			this.ultraToolbarsManager.ImageListSmall = this.ImageList;
			this.ultraToolbarsManager.RuntimeCustomizationOptions = Infragistics.Win.UltraWinToolbars.RuntimeCustomizationOptions.None;
			this.ultraToolbarsManager.ShowFullMenusDelay = 500;
			this.ultraToolbarsManager.ShowQuickCustomizeButton = false;
			ultraToolbar1.DockedColumn = 0;
			ultraToolbar1.DockedRow = 0;
			ultraToolbar1.IsMainMenuBar = true;
			resources.ApplyResources(ultraToolbar1, "ultraToolbar1");
			buttonTool15.InstanceProps.IsFirstInGroup = true;
			buttonTool22.InstanceProps.IsFirstInGroup = true;
			buttonTool10.InstanceProps.IsFirstInGroup = true;
			labelTool3.InstanceProps.IsFirstInGroup = true;
			controlContainerTool4.Control = this.textVariableSelector;
			ultraToolbar1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
																							  buttonTool2,
																							  buttonTool4,
																							  buttonTool6,
																							  buttonTool15,
																							  buttonTool17,
																							  buttonTool19,
																							  buttonTool22,
																							  buttonTool10,
																							  buttonTool12,
																							  labelTool3,
																							  controlContainerTool4});
			ultraToolbar2.DockedColumn = 0;
			ultraToolbar2.DockedRow = 1;
			resources.ApplyResources(ultraToolbar2, "ultraToolbar2");
			controlContainerTool5.Control = this.textDataSelector;
			controlContainerTool5.InstanceProps.IsFirstInGroup = true;
			labelTool2.InstanceProps.IsFirstInGroup = true;
			controlContainerTool6.Control = this.angleEditor;
			controlContainerTool6.InstanceProps.Width = 98;
			ultraToolbar2.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
																							  controlContainerTool5,
																							  labelTool2,
																							  controlContainerTool6});
			this.ultraToolbarsManager.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
																												 ultraToolbar1,
																												 ultraToolbar2});
			this.ultraToolbarsManager.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
			appearance1.Image = 0;
			buttonTool1.SharedProps.AppearancesSmall.Appearance = appearance1;
			buttonTool1.SharedProps.Caption = resources.GetString("Controls.RichTextEdit.19662");
			buttonTool1.SharedProps.Shortcut = System.Windows.Forms.Shortcut.CtrlN;
			buttonTool1.SharedProps.ToolTipText = resources.GetString("Controls.RichTextEdit.19695");
			appearance2.Image = 1;
			buttonTool3.SharedProps.AppearancesSmall.Appearance = appearance2;
			buttonTool3.SharedProps.Caption = resources.GetString("Controls.RichTextEdit.19736");
			buttonTool3.SharedProps.Shortcut = System.Windows.Forms.Shortcut.CtrlO;
			buttonTool3.SharedProps.ToolTipText = resources.GetString("Controls.RichTextEdit.19771");
			appearance3.Image = 2;
			buttonTool5.SharedProps.AppearancesSmall.Appearance = appearance3;
			buttonTool5.SharedProps.Caption = resources.GetString("Controls.RichTextEdit.19814");
			buttonTool5.SharedProps.Shortcut = System.Windows.Forms.Shortcut.CtrlS;
			buttonTool5.SharedProps.ToolTipText = resources.GetString("Controls.RichTextEdit.19849");
			appearance6.Image = 6;
			buttonTool9.SharedProps.AppearancesSmall.Appearance = appearance6;
			buttonTool9.SharedProps.Caption = resources.GetString("Controls.RichTextEdit.19892");
			buttonTool9.SharedProps.Shortcut = System.Windows.Forms.Shortcut.CtrlZ;
			buttonTool9.SharedProps.ToolTipText = resources.GetString("Controls.RichTextEdit.19927");
			appearance7.Image = 7;
			buttonTool11.SharedProps.AppearancesSmall.Appearance = appearance7;
			buttonTool11.SharedProps.Caption = resources.GetString("Controls.RichTextEdit.19970");
			buttonTool11.SharedProps.Shortcut = System.Windows.Forms.Shortcut.CtrlY;
			buttonTool11.SharedProps.ToolTipText = resources.GetString("Controls.RichTextEdit.20005");
			appearance8.Image = 8;
			buttonTool14.SharedProps.AppearancesSmall.Appearance = appearance8;
			buttonTool14.SharedProps.Caption = resources.GetString("Controls.RichTextEdit.20048");
			buttonTool14.SharedProps.Shortcut = System.Windows.Forms.Shortcut.CtrlX;
			buttonTool14.SharedProps.ToolTipText = resources.GetString("Controls.RichTextEdit.20083");
			appearance9.Image = 9;
			buttonTool16.SharedProps.AppearancesSmall.Appearance = appearance9;
			buttonTool16.SharedProps.Caption = resources.GetString("Controls.RichTextEdit.20126");
			buttonTool16.SharedProps.Shortcut = System.Windows.Forms.Shortcut.CtrlC;
			buttonTool16.SharedProps.ToolTipText = resources.GetString("Controls.RichTextEdit.20161");
			appearance10.Image = 10;
			buttonTool18.SharedProps.AppearancesSmall.Appearance = appearance10;
			buttonTool18.SharedProps.Caption = resources.GetString("Controls.RichTextEdit.20204");
			buttonTool18.SharedProps.Shortcut = System.Windows.Forms.Shortcut.CtrlV;
			buttonTool18.SharedProps.ToolTipText = resources.GetString("Controls.RichTextEdit.20239");
			appearance11.Image = 11;
			buttonTool21.SharedProps.AppearancesSmall.Appearance = appearance11;
			buttonTool21.SharedProps.Caption = resources.GetString("Controls.RichTextEdit.20282");
			buttonTool21.SharedProps.ToolTipText = resources.GetString("Controls.RichTextEdit.20317");
			controlContainerTool3.Control = this.angleEditor;
			controlContainerTool3.SharedProps.Caption = resources.GetString("Controls.RichTextEdit.20360");
			controlContainerTool3.SharedProps.ToolTipText = resources.GetString("Controls.RichTextEdit.20395");
			controlContainerTool3.SharedProps.Width = 98;
			appearance12.Image = 12;
			labelTool1.SharedProps.AppearancesSmall.Appearance = appearance12;
			labelTool1.SharedProps.Caption = resources.GetString("Controls.RichTextEdit.20438");
			labelTool1.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars;
			labelTool1.SharedProps.ToolTipText = resources.GetString("Controls.RichTextEdit.20475");
			controlContainerTool2.Control = this.textDataSelector;
			controlContainerTool2.SharedProps.Caption = resources.GetString("Controls.RichTextEdit.20520");
			controlContainerTool2.SharedProps.ToolTipText = resources.GetString("Controls.RichTextEdit.20557");
			resources.ApplyResources(appearance13, "appearance13");
			labelTool4.SharedProps.AppearancesSmall.AppearanceOnToolbar = appearance13;
			labelTool4.SharedProps.Caption = resources.GetString("Controls.RichTextEdit.20627");
			controlContainerTool1.Control = this.textVariableSelector;
			controlContainerTool1.SharedProps.Caption = resources.GetString("Controls.RichTextEdit.20664");
			controlContainerTool1.SharedProps.CustomizerCaption = resources.GetString("Controls.RichTextEdit.20701");
			this.ultraToolbarsManager.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
																										   buttonTool1,
																										   buttonTool3,
																										   buttonTool5,
																										   buttonTool9,
																										   buttonTool11,
																										   buttonTool14,
																										   buttonTool16,
																										   buttonTool18,
																										   buttonTool21,
																										   controlContainerTool3,
																										   labelTool1,
																										   controlContainerTool2,
																										   labelTool4,
																										   controlContainerTool1});
			this.ultraToolbarsManager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.ultraToolbarsManager_ToolClick);
			// 
			// ImageList
			// 
			this.ImageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("ImageList.ImageStream")));
			this.ImageList.TransparentColor = System.Drawing.Color.Magenta;
			this.ImageList.Images.SetKeyName(0, "");
			this.ImageList.Images.SetKeyName(1, "");
			this.ImageList.Images.SetKeyName(2, "");
			this.ImageList.Images.SetKeyName(3, "");
			this.ImageList.Images.SetKeyName(4, "");
			this.ImageList.Images.SetKeyName(5, "");
			this.ImageList.Images.SetKeyName(6, "");
			this.ImageList.Images.SetKeyName(7, "");
			this.ImageList.Images.SetKeyName(8, "");
			this.ImageList.Images.SetKeyName(9, "");
			this.ImageList.Images.SetKeyName(10, "");
			this.ImageList.Images.SetKeyName(11, "");
			this.ImageList.Images.SetKeyName(12, "");
			// 
			// _RichTextEditUnpinnedTabAreaLeft
			// 
			this._RichTextEditUnpinnedTabAreaLeft.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._RichTextEditUnpinnedTabAreaLeft.BackColor = System.Drawing.SystemColors.Control;
			this._RichTextEditUnpinnedTabAreaLeft.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
			this._RichTextEditUnpinnedTabAreaLeft.ForeColor = System.Drawing.SystemColors.ControlText;
			resources.ApplyResources(this._RichTextEditUnpinnedTabAreaLeft, "_RichTextEditUnpinnedTabAreaLeft");
			this._RichTextEditUnpinnedTabAreaLeft.Name = "_RichTextEditUnpinnedTabAreaLeft";
			this._RichTextEditUnpinnedTabAreaLeft.ToolbarsManager = this.ultraToolbarsManager;
			// 
			// _RichTextEditUnpinnedTabAreaRight
			// 
			this._RichTextEditUnpinnedTabAreaRight.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._RichTextEditUnpinnedTabAreaRight.BackColor = System.Drawing.SystemColors.Control;
			this._RichTextEditUnpinnedTabAreaRight.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
			this._RichTextEditUnpinnedTabAreaRight.ForeColor = System.Drawing.SystemColors.ControlText;
			resources.ApplyResources(this._RichTextEditUnpinnedTabAreaRight, "_RichTextEditUnpinnedTabAreaRight");
			this._RichTextEditUnpinnedTabAreaRight.Name = "_RichTextEditUnpinnedTabAreaRight";
			this._RichTextEditUnpinnedTabAreaRight.ToolbarsManager = this.ultraToolbarsManager;
			// 
			// _RichTextEditUnpinnedTabAreaBottom
			// 
			this._RichTextEditUnpinnedTabAreaBottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._RichTextEditUnpinnedTabAreaBottom.BackColor = System.Drawing.SystemColors.Control;
			this._RichTextEditUnpinnedTabAreaBottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
			this._RichTextEditUnpinnedTabAreaBottom.ForeColor = System.Drawing.SystemColors.ControlText;
			resources.ApplyResources(this._RichTextEditUnpinnedTabAreaBottom, "_RichTextEditUnpinnedTabAreaBottom");
			this._RichTextEditUnpinnedTabAreaBottom.Name = "_RichTextEditUnpinnedTabAreaBottom";
			this._RichTextEditUnpinnedTabAreaBottom.ToolbarsManager = this.ultraToolbarsManager;
			// 
			// _RichTextEditToolbarsDockAreaTop
			// 
			this._RichTextEditToolbarsDockAreaTop.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._RichTextEditToolbarsDockAreaTop.BackColor = System.Drawing.SystemColors.Control;
			this._RichTextEditToolbarsDockAreaTop.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
			this._RichTextEditToolbarsDockAreaTop.ForeColor = System.Drawing.SystemColors.ControlText;
			resources.ApplyResources(this._RichTextEditToolbarsDockAreaTop, "_RichTextEditToolbarsDockAreaTop");
			this._RichTextEditToolbarsDockAreaTop.Name = "_RichTextEditToolbarsDockAreaTop";
			this._RichTextEditToolbarsDockAreaTop.ToolbarsManager = this.ultraToolbarsManager;
			// 
			// RichTextEdit
			// 
			this.Controls.Add(this.textVariableSelector);
			this.Controls.Add(this.textDataSelector);
			this.Controls.Add(this.angleEditor);
			this.Controls.Add(this.richTextBox);
			this.Controls.Add(this._RichTextEditUnpinnedTabAreaLeft);
			this.Controls.Add(this._RichTextEditUnpinnedTabAreaRight);
			this.Controls.Add(this._RichTextEditUnpinnedTabAreaBottom);
			this.Controls.Add(this._RichTextEditToolbarsDockAreaTop);
			this.Name = "RichTextEdit";
			resources.ApplyResources(this, "$this");
			((System.ComponentModel.ISupportInitialize)(this.angleEditor)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion
	}
}
