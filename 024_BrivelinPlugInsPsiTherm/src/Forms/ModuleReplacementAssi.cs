using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using System.Xml.Serialization;
using Brivelin.PrilaZo;
using Brivelin.PlugIns.PsiTherm.Elements;

namespace Brivelin.PlugIns.PsiTherm.Forms
{
	/// <summary>
	/// The module replacement assistant: the replacement catalogue (BB2 number, name and the two
	/// reference psi values of detail and replacement) read from ModuleReplacements.xml in the
	/// replacement modules folder; the chosen entry is written into a copy of the detail's properties.
	/// </summary>
	public class ModuleReplacementAssi : Form
	{
		public class ReplacementEntry
		{
			public int BB2Nr;
			public string Name;
			public double PsiRefDet;
			public double PsiRefErs;

			public override string ToString()
			{
				return BB2Nr + "  " + Name;
			}
		}

		public class ReplacementList : List<ReplacementEntry>
		{
		}

		public const string CatalogueFileName = "ModuleReplacements.xml";

		private ListBox listEntries;
		private Button btnOK;
		private Button btnCancel;
		private PsiDetailProperties detailProperties;

		public ModuleReplacementAssi()
		{
			InitializeComponent();
		}

		/// <summary>The catalogue; empty when its file is missing or can't be read.</summary>
		public static ReplacementList LoadReplacements()
		{
			string path = Path.Combine(PsiModuleSymbol.GetPath(ePsiThermModuleCalcType.replacement), CatalogueFileName);
			try
			{
				if (File.Exists(path))
				{
					using (FileStream stream = File.OpenRead(path))
					{
						return (ReplacementList)new XmlSerializer(typeof(ReplacementList)).Deserialize(stream);
					}
				}
			}
			catch (Exception e)
			{
				Logging.Log(path, e.Message, LoggingType.Error);
			}
			return new ReplacementList();
		}

		/// <summary>Shows the catalogue with the detail's module number selected.</summary>
		public void Initialize(PsiDetailProperties props, ReplacementList replacements)
		{
			this.detailProperties = new PsiDetailProperties(props);
			this.listEntries.Items.Clear();
			foreach (ReplacementEntry entry in replacements)
			{
				int index = this.listEntries.Items.Add(entry);
				if (entry.BB2Nr == props.ModuleNum)
				{
					this.listEntries.SelectedIndex = index;
				}
			}
		}

		public PsiDetailProperties DetailProperties
		{
			get { return this.detailProperties; }
		}

		private void btnOK_Click(object sender, EventArgs e)
		{
			ReplacementEntry entry = this.listEntries.SelectedItem as ReplacementEntry;
			if (entry == null)
			{
				return;
			}
			this.detailProperties.ModuleCalcType = ePsiThermModuleCalcType.replacement;
			this.detailProperties.ModuleNum = entry.BB2Nr;
			this.detailProperties.ModuleName = entry.Name;
			this.detailProperties.ModulePsiRefDet = entry.PsiRefDet;
			this.detailProperties.ModulePsiRefErs = entry.PsiRefErs;
			this.DialogResult = DialogResult.OK;
		}

		private void InitializeComponent()
		{
			this.listEntries = new ListBox();
			this.btnOK = new Button();
			this.btnCancel = new Button();
			this.SuspendLayout();
			this.listEntries.Location = new System.Drawing.Point(8, 8);
			this.listEntries.Size = new System.Drawing.Size(376, 212);
			this.listEntries.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			this.listEntries.DoubleClick += new EventHandler(this.btnOK_Click);
			this.btnOK.Location = new System.Drawing.Point(208, 228);
			this.btnOK.Size = new System.Drawing.Size(84, 24);
			this.btnOK.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			this.btnOK.Text = "OK";
			this.btnOK.Click += new EventHandler(this.btnOK_Click);
			this.btnCancel.Location = new System.Drawing.Point(300, 228);
			this.btnCancel.Size = new System.Drawing.Size(84, 24);
			this.btnCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			this.btnCancel.DialogResult = DialogResult.Cancel;
			this.AcceptButton = this.btnOK;
			this.CancelButton = this.btnCancel;
			this.ClientSize = new System.Drawing.Size(392, 260);
			this.Controls.Add(this.listEntries);
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.btnCancel);
			this.FormBorderStyle = FormBorderStyle.SizableToolWindow;
			this.StartPosition = FormStartPosition.CenterParent;
			this.ShowInTaskbar = false;
			this.ResumeLayout(false);
		}
	}
}
