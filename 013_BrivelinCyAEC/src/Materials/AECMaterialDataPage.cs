/*
 * Provides a dialog page for editing one material record: its name, token and kind of use, its
 * physical values and its mechanical values. The page either builds its controls in the
 * constructor or, when pre-initialized, keeps only a size and caption until PostInitialize builds
 * them. UpdateDialogData copies values between the controls and the AECMaterialData held in Data,
 * in either direction. The updatingDialogData flag makes the copy non-reentrant. OnInitDialogPage
 * may hide the mechanical group and routes every edit to OnDialogPageChanging.
 */
namespace Brivelin.CyAEC.Materials
{
	#region Using Directives	

	using Brivelin.CyGUI.Base;
	using Brivelin.CyGUI.Controls;

	using Infragistics.Win.Misc;
	
	using Brivelin.CyCore;

	using Brivelin.PrilaZo;
	using Brivelin.PrilaZo.Attributes;

	using System;  
	using System.ComponentModel;
	using System.Drawing;
	using System.Windows.Forms;

	using Brivelin.CyAEC.Elements;

	#endregion

	/// <summary>
	/// Its controls sit in three expandable groups inside a scrolling main panel; the Data property
	/// must hold an AECMaterialData for any copy to happen.
	/// </summary>
	public class AECMaterialDataPage : CyUserDialogPage
	{
		#region Controls

		private Label labelName;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor textName;
		/// <summary>
		/// This editor is placed in the mechanical panel, not the physical one, so hiding the
		/// mechanical group also hides it.
		/// </summary>
		private NumericEditor numWeightDensity;
		private Label labelWeightDensity;
		private Label labelRawDensity;
		private NumericEditor numRawDensity;
		private Label labelToken;
		private Infragistics.Win.UltraWinEditors.UltraTextEditor textToken;
		private NumericEditor numThermalConductivity;
		private Label labelThermalConductivity;
		private NumericEditor numSpecificThermalCapacity;
		private Label labelSpecificThermalCapacity;
		private NumericEditor numDiffusionResistanceMin;
		private NumericEditor numDiffusionResistanceMax;
		private Label labelDiffusionResistance1;
		private Label labelDiffusionResistance2;
		private Label labelMechanical1;
		private Label labelMechanical2;
		private Label labelMechanical3;
		private Label labelMechanical4;
		private Label labelMechanical5;
		private NumericEditor numShearModulus;
		private NumericEditor numElasticModulus;
		private NumericEditor numYieldPoint;
		private NumericEditor numTensileStrength;
		private NumericEditor numCompressiveStrength;
		private NumericEditor numPoissonRatio;
		private NumericEditor numTemperatureStrainRatio;
		private Label labelMechanical6;
		private Label labelMechanical7;
		private Label labelKindOfUse;
		private UltraPanel panelMain;
		private UltraExpandableGroupBox groupGeneral;
		private UltraExpandableGroupBoxPanel panelGeneral;
		private UltraExpandableGroupBox groupMechanical;
		private UltraExpandableGroupBoxPanel panelMechanical;
		private UltraExpandableGroupBox groupPhysical;
		private UltraExpandableGroupBoxPanel panelPhysical;
		private UltraExpandableGroupBoxPanel panelUnassigned;
		/// <summary>
		/// Holds four items in a fixed order; both switches in UpdateDialogData depend on that
		/// order.
		/// </summary>
		private Infragistics.Win.UltraWinEditors.UltraComboEditor comboKindOfUse;

		#endregion

		#region Constructors

		/// <summary>
		/// class constructor
		/// </summary>
		public AECMaterialDataPage()
			: this(false)
		{
		}
		
		/// <summary>
		/// class constructor
		/// </summary>
		public AECMaterialDataPage(bool preInitialize)
		{
			// A pre-initialized page keeps only its size and caption, read from its resources, and
			// sets the preInitialized flag. The host can then size and title the page before any
			// control exists.
			if (preInitialize)
			{
				preInitialized = true;

				System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(AECMaterialDataPage));
				preInitSize = ((System.Drawing.Size)(resources.GetObject(A.PP.L(4867))));
				preInitText = resources.GetString(A.PP.L(4888));

				// Returning here skips PostInitialize, so every control field stays null until
				// PostInitialize runs. UpdateDialogData must not run before that.
				return;
			}

			PostInitialize();
		}

		/// <summary>
		/// Builds the controls; a pre-initialized page (AddDialogPages) does so when the dialog first shows it.
		/// </summary>
		public override void PostInitialize()
		{
			// The base post-initialization runs before the controls are created.
			base.PostInitialize();
			InitializeComponent();
		}

		#endregion

		#region Override Methods

		/// <summary>
		/// Releases the unmanaged resources used by the page and optionally releases the managed resources.
		/// </summary>
		/// <param name="disposing">True to release both managed and unmanaged resources; otherwise, false to release only unmanaged resources.</param>
		protected override void Dispose(bool disposing)
		{
			// The container is released only on an explicit dispose; on the finalizer path only
			// the base runs.
			if( disposing )
			{
				if (components != null)
				{
					components.Dispose();
				}
			}

			base.Dispose( disposing );
		}

		/// <summary>
		/// update the dialog data
		/// </summary>
		/// <param name="updateDialogData">
		/// if true, each control is read and dialogData is updated
		/// if false, each control is initialized from dialogData
		/// </param>
		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			// prevent entering this function if is busy
			if (updatingDialogData) return UpdateDialogDataResult.ok;

			// The 'as' cast gives null both when Data is unset and when it holds another type.
			// Either case returns errorDataNull before the busy flag is set.
			AECMaterialData userData = this.Data as AECMaterialData;

			// in certain cases this.Data is null
			if (userData == null) return UpdateDialogDataResult.errorDataNull;

			// initialize
			updatingDialogData = true;

			UpdateDialogDataResult retValUpdateDialogData;

			// True copies controls into the record and reports dataUpdated; false fills the
			// controls from the record and reports controlsUpdated.
			if (updateDialogData) // update AECMaterialData object (userData) from dialog controls
							{
				userData.Name = textName.Text;
				userData.Token = textToken.Text;
				// Values are copied as the editors hold them; the only limit shown is each
				// editor's MaxValue of 100000.
				userData.RawDensity = numRawDensity.Value;
				userData.WeightDensity = numWeightDensity.Value;
				userData.ThermalConductivity = numThermalConductivity.Value;
				userData.SpecificThermalCapacity = numSpecificThermalCapacity.Value;
				userData.DiffusionResistanceMin = numDiffusionResistanceMin.Value;
				userData.DiffusionResistanceMax = numDiffusionResistanceMax.Value;


				userData.CompressiveStrength = numCompressiveStrength.Value;
				userData.TensileStrength = numTensileStrength.Value;
				userData.YieldPoint = numYieldPoint.Value;
				userData.ElasticModulus = numElasticModulus.Value;
				userData.ShearModulus = numShearModulus.Value;

				userData.PoissonRatio = numPoissonRatio.Value;

				userData.TemperatureStrainRatio = numTemperatureStrainRatio.Value;


				// The index maps to the item order in comboKindOfUse. For example, index 2 (the
				// third item) gives air_weak_ventilated. An index of -1 (nothing selected) or
				// anything above 3 falls to the default and stores material.
				switch (comboKindOfUse.SelectedIndex)
				{
					case 0: userData.MaterialKindOfUse = eAECMaterialKindOfuse.material; break;
					case 1: userData.MaterialKindOfUse = eAECMaterialKindOfuse.air_static; break;
					case 2: userData.MaterialKindOfUse = eAECMaterialKindOfuse.air_weak_ventilated; break;
					case 3: userData.MaterialKindOfUse = eAECMaterialKindOfuse.air_highly_ventilated; break;
					default: userData.MaterialKindOfUse = eAECMaterialKindOfuse.material;break;

				}

				retValUpdateDialogData = UpdateDialogDataResult.dataUpdated;
			}
			else /* use an instance of "AECMaterialData" for initializing the controls */
			{


					// Setting these values raises the TextChanged and ValueChanging events hooked
					// in OnInitDialogPage. Any re-entrant call to UpdateDialogData made meanwhile
					// returns ok at once, because the busy flag is still set.
					textName.Text = userData.Name;
					textToken.Text =  userData.Token;
					 numRawDensity.Value  = userData.RawDensity;
					 numWeightDensity.Value = userData.WeightDensity;
					 numThermalConductivity.Value =  userData.ThermalConductivity;
					 numSpecificThermalCapacity.Value = userData.SpecificThermalCapacity;
					 numDiffusionResistanceMin.Value =  userData.DiffusionResistanceMin;
					 numDiffusionResistanceMax.Value =  userData.DiffusionResistanceMax;


					 numCompressiveStrength.Value =  userData.CompressiveStrength;
					 numTensileStrength.Value = userData.TensileStrength ;
					numYieldPoint.Value =userData.YieldPoint;
					 numElasticModulus.Value =  userData.ElasticModulus;
					 numShearModulus.Value =  userData.ShearModulus;

					 numPoissonRatio.Value =  userData.PoissonRatio;

					 numTemperatureStrainRatio.Value =  userData.TemperatureStrainRatio;

					// This is the reverse of the switch above. An enum value outside the four
					// listed selects index 0, so the material entry is shown.
					switch ( userData.MaterialKindOfUse)
					{
						case eAECMaterialKindOfuse.material : comboKindOfUse.SelectedIndex = 0; break;
						case eAECMaterialKindOfuse.air_static : comboKindOfUse.SelectedIndex = 1; break;
						case eAECMaterialKindOfuse.air_weak_ventilated : comboKindOfUse.SelectedIndex = 2; break;
						case eAECMaterialKindOfuse.air_highly_ventilated : comboKindOfUse.SelectedIndex = 3; break;
						default: comboKindOfUse.SelectedIndex = 0; break;

					}

				retValUpdateDialogData = UpdateDialogDataResult.controlsUpdated;
			}

			// free
			updatingDialogData = false;

			// The busy flag has already been cleared here, so the next call copies again.
			return retValUpdateDialogData;

		
		}

		/// <summary>
		/// initializes the dialog page
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		protected override void OnInitDialogPage(object sender, CyInitDialogEventArgs e)
		{
			// Be careful to call this --> 
			base.OnInitDialogPage(sender, e);

			// The mechanical group is hidden only when a plug-in host exists, the base property
			// collection is non-empty, and it holds no list for BaseWall at index 0. If the host
			// or the collection is null or empty, the group stays visible.
			if (CyCore.Application.PlugInHost != null &&
				CyCore.Application.BaseProps != null &&
				CyCore.Application.BaseProps.Count > 0 &&
				CyCore.Application.BaseProps.FindBasePropertiesList(typeof(BaseWall), 0).Count < 1)
			{
				// Hiding changes only visibility: UpdateDialogData still reads and writes the
				// mechanical editors, weight density among them.
				groupMechanical.Visible = false;
			}

			// An edit marks the data as changing, so OK reads the controls back (nothing else raises it).
			foreach (Control control in new Control[] { textName, textToken, comboKindOfUse })
				control.TextChanged += new EventHandler(base.OnDialogPageChanging);
			// Numeric editors report edits through ValueChanging; the text boxes and the combo use
			// TextChanged. All of them reach the same base handler.
			foreach (NumericEditor editor in new NumericEditor[] { numRawDensity, numWeightDensity, numThermalConductivity, numSpecificThermalCapacity, numDiffusionResistanceMin, numDiffusionResistanceMax, numCompressiveStrength, numTensileStrength, numYieldPoint, numElasticModulus, numShearModulus, numPoissonRatio, numTemperatureStrainRatio })
				editor.ValueChanging += new EventHandler(base.OnDialogPageChanging);

			// Selecting the name text lets the user overwrite the name by typing at once.
			textName.SelectAll();
		}

		#endregion

		#region Component Designer generated code
		/// <summary>
		/// required designer variable
		/// </summary>
		private System.ComponentModel.IContainer components;

		/// <summary>
		/// required designer method 
		/// </summary>
		/// <remarks>method is called in the default constructor
		/// !!! DO NOT CHANGE !!!</remarks>
		private void InitializeComponent()
		{
			
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AECMaterialDataPage));
			Infragistics.Win.ValueListItem valueListItem1 = new Infragistics.Win.ValueListItem();
			Infragistics.Win.ValueListItem valueListItem2 = new Infragistics.Win.ValueListItem();
			Infragistics.Win.ValueListItem valueListItem3 = new Infragistics.Win.ValueListItem();
			Infragistics.Win.ValueListItem valueListItem4 = new Infragistics.Win.ValueListItem();
			this.labelKindOfUse = new System.Windows.Forms.Label();
			this.labelMechanical7 = new System.Windows.Forms.Label();
			this.labelMechanical6 = new System.Windows.Forms.Label();
			this.numTemperatureStrainRatio = new Brivelin.CyGUI.Controls.NumericEditor();
			this.numPoissonRatio = new Brivelin.CyGUI.Controls.NumericEditor();
			this.labelMechanical1 = new System.Windows.Forms.Label();
			this.labelMechanical2 = new System.Windows.Forms.Label();
			this.labelMechanical3 = new System.Windows.Forms.Label();
			this.labelMechanical4 = new System.Windows.Forms.Label();
			this.labelMechanical5 = new System.Windows.Forms.Label();
			this.labelDiffusionResistance2 = new System.Windows.Forms.Label();
			this.labelDiffusionResistance1 = new System.Windows.Forms.Label();
			this.labelSpecificThermalCapacity = new System.Windows.Forms.Label();
			this.numShearModulus = new Brivelin.CyGUI.Controls.NumericEditor();
			this.numElasticModulus = new Brivelin.CyGUI.Controls.NumericEditor();
			this.numYieldPoint = new Brivelin.CyGUI.Controls.NumericEditor();
			this.numTensileStrength = new Brivelin.CyGUI.Controls.NumericEditor();
			this.numCompressiveStrength = new Brivelin.CyGUI.Controls.NumericEditor();
			this.numDiffusionResistanceMax = new Brivelin.CyGUI.Controls.NumericEditor();
			this.numDiffusionResistanceMin = new Brivelin.CyGUI.Controls.NumericEditor();
			this.numSpecificThermalCapacity = new Brivelin.CyGUI.Controls.NumericEditor();
			this.textToken = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.labelToken = new System.Windows.Forms.Label();
			this.numThermalConductivity = new Brivelin.CyGUI.Controls.NumericEditor();
			this.labelThermalConductivity = new System.Windows.Forms.Label();
			this.numWeightDensity = new Brivelin.CyGUI.Controls.NumericEditor();
			this.labelWeightDensity = new System.Windows.Forms.Label();
			this.labelRawDensity = new System.Windows.Forms.Label();
			this.numRawDensity = new Brivelin.CyGUI.Controls.NumericEditor();
			this.labelName = new System.Windows.Forms.Label();
			this.textName = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.panelMain = new Infragistics.Win.Misc.UltraPanel();
			this.groupGeneral = new Infragistics.Win.Misc.UltraExpandableGroupBox();
			this.panelGeneral = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
			this.groupMechanical = new Infragistics.Win.Misc.UltraExpandableGroupBox();
			this.panelMechanical = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
			this.groupPhysical = new Infragistics.Win.Misc.UltraExpandableGroupBox();
			this.panelPhysical = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
			this.panelUnassigned = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
			this.comboKindOfUse = new Infragistics.Win.UltraWinEditors.UltraComboEditor();
			((System.ComponentModel.ISupportInitialize)(this.numTemperatureStrainRatio)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.numPoissonRatio)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.numShearModulus)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.numElasticModulus)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.numYieldPoint)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.numTensileStrength)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.numCompressiveStrength)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.numDiffusionResistanceMax)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.numDiffusionResistanceMin)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.numSpecificThermalCapacity)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.textToken)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.numThermalConductivity)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.numWeightDensity)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.numRawDensity)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.textName)).BeginInit();
			this.panelMain.ClientArea.SuspendLayout();
			this.panelMain.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.groupMechanical)).BeginInit();
			this.groupMechanical.SuspendLayout();
			this.panelMechanical.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.groupPhysical)).BeginInit();
			this.groupPhysical.SuspendLayout();
			this.panelPhysical.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.groupGeneral)).BeginInit();
			this.groupGeneral.SuspendLayout();
			this.panelGeneral.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.comboKindOfUse)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
			this.SuspendLayout();
			// 
			// labelKindOfUse
			// 
			resources.ApplyResources(this.labelKindOfUse, "ML");
			this.labelKindOfUse.BackColor = System.Drawing.Color.Transparent;
			this.labelKindOfUse.Name = "ML";
			// 
			// labelMechanical7
			// 
			resources.ApplyResources(this.labelMechanical7, "JL");
			this.labelMechanical7.BackColor = System.Drawing.Color.Transparent;
			this.labelMechanical7.Name = "JL";
			// 
			// labelMechanical6
			// 
			resources.ApplyResources(this.labelMechanical6, "BL");
			this.labelMechanical6.BackColor = System.Drawing.Color.Transparent;
			this.labelMechanical6.Name = "BL";
			// 
			// numTemperatureStrainRatio
			// 
			this.numTemperatureStrainRatio.BackColor = System.Drawing.Color.Transparent;
			this.numTemperatureStrainRatio.LabelVisibility = Brivelin.CyGUI.Controls.LabelVisibility.Never;
			this.numTemperatureStrainRatio.LabelWidth = 48;
			resources.ApplyResources(this.numTemperatureStrainRatio, "xx");
			this.numTemperatureStrainRatio.MaxValue = 100000D;
			this.numTemperatureStrainRatio.Name = "xx";
			this.numTemperatureStrainRatio.Value = 1D;
			this.numTemperatureStrainRatio.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
			// 
			// numPoissonRatio
			// 
			this.numPoissonRatio.BackColor = System.Drawing.Color.Transparent;
			this.numPoissonRatio.LabelVisibility = Brivelin.CyGUI.Controls.LabelVisibility.Never;
			this.numPoissonRatio.LabelWidth = 48;
			resources.ApplyResources(this.numPoissonRatio, "xw");
			this.numPoissonRatio.MaxValue = 100000D;
			this.numPoissonRatio.Name = "xw";
			this.numPoissonRatio.Value = 1D;
			this.numPoissonRatio.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
			// 
			// labelMechanical1
			// 
			resources.ApplyResources(this.labelMechanical1, "O");
			this.labelMechanical1.BackColor = System.Drawing.Color.Transparent;
			this.labelMechanical1.Name = "O";
			// 
			// labelMechanical2
			// 
			resources.ApplyResources(this.labelMechanical2, "V");
			this.labelMechanical2.BackColor = System.Drawing.Color.Transparent;
			this.labelMechanical2.Name = "V";
			// 
			// labelMechanical3
			// 
			resources.ApplyResources(this.labelMechanical3, "F");
			this.labelMechanical3.BackColor = System.Drawing.Color.Transparent;
			this.labelMechanical3.Name = "F";
			// 
			// labelMechanical4
			// 
			resources.ApplyResources(this.labelMechanical4, "ZL");
			this.labelMechanical4.BackColor = System.Drawing.Color.Transparent;
			this.labelMechanical4.Name = "ZL";
			// 
			// labelMechanical5
			// 
			resources.ApplyResources(this.labelMechanical5, "LL");
			this.labelMechanical5.BackColor = System.Drawing.Color.Transparent;
			this.labelMechanical5.Name = "LL";
			// 
			// labelDiffusionResistance2
			// 
			resources.ApplyResources(this.labelDiffusionResistance2, "K");
			this.labelDiffusionResistance2.BackColor = System.Drawing.Color.Transparent;
			this.labelDiffusionResistance2.Name = "K";
			// 
			// labelDiffusionResistance1
			// 
			resources.ApplyResources(this.labelDiffusionResistance1, "xq");
			this.labelDiffusionResistance1.BackColor = System.Drawing.Color.Transparent;
			this.labelDiffusionResistance1.Name = "xq";
			// 
			// labelSpecificThermalCapacity
			// 
			resources.ApplyResources(this.labelSpecificThermalCapacity, "U");
			this.labelSpecificThermalCapacity.BackColor = System.Drawing.Color.Transparent;
			this.labelSpecificThermalCapacity.Name = "U";
			// 
			// numShearModulus
			// 
			this.numShearModulus.BackColor = System.Drawing.Color.Transparent;
			this.numShearModulus.LabelWidth = 48;
			resources.ApplyResources(this.numShearModulus, "xr");
			this.numShearModulus.MaxValue = 100000D;
			this.numShearModulus.Name = "xr";
			this.numShearModulus.Value = 1D;
			this.numShearModulus.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Stress;
			// 
			// numElasticModulus
			// 
			this.numElasticModulus.BackColor = System.Drawing.Color.Transparent;
			this.numElasticModulus.LabelWidth = 48;
			resources.ApplyResources(this.numElasticModulus, "xs");
			this.numElasticModulus.MaxValue = 100000D;
			this.numElasticModulus.Name = "xs";
			this.numElasticModulus.Value = 1D;
			this.numElasticModulus.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Stress;
			// 
			// numYieldPoint
			// 
			this.numYieldPoint.BackColor = System.Drawing.Color.Transparent;
			this.numYieldPoint.LabelWidth = 48;
			resources.ApplyResources(this.numYieldPoint, "xt");
			this.numYieldPoint.MaxValue = 100000D;
			this.numYieldPoint.Name = "xt";
			this.numYieldPoint.Value = 1D;
			this.numYieldPoint.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Stress;
			// 
			// numTensileStrength
			// 
			this.numTensileStrength.BackColor = System.Drawing.Color.Transparent;
			this.numTensileStrength.LabelWidth = 48;
			resources.ApplyResources(this.numTensileStrength, "xu");
			this.numTensileStrength.MaxValue = 100000D;
			this.numTensileStrength.Name = "xu";
			this.numTensileStrength.Value = 1D;
			this.numTensileStrength.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Stress;
			// 
			// numCompressiveStrength
			// 
			this.numCompressiveStrength.BackColor = System.Drawing.Color.Transparent;
			this.numCompressiveStrength.LabelWidth = 48;
			resources.ApplyResources(this.numCompressiveStrength, "xv");
			this.numCompressiveStrength.MaxValue = 100000D;
			this.numCompressiveStrength.Name = "xv";
			this.numCompressiveStrength.Value = 1D;
			this.numCompressiveStrength.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Stress;
			// 
			// numDiffusionResistanceMax
			// 
			this.numDiffusionResistanceMax.BackColor = System.Drawing.Color.Transparent;
			this.numDiffusionResistanceMax.LabelVisibility = Brivelin.CyGUI.Controls.LabelVisibility.Never;
			this.numDiffusionResistanceMax.LabelWidth = 48;
			resources.ApplyResources(this.numDiffusionResistanceMax, "xp");
			this.numDiffusionResistanceMax.MaxValue = 100000D;
			this.numDiffusionResistanceMax.Name = "xp";
			this.numDiffusionResistanceMax.Value = 1D;
			// 
			// numDiffusionResistanceMin
			// 
			this.numDiffusionResistanceMin.BackColor = System.Drawing.Color.Transparent;
			this.numDiffusionResistanceMin.LabelVisibility = Brivelin.CyGUI.Controls.LabelVisibility.Never;
			this.numDiffusionResistanceMin.LabelWidth = 48;
			resources.ApplyResources(this.numDiffusionResistanceMin, "xo");
			this.numDiffusionResistanceMin.MaxValue = 100000D;
			this.numDiffusionResistanceMin.Name = "xo";
			this.numDiffusionResistanceMin.Value = 1D;
			// 
			// numSpecificThermalCapacity
			// 
			this.numSpecificThermalCapacity.BackColor = System.Drawing.Color.Transparent;
			this.numSpecificThermalCapacity.LabelWidth = 48;
			resources.ApplyResources(this.numSpecificThermalCapacity, "xn");
			this.numSpecificThermalCapacity.MaxValue = 100000D;
			this.numSpecificThermalCapacity.Name = "xn";
			this.numSpecificThermalCapacity.Value = 1D;
			this.numSpecificThermalCapacity.ValueType = Brivelin.CyGUI.Controls.NumericValueType.ThermalCapacity;
			// 
			// textToken
			// 
			resources.ApplyResources(this.textToken, "xl");
			this.textToken.Name = "xl";
			// 
			// labelToken
			// 
			resources.ApplyResources(this.labelToken, "T");
			this.labelToken.BackColor = System.Drawing.Color.Transparent;
			this.labelToken.Name = "T";
			// 
			// numThermalConductivity
			// 
			this.numThermalConductivity.BackColor = System.Drawing.Color.Transparent;
			this.numThermalConductivity.LabelWidth = 48;
			resources.ApplyResources(this.numThermalConductivity, "xm");
			this.numThermalConductivity.MaxValue = 100000D;
			this.numThermalConductivity.Name = "xm";
			this.numThermalConductivity.Value = 1D;
			this.numThermalConductivity.ValueType = Brivelin.CyGUI.Controls.NumericValueType.ThermalConductivity;
			// 
			// labelThermalConductivity
			// 
			resources.ApplyResources(this.labelThermalConductivity, "H");
			this.labelThermalConductivity.BackColor = System.Drawing.Color.Transparent;
			this.labelThermalConductivity.Name = "H";
			// 
			// numWeightDensity
			// 
			this.numWeightDensity.BackColor = System.Drawing.Color.Transparent;
			this.numWeightDensity.LabelWidth = 48;
			resources.ApplyResources(this.numWeightDensity, "xj");
			this.numWeightDensity.MaxValue = 100000D;
			this.numWeightDensity.Name = "xj";
			this.numWeightDensity.Value = 1D;
			this.numWeightDensity.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Density;
			// 
			// labelWeightDensity
			// 
			resources.ApplyResources(this.labelWeightDensity, "M");
			this.labelWeightDensity.BackColor = System.Drawing.Color.Transparent;
			this.labelWeightDensity.Name = "M";
			// 
			// labelRawDensity
			// 
			resources.ApplyResources(this.labelRawDensity, "P");
			this.labelRawDensity.BackColor = System.Drawing.Color.Transparent;
			this.labelRawDensity.Name = "P";
			// 
			// numRawDensity
			// 
			this.numRawDensity.BackColor = System.Drawing.Color.Transparent;
			this.numRawDensity.LabelWidth = 48;
			resources.ApplyResources(this.numRawDensity, "xk");
			this.numRawDensity.MaxValue = 100000D;
			this.numRawDensity.Name = "xk";
			this.numRawDensity.Value = 1D;
			this.numRawDensity.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Density;
			// 
			// labelName
			// 
			resources.ApplyResources(this.labelName, "L");
			this.labelName.BackColor = System.Drawing.Color.Transparent;
			this.labelName.Name = "L";
			// 
			// textName
			// 
			resources.ApplyResources(this.textName, "xi");
			this.textName.Name = "xi";
			// 
			// panelMain
			// 
			this.panelMain.AutoScroll = true;
			// 
			// panelMain.ClientArea
			// 
			this.panelMain.ClientArea.Controls.Add(this.groupMechanical);
			this.panelMain.ClientArea.Controls.Add(this.groupPhysical);
			this.panelMain.ClientArea.Controls.Add(this.groupGeneral);
			resources.ApplyResources(this.panelMain, "xy");
			this.panelMain.Name = "xy";
			// 
			// groupMechanical
			// 
			this.groupMechanical.Controls.Add(this.panelMechanical);
			resources.ApplyResources(this.groupMechanical, "yb");
			this.groupMechanical.ExpandedSize = new System.Drawing.Size(327, 230);
			this.groupMechanical.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.Rounded4;
			this.groupMechanical.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder;
			this.groupMechanical.Name = "yb";
			this.groupMechanical.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003;
			// 
			// panelMechanical
			// 
			this.panelMechanical.Controls.Add(this.labelMechanical7);
			this.panelMechanical.Controls.Add(this.numWeightDensity);
			this.panelMechanical.Controls.Add(this.labelMechanical6);
			this.panelMechanical.Controls.Add(this.labelWeightDensity);
			this.panelMechanical.Controls.Add(this.numTemperatureStrainRatio);
			this.panelMechanical.Controls.Add(this.labelMechanical5);
			this.panelMechanical.Controls.Add(this.numPoissonRatio);
			this.panelMechanical.Controls.Add(this.numCompressiveStrength);
			this.panelMechanical.Controls.Add(this.labelMechanical1);
			this.panelMechanical.Controls.Add(this.numTensileStrength);
			this.panelMechanical.Controls.Add(this.labelMechanical2);
			this.panelMechanical.Controls.Add(this.numYieldPoint);
			this.panelMechanical.Controls.Add(this.labelMechanical3);
			this.panelMechanical.Controls.Add(this.numElasticModulus);
			this.panelMechanical.Controls.Add(this.labelMechanical4);
			this.panelMechanical.Controls.Add(this.numShearModulus);
			resources.ApplyResources(this.panelMechanical, "yc");
			this.panelMechanical.Name = "yc";
			// 
			// groupPhysical
			// 
			this.groupPhysical.Controls.Add(this.panelPhysical);
			resources.ApplyResources(this.groupPhysical, "yd");
			this.groupPhysical.ExpandedSize = new System.Drawing.Size(327, 155);
			this.groupPhysical.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.Rounded4;
			this.groupPhysical.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder;
			this.groupPhysical.Name = "yd";
			this.groupPhysical.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003;
			// 
			// panelPhysical
			// 
			this.panelPhysical.Controls.Add(this.labelRawDensity);
			this.panelPhysical.Controls.Add(this.numRawDensity);
			this.panelPhysical.Controls.Add(this.labelSpecificThermalCapacity);
			this.panelPhysical.Controls.Add(this.labelThermalConductivity);
			this.panelPhysical.Controls.Add(this.numThermalConductivity);
			this.panelPhysical.Controls.Add(this.numSpecificThermalCapacity);
			this.panelPhysical.Controls.Add(this.numDiffusionResistanceMin);
			this.panelPhysical.Controls.Add(this.numDiffusionResistanceMax);
			this.panelPhysical.Controls.Add(this.labelDiffusionResistance1);
			this.panelPhysical.Controls.Add(this.labelDiffusionResistance2);
			resources.ApplyResources(this.panelPhysical, "ye");
			this.panelPhysical.Name = "ye";
			// 
			// groupGeneral
			// 
			this.groupGeneral.Controls.Add(this.panelGeneral);
			resources.ApplyResources(this.groupGeneral, "xz");
			this.groupGeneral.ExpandedSize = new System.Drawing.Size(327, 110);
			this.groupGeneral.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.Rounded4;
			this.groupGeneral.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOutsideBorder;
			this.groupGeneral.Name = "xz";
			this.groupGeneral.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003;
			// 
			// panelGeneral
			// 
			this.panelGeneral.Controls.Add(this.comboKindOfUse);
			this.panelGeneral.Controls.Add(this.labelName);
			this.panelGeneral.Controls.Add(this.labelKindOfUse);
			this.panelGeneral.Controls.Add(this.textName);
			this.panelGeneral.Controls.Add(this.labelToken);
			this.panelGeneral.Controls.Add(this.textToken);
			resources.ApplyResources(this.panelGeneral, "ya");
			this.panelGeneral.Name = "ya";
			// 
			// panelUnassigned
			// 
			resources.ApplyResources(this.panelUnassigned, "yf");
			this.panelUnassigned.Name = "yf";
			// 
			// comboKindOfUse
			// 
			this.comboKindOfUse.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Office2007;
			valueListItem1.DataValue = "item0";
			resources.ApplyResources(valueListItem1, "valueListItem1");
			valueListItem1.ForceApplyResources = "";
			valueListItem2.DataValue = "item1";
			resources.ApplyResources(valueListItem2, "valueListItem2");
			valueListItem2.ForceApplyResources = "";
			valueListItem3.DataValue = "item2";
			resources.ApplyResources(valueListItem3, "valueListItem3");
			valueListItem3.ForceApplyResources = "";
			valueListItem4.DataValue = "item3";
			resources.ApplyResources(valueListItem4, "valueListItem4");
			valueListItem4.ForceApplyResources = "";
			this.comboKindOfUse.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem1,
            valueListItem2,
            valueListItem3,
            valueListItem4});
			resources.ApplyResources(this.comboKindOfUse, "yg");
			this.comboKindOfUse.Name = "yg";
			// 
			// AECMaterialDataPage
			// 
			this.BackColor = System.Drawing.Color.Transparent;
			this.Controls.Add(this.panelMain);
			this.Name = "AECMaterialDataPage";
			resources.ApplyResources(this, "$this");
			((System.ComponentModel.ISupportInitialize)(this.numTemperatureStrainRatio)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.numPoissonRatio)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.numShearModulus)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.numElasticModulus)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.numYieldPoint)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.numTensileStrength)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.numCompressiveStrength)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.numDiffusionResistanceMax)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.numDiffusionResistanceMin)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.numSpecificThermalCapacity)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.textToken)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.numThermalConductivity)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.numWeightDensity)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.numRawDensity)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.textName)).EndInit();
			this.panelMain.ClientArea.ResumeLayout(false);
			this.panelMain.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.groupMechanical)).EndInit();
			this.groupMechanical.ResumeLayout(false);
			this.panelMechanical.ResumeLayout(false);
			this.panelMechanical.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.groupPhysical)).EndInit();
			this.groupPhysical.ResumeLayout(false);
			this.panelPhysical.ResumeLayout(false);
			this.panelPhysical.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.groupGeneral)).EndInit();
			this.groupGeneral.ResumeLayout(false);
			this.panelGeneral.ResumeLayout(false);
			this.panelGeneral.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.comboKindOfUse)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this)).EndInit();
			this.ResumeLayout(false);

		}	// private void InitializeComponent()	

		#endregion
	}  // public class AECMaterialDataPage 
} // namespace Brivelin.CyAEC.Materials
