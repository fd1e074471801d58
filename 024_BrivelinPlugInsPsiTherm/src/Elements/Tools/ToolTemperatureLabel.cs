/*
 * Places a temperature label on a PSI detail with two clicks: the first picks the spot whose
 * values are shown, the second places the text. Once the first point is in, TransferPoint finds
 * that foil's PsiDetailElement, switches label display on, and fills the label values and cursor
 * sizes. After the second point it builds and inserts a TemperatureLabel and resets. Text and
 * label properties live in one list, read by type through TextProps and TextLabelProps, and
 * ToggleInputMode cycles the text anchor.
 */
using System;
using System.Collections.Generic;
using System.Text;

using System.Windows.Forms;

using Brivelin.CyCore;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Tools;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyCore.Text;
using Brivelin.PrilaZo.Windows.Forms;
using Brivelin.PlugIns.PsiTherm.Elements.Text;
using Brivelin.PlugIns.PsiTherm.Elements;
using Util = Brivelin.CyMath.Util;
using Application = Brivelin.CyCore.Application;

namespace Brivelin.PlugIns.PsiTherm.Elements.Tools
{
    public class ToolTemperatureLabel : ToolNPoints
    {
        // Fields
        public static ObjectDetectionArgs DetectionArgs = new ObjectDetectionArgs();
        private BaseObjectCollList objectList;
		private BaseObject detailElement;
		private readonly BasePropertiesCollList propertiesList;                 // Dictionary, with the default properties of this tool

        // Konstruktor
		public ToolTemperatureLabel(Document doc, BFoil foil, string undoText)
			: base(doc, foil, undoText, null, ExclusiveMode.Whole, 2)
        {
            restrictToWorkingPlane = false;


            // If the stored list is empty, default label and text properties are added so
            // TextProps and TextLabelProps find entries.
            this.propertiesList = Application.BaseProps.FindBasePropertiesList(typeof(TemperatureLabel), 0 );
            if (propertiesList.Count == 0)
            {
                int id1 = propertiesList.Add(new TemperatureLabelProperties());
                int id2 = propertiesList.Add(new TextProperties(typeof(TemperatureLabel),0));
            }

            // Each new tool starts at left-bottom, the first step of the ToggleInputMode cycle.
            TextProps.TextData.HAlign = HAlignment.Left;
            TextProps.TextData.VAlign = VAlignment.Bottom;


            cursor = new Text.CursorTemperatureLabel(this);

        }


        public override BasePropertiesCollList Properties
        {
            get { return this.propertiesList; }
        }


		//Schaltet die Eingabeposition um.
		public override void ToggleInputMode()
		{
			TextProperties tp = TextProps;
			if (tp == null) return;


			// The anchor steps left-bottom, left-center, left-top, center-top, right-top,
			// right-center, right-bottom, center-bottom, center-center, then back to left-bottom;
			// any other combination stays unchanged.
			if (tp.TextData.HAlign == CyGUI.Drawing.HAlignment.Left
			&&  tp.TextData.VAlign == VAlignment.Bottom)
			{
				tp.TextData.VAlign = VAlignment.Center;
			}
			else if (tp.TextData.HAlign == CyGUI.Drawing.HAlignment.Left
			&&       tp.TextData.VAlign == VAlignment.Center)
			{
				tp.TextData.VAlign = VAlignment.Top;
			}
			else if (tp.TextData.HAlign == CyGUI.Drawing.HAlignment.Left
			&&       tp.TextData.VAlign == VAlignment.Top)
			{
				tp.TextData.HAlign = CyGUI.Drawing.HAlignment.Center;
			}
			else if (tp.TextData.HAlign == CyGUI.Drawing.HAlignment.Center
		    &&       tp.TextData.VAlign == VAlignment.Top)
			{
				tp.TextData.HAlign = CyGUI.Drawing.HAlignment.Right;
			}

			else if (tp.TextData.HAlign == CyGUI.Drawing.HAlignment.Right
			&&       tp.TextData.VAlign == VAlignment.Top)
			{
				tp.TextData.VAlign = VAlignment.Center;
			}

			else if (tp.TextData.HAlign == CyGUI.Drawing.HAlignment.Right
			&&       tp.TextData.VAlign == VAlignment.Center)
			{
				tp.TextData.VAlign = VAlignment.Bottom;
			}

			else if (tp.TextData.HAlign == CyGUI.Drawing.HAlignment.Right
			&&       tp.TextData.VAlign == VAlignment.Bottom)
			{
				tp.TextData.HAlign = CyGUI.Drawing.HAlignment.Center;
			}

			else if (tp.TextData.HAlign == CyGUI.Drawing.HAlignment.Center
			&&       tp.TextData.VAlign == VAlignment.Bottom)
			{
				tp.TextData.VAlign = VAlignment.Center;
			}

			else if (tp.TextData.HAlign == CyGUI.Drawing.HAlignment.Center
			&&       tp.TextData.VAlign == VAlignment.Center)
			{
				tp.TextData.HAlign = CyGUI.Drawing.HAlignment.Left;
				tp.TextData.VAlign = VAlignment.Bottom;
			}


			//Neuzeichnen, damit die Cursor-Veränderung auch sichtbar wird.
			UpdateAllViews(ViewUpdateReason.CursorMoved);
		}




		/// <summary>
		/// Returns the tool to its state before the first click.
		/// </summary>
		private void Reset()
		{
			Points.Clear();
			Count = 0;

			this.startViewMap = null;

			this.detailElement = null;
		}



		protected override Result TransferPoint(Vector3 point)
		{
			try
			{
				//Base-Verhalten
				Result eStatus = base.TransferPoint(point);

				if (eStatus == Result.Finished)
				{
					if (Count == 2)
					{
						// A second click in another view is dropped, so the tool waits for it
						// again in the start view.
						if (this.currentViewMap.Equals(startViewMap) == false)
						{
							Count = 1;
							Points.RemoveAt(1);
							return Result.Normal;
						}



						bool bViewSpecific = this.currentViewMap.ViewMan.PrefersViewSpecific;
						// Values come from Points[0], and the label is moved to Points[1];
						// view-specific labels go exclusively to the current view map.
						TemperatureLabel textLabel = new TemperatureLabel(document, detailElement, currentViewMap.View, bViewSpecific, TextProps, TextLabelProps, Points[0]);
						textLabel.Transformation.MoveTo(Points[1]);
						

						if (textLabel.IsViewSpecific) document.InsertExclusively(textLabel, currentViewMap, undoText);
						else                        document.Insert(textLabel, this.foil, undoText);


						Reset();
					}
				}

				if (eStatus == Result.Normal)
				{
					if (Count == 1)
					{
						objectList = null;
						this.detailElement = null;

                        IViewMapGeo viewMapGeo = currentViewMap as IViewMapGeo;
                        if ( viewMapGeo != null)
                        {
                            this.detailElement = PsiDetailElement.Find(viewMapGeo.ViewFoil.BaseObjectList);
                        }
                        // Without a detail element in the clicked foil, the click is discarded by
                        // Reset.
                        if (this.detailElement == null)
                        {
                            Reset();
                        }
                        else
                        {
                            this.startViewMap = currentViewMap;

                            PsiDetailElement psiDetailElement = this.detailElement as PsiDetailElement;
                            // Hidden labels are switched on, and the main control and drawing are
                            // refreshed.
                            if (psiDetailElement.PsiProps.DrawLabels == false)      //TemperaturLabel einblenden
                            {
                                psiDetailElement.PsiProps.DrawLabels = true;

                                PsiTherm.UpdateMainControl();   //Update der Schaltflächen-visue.

                                PsiDetailElement.UpdateDrawing(this.startViewMap.View, psiDetailElement.PsiProps);
                            }

                            // Values are computed now so the cursor can size the label preview
                            // before the second click.
                            TemperatureLabel.UpdateTextLabelValues(this.detailElement, Points[0], TextLabelProps, TextProps);



                            Text.CursorTemperatureLabel cursorTP = cursor as Text.CursorTemperatureLabel;
                            if (cursorTP != null) cursorTP.CalcLabelSizes(currentViewMap.View, TextProps);
                        }
                    }
				}

				return Result.Normal;
			}
			catch (Exception ex)
			{
				// Errors are logged, the input is reset and the tool is cancelled.
				Brivelin.PrilaZo.Logging.Log(this, ex.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
				Reset();
				return Result.Cancel;
			}
		}







		public override void SetStatusbarText()
		{
			// After the first click, the text also shows the current point rounded to 2 decimals.
			if (Count == 0)
			{
				Application.StatusbarText = string.Format(A.TF.L(66320), CyCore.ResourceHelper.GetString(A.TF.L(66339)), CyCore.ResourceHelper.GetString(A.TF.L(66384)));
			}
			else
			{
				Application.StatusbarText = string.Format(A.TF.L(66449), CyCore.ResourceHelper.GetString(A.TF.L(66339)),
																			CyCore.ResourceHelper.GetString(A.TF.L(66548)),
																			Util.Round(currentPoint.x, 2),
																			Util.Round(currentPoint.y, 2),
																			Util.Round(currentPoint.z, 2));
			}
		}


		public override void Menu_PropertiesClick(object sender, DialogEventArgs e)
		{
			base.Menu_PropertiesClick(sender, e);

			if (e.DialogResult == (DialogResult.OK))
			{
				// Only a confirmed properties dialog rebuilds the font from the edited text
				// properties.
				TextProps.CreateFontObject();
		    }
		}

		private void OnObjectMenuItemClick(object sender, EventArgs e)
		{
			MenuItem menuItem = sender as MenuItem;
            // The menu item's index selects from objectList, so the menu order must match the
            // list.
            if (menuItem != null) this.detailElement = this.objectList[menuItem.Index] as BaseObject;
		}


		public TextProperties TextProps
		{
			// Looked up by type on each call, so it reflects the list's current entry.
			get { return this.propertiesList.GetTypedObject(typeof(TextProperties)) as TextProperties; }
		}


		public TemperatureLabelProperties TextLabelProps
        {
            get { return this.propertiesList.GetTypedObject(typeof(TemperatureLabelProperties)) as TemperatureLabelProperties; }
        }




		public static void OnTextLabelHowLineClick(IView activeView)
		{
            // The tool starts only for a graphic view with a document and is pushed onto that
            // document's tool stack.
            if (activeView == null) return;
			if (!activeView.IsGraphicView) return;
			if (activeView.Document == null) return;

			ToolTemperatureLabel tool = new ToolTemperatureLabel(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString(A.TF.L(9448)));
			activeView.Document.ToolStack.Push(tool, true);
		}


//END OF CLASS
    }
}
