/*
 * Interactive tool that places text at a picked point. It uses the application's registered
 * TextProperties for BText subtype 0 when one is found, so edits made here go to that shared
 * instance; otherwise it creates its own. Each accepted point either opens the properties dialog
 * or, with Ctrl held, reuses the current settings. Non-empty text then becomes a BText inserted
 * into the document.
 */
using System;
using System.Windows.Forms;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Text;


namespace Brivelin.CyCore.Tools
{
	public class TextTool : ToolOnePoint
	{

		private TextProperties textProps;
		
		private Vector3 textPos;

		#region  Constructors / Destructor

		public TextTool(Document doc, BFoil foil, String undoText, Brivelin.CyCore.Cursors.Cursor cursor, ExclusiveMode exclusiveMode)
			: base(doc, foil, undoText, cursor, exclusiveMode)
		{
			restrictToWorkingPlane = false;

			textProps = (TextProperties)Application.BaseProps.FindBaseProperties(typeof(BText), 0);
			if (textProps == null)
				textProps = new TextProperties(typeof(BText), 0);


			this.cursor = new CursorStandard(this, CursorStandard.CursorType.CrossWire);
		}
		#endregion

		#region  Inherited members

		public override Brivelin.CyCore.Collections.BasePropertiesCollList Properties
		{
			get
			{
				// A new list is built on each access; it holds only the tool's text properties.
				BasePropertiesCollList newList = new BasePropertiesCollList();
				int index = newList.Add(textProps);
				return newList;
			}
		}
		protected override Tool.Result TransferPoint(Vector3 point)
		{
			if (base.TransferPoint(point) == Result.Done)
			{
				textPos = new Vector3(currentPoint);

				// Ctrl skips the dialog and places text with the current properties. Null or empty
				// text creates nothing.
				if ((Control.ModifierKeys & Keys.Control) != 0)
				{
					if (textProps.Text != null)
					{
						if (textProps.Text.Length > 0)
							CreateText();
					}
				}
				else
				{
					if (textProps.ShowDialog(Application.MDIWindow) == DialogResult.OK)
					{
						if (textProps.Text != null)
						{
							if (textProps.Text.Length > 0)
							{
								// The font is rebuilt after the dialog so the new BText sees the
								// edited TextData.
								textProps.CreateFontObject();

								CreateText();
							}
						}
					}
				}
			}
			
			// Returns GoOn in every case, so the tool stays active for further points.
			return Result.GoOn;
		}
		public override void Menu_PropertiesClick(object sender, Brivelin.PrilaZo.Windows.Forms.DialogEventArgs e)
		{
			base.Menu_PropertiesClick(sender, e);

			// The font is rebuilt after an OK so it reflects any edited TextData.
			if (e.DialogResult == DialogResult.OK)
				textProps.CreateFontObject();
		}
		#endregion
		#region  Public properties

		public Vector3 TextPos
		{
			set { textPos = value; }
			get { return textPos; }
		}
		#endregion
		#region  Other methods

		private void CreateText()
		{
			bool isViewSpecific = currentViewMap.ViewMan.PrefersViewSpecific;

			BText text = new BText(document, currentViewMap.View, isViewSpecific,	textPos, textProps);

			// View-specific text goes exclusively into the current view map; other text goes onto
			// the tool's foil.
			if (text.IsViewSpecific) document.InsertExclusively(text, currentViewMap, undoText);
			else document.Insert(text, foil, undoText);			
		}
		#endregion
		#region  Static methods

		/// <summary>
		/// Does nothing unless the view is a graphic view with a document. The new tool is pushed
		/// onto that document's tool stack.
		/// </summary>
		public static void OnTextHow1Click(IView activeView)
		{
			if (activeView != null)
			{
				if (activeView.IsGraphicView && (activeView.Document != null))
				{
					TextTool textTool = new TextTool(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString("undoText"), null, ExclusiveMode.Exclusive);
					activeView.Document.ToolStack.Push(textTool, true);
				}
			}
		}
		#endregion
	}
}
