/*
 * Places a U-value section element in a 2D view with two clicks, then lets the user edit it in a
 * parameters dialog. Before the first click, ModifyCursorOnReplace captures a snapped object line
 * and takes its perpendicular as the direction. After the first click, the same method turns that
 * direction toward the cursor and measures the cursor's distance from the line. TransferPoint
 * collects point1 and point2 and calls ShowParametersDialog, whose result decides between
 * returning to cursor mode, ending the tool, or calling InsertElement. If the dialog is hidden
 * instead of closed, OnParentFormHiding keeps it in parametersDialog, and OnParametersDialogClosed
 * later inserts or updates an element when it closes.
 */
using System;
using System.Windows.Forms;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo.Windows.Forms;
using Brivelin.CyGUI.Drawing;
using Brivelin.PrilaZo;
using Brivelin.CyGUI.Base;
using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.PlugIns.PsiTherm.Elements.Text;
using Brivelin.PlugIns.PsiTherm.Elements.Tools;
using Util = Brivelin.CyMath.Util;
using Application = Brivelin.CyCore.Application;



namespace A
{
    class ToolUValueSection : ToolTwoPoints
    {
        private CyPageDialog parametersDialog;
		/// <summary>
		/// Working properties for every element this tool builds; dialog results are copied into
		/// them.
		/// </summary>
		private readonly UValueSectionProperties uValueProps;
		private bool lineSnapped;
		/// <summary>
		/// Perpendicular of the snapped line, set and flipped in ModifyCursorOnReplace;
		/// TransferPoint uses it to build a default segment when both clicks coincide.
		/// </summary>
		private Vector2 direction;
		/// <summary>
		/// Cursor distance from the snap line when it exceeds Len1 + Len2, otherwise 0.
		/// </summary>
		private double extendedLength;
		private Vector3 point1;             // P1
		private Vector3 point2;             // P2
		private Vector2 viewManPoint;
        /// <summary>
        /// Object line caught by the snap before the first click; it is kept while the cursor snaps
        /// to a point on it.
        /// </summary>
        private Line2 snapLine;

		public bool EditExisting;
		/// <summary>
		/// These values match the codes ShowParametersDialog returns: 0 hidden, 1 cancelled or not
		/// 2D, 2 confirmed.
		/// </summary>
		const int DialogHidden = 0;
		const int DialogCancelled = 1;
		const int DialogConfirmed = 2;

		public ToolUValueSection(Document doc, BFoil foil, string undoText)
			: base(doc, foil, undoText, null, ExclusiveMode.Whole)
        {
			// If no stored defaults exist, a warning is logged and fresh properties are created so
			// the tool can still run.
			uValueProps = Application.BaseProps.FindBaseProperties(typeof(UValueSectionElement),0) as UValueSectionProperties;
			if (uValueProps == null)
			{
				Logging.Log(this, TF.L(66615), TF.L(66650), LoggingType.Warning);
				uValueProps = new UValueSectionProperties(typeof(UValueSectionElement), 0);
			}
			uValueProps = uValueProps.Clone() as UValueSectionProperties;


			direction = new Vector2();
			restrictToWorkingPlane = false;


			Tool.EnsureVisibiliy(Application.ActiveView, typeof(UValueSectionElement));


			SetCursor();
		}


		public override BasePropertiesCollList Properties
		{
			get
			{
				BasePropertiesCollList propertiesList = new BasePropertiesCollList();
                // A new list holding only the working properties is built on each call.
                int id = propertiesList.Add(uValueProps);
				return propertiesList;
			}
		}


		public UValueSectionProperties UValueProps
        {
			get { return uValueProps; }
        }

		public Vector3 Point1
		{
			get { return point1; }
			set { point1 = value; }
		}

		public Vector3 Point2
		{
			get { return point2; }
			set { point2 = value; }
		}


		public bool IsLineSnapped
		{
			get { return lineSnapped; }
		}


		public double ExtendedLength
		{
			get { return extendedLength; }
			set { extendedLength = value; }
		}


		public Vector2 Direction
		{
			get { return direction; }
		}


		public Line2 SnapLine
		{
			get { return snapLine; }
			set { snapLine = value; }
		}


        //Intercepts call, since the first point should be taken from the startViewMap
        public override Result OnMouseDown(object sender, System.Windows.Forms.MouseEventArgs e, IViewMapGeo viewMap)
		{
			// The first click ignores the passed map and uses the active view map, which becomes
			// startViewMap; later clicks pass through unchanged.
			if (count == 0)
			{
				IViewMap iViewMap = Application.ActiveViewMap;
				startViewMap = iViewMap;
				return base.OnMouseDown(sender, e, iViewMap as IViewMapGeo);
			}
			return base.OnMouseDown(sender, e, viewMap);
		}


		protected override Result TransferPoint(Vector3 point)
		{
			try
			{
				// Points are handled only from the start view map and only when it is not 3D;
				// other clicks return without touching count.
				if (CurrentViewMap == StartViewMap)
				{
					if (CurrentViewMap is ViewMap3D)
						return Result.Normal;
				}
				else
				{
					return Result.Normal;
				}

				// While a hidden parameters dialog is held, clicks are ignored.
				if (parametersDialog != null)
					return Result.Normal;



				base.TransferPoint(point);


				ViewMap2D viewMap2D = CurrentViewMap as ViewMap2D;
				if (viewMap2D == null)
				{
					// A non-2D map has no view-manager coordinates, so the click is rolled back by
					// decrementing count.
					count--;
					return Result.Normal;
				}




				if (count <= 1)
				{
					viewManPoint = new Vector2(viewMap2D.ViewMan2D.WCtoViewManC(point));
				}



				if (count <= 1)
				{
					// RequiresSnapLine returns false, so a first point is accepted without a snap
					// line; otherwise input would restart.
					if (RequiresSnapLine())
					{
						if (this.snapLine == null)
						{
							count = 0;
							return Result.Normal;
						}
					}
					point1 = point;
				    return Result.Normal;
				}

				if (count == 2)
				{
					//Den Punkt für P2 speichern
					point2 = point;


					// Clicks closer than 0.0001 mean no drag, so the section starts at
					// CurrentPoint and runs LineLenght along direction: direction (0,1) with
					// LineLenght 1.5 gives point2 = point1 + (0,1.5).
					if ((point1 - point2).Length < 0.0001)
					{
						Vector3 vector3_ = new Vector3(this.direction) * this.UValueProps.LineLenght;

						this.point1 = this.CurrentPoint;
						this.point2 = this.point1 + vector3_;
					}
					else if (this.SnapLine != null)
					{
						// point1 becomes the foot of the perpendicular from point2 onto the snap
						// line, so the section stands at right angles to it.
						this.point1 = new Vector3(this.SnapLine.PerpendicularPoint(new Vector2(this.point2)));
					}


					this.UValueProps.UValueLenght = 0.0;      //Force Parameters-Dialog mode!


					// 0 returns to cursor mode, 1 ends the tool, and 2 inserts the element and
					// starts a new section.
					int i = this.ShowParametersDialog();
					if (i == 0)
					{
						count = 0;
						return Result.Normal;
					}

					if (i == 1)
					{
						return Result.Finished;
					}

					InsertElement();

					count = 0;
				}
				else
				{
					count = 0;
				}
				return Result.Normal;
			}
			catch (Exception ex)
			{
				// An error restarts the input and is logged instead of ending the tool.
				count = 0;
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return Result.Normal;
			}
		}


		public override void OnDataReceived(Result result)
		{
			base.OnDataReceived(result);
		}


		public override void OnDeactivate()
		{
			if (parametersDialog != null)
			{
				// Setting Cancel before closing makes OnParametersDialogClosed run without
				// inserting or updating anything.
				parametersDialog.DialogResult = DialogResult.Cancel;
				parametersDialog.Close();
			}

			base.OnDeactivate();
		}










		private int ShowParametersDialog()
		{
			// Only a 2D start view can show the dialog; otherwise the tool ends as if cancelled.
			if (!(startViewMap.ViewMan is ViewMan2D))        //2D
				return 1;



			UValueSectionElement uValElement = new UValueSectionElement(document, true, point1, point2, uValueProps);
			// Subscribing here lets the tool take over the dialog if it is hidden rather than
			// closed.
			uValElement.OnParentFormHiding += new EventHandler<UValueSectionEventArgs>(OnParentFormHiding);
			uValElement.parentTool = this;

			uValElement.HideDialog = false;
			


			//Lettering bestimmen
			BaseObjectCollList wuerfelElements = PsiDetailElement.Find(this.StartViewMap.ViewFoil.BaseObjectList).GetUlist();
			uValElement.UValProps.IsFreeUValue = false;
			// Lettering is numbered after the entries already in the detail's list, so 3 existing
			// entries give lettering 4.
			uValElement.UValProps.SetLettering2(wuerfelElements.Count + 1);
			uValElement.UValProps.Lettering = uValElement.UValProps.Lettering2;

			bool ok = uValElement.Calc(this.startViewMap.ViewFoil.BaseObjectList, uValElement.UValProps);




			bool retry = false;
			do
			{
				retry = false;


				Application.StatusbarText = Brivelin.PlugIns.PsiTherm.ResourceHelper.GetString(TF.L(23349));
				// On OK the dialog values go into the working properties; otherwise HideDialog
				// chooses between cursor mode (0) and ending (1).
				if (uValElement.ShowDialog() == DialogResult.OK)
				{
					uValueProps.CopyValuesFrom(uValElement.UValProps);
				}
				else
				{
					if (uValElement.HideDialog) return 0; //Zurück zum Cursorbewegungsmode
					return 1;  //Beenden
				}



				// A U-value length below 0.00001 prompts a yes/no question: Yes reopens the
				// dialog, and No keeps the values and returns 2.
				if (uValElement.UValProps.UValueLenght < 0.00001)
				{
					string caption = Brivelin.PlugIns.PsiTherm.ResourceHelper.GetString(TF.L(2762));
					if (MessageBox.Show(Brivelin.PlugIns.PsiTherm.ResourceHelper.GetString(TF.L(23380)), caption,
										MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
					{
						retry = true;
					}
				}
			}
			while (retry);

			return 2;
		}




	public void OnParentFormHiding(object sender, UValueSectionEventArgs e)
	{
		if (sender != null)
		{
			if (e != null)
			{
				if (e.ParentForm != null)
				{
					// Only the first CyPageDialog is captured; later reports are ignored while one
					// is held.
					if (e.ParentForm is CyPageDialog && this.parametersDialog == null)
					{
						this.parametersDialog = e.ParentForm as CyPageDialog;
						this.parametersDialog.FormClosed += new FormClosedEventHandler(OnParametersDialogClosed);
					}
				}
			}
		}
	}

	private void OnParametersDialogClosed(object sender, FormClosedEventArgs e)
	{
		if (sender != null)
		{
			if (sender is CyPageDialog)
			{
				CyPageDialog cyWindow = sender as CyPageDialog;

				if (cyWindow.PageContainer != null)
				{
					if (cyWindow.PageContainer.PageNodes != null)
					{
						if (cyWindow.PageContainer.PageNodes.Count > 0)
						{
							CyPageNode pageNode = cyWindow.PageContainer.PageNodes[0];
							if (pageNode != null)
							{
								UValueSectionProperties valueSectionProperties = pageNode.DataObject as UValueSectionProperties;
								if (valueSectionProperties != null)
								{
									UValueSectionElement pSIElement = null;
									if (pageNode.DataObject.Parent != null) pSIElement = pageNode.DataObject.Parent as UValueSectionElement;

									// On OK, either the existing element is updated (EditExisting)
									// or a new one is inserted from point1 and point2.
									if (cyWindow.DialogResult == DialogResult.OK)
									{
										uValueProps.CopyValuesFrom(valueSectionProperties);
										if (EditExisting)
										{
											if (pSIElement != null) pSIElement.UValProps.CopyValuesFrom(uValueProps);
										}
										else
										{
											InsertElement();
										}
									}

									if (pSIElement != null) pSIElement.parentTool = null;
								}
							}
						}
					}
				}
			}
		}

		if (this.parametersDialog != null)
		{
			// Removing a new delegate works because C# delegates with the same target and method
			// compare equal; releasing the dialog lets clicks through again.
			this.parametersDialog.FormClosed -= new FormClosedEventHandler(OnParametersDialogClosed);
			this.parametersDialog.Dispose();
			this.parametersDialog = null;
		}

		Application.StatusbarText = String.Empty;
	}



		public override void ModifyCursorOnReplace(IViewMapGeo viewMap)
		{
			if (viewMap != startViewMap)
				return;

			if (!(viewMap is ViewMap2D))    //3D
				return;

			// While a non-modal dialog is open, the plain ruler cursor is shown and no snapping is
			// done.
			if (parametersDialog != null)
			{
				if (parametersDialog.Modal == false)
				{
					cursor = new CursorStandard(this, CursorStandard.CursorType.MeasureRuler);
					base.ModifyCursorOnReplace(viewMap);
					return;
				}
			}



			extendedLength = 0.0;
			if (count == 0)
			{
					if(snapInfo != null)
					{
						if(snapInfo.Count > 0)
						{
							// An object-line snap becomes the snap line, and direction becomes the
							// perpendicular of its normalized p1-to-p2 vector.
							if        (snapInfo[0].Type == SnapData.SnapType.ObjectLine)
							{
								snapLine = snapInfo[0].SnapLine;
								lineSnapped = true;
								direction = snapLine.p2.SubtractNormalized(snapLine.p1).Perpendiculared();
								return;
							}
						}
					}

					// The held line survives only a point or midpoint snap lying on it; any other
					// state drops it.
					if (this.snapLine != null)
					{
						if(snapInfo != null)
						{
							if(snapInfo.Count > 0)
							{
								if (    snapInfo[0].Type == SnapData.SnapType.ObjectPoint
								    ||  snapInfo[0].Type == SnapData.SnapType.MidPointOfLine)
								{
									if (snapInfo[0].SnapPoint.GetLocation(this.snapLine.p1, this.snapLine.p2) == Util.VectorSide.On)
									{
										return;
									}
								} 
							}
						}
						
						this.snapLine = null;
						this.lineSnapped = false;
					}
			}
			else if (count > 0)
			{
				if (CurrentPoint != null)
				{
					if (snapLine != null  &&  direction != null)
					{
						Vector2 vector2 = new Vector2(CurrentPoint);
						Vector2 v = snapLine.PerpendicularPoint(vector2);
						Vector2 v2 = vector2 - v;
						double lenght = v2.Length;
						if (lenght > 0.0001)
						{
							// Only a distance over Len1 + Len2 is kept: with Len1 1 and Len2 0.5,
							// a distance of 2 is kept but 1.2 is not.
							if (lenght > uValueProps.Len1 + uValueProps.Len2)
							{
								extendedLength = lenght;
							}
							double num2 = v2.Normalize();
							// With direction (1,0) and the cursor on the other side, v2 points
							// along (-1,0), the dot product is negative, and direction becomes
							// (-1,0).
							if (Math.Abs(v2.DotProduct(Direction) - 1.0) > 0.1)
							{
								direction.x *= -1.0;
								direction.y *= -1.0;
							}
						}
					}
				}
			}
		}


        public override void SetStatusbarText()
		{
			// Keeps the status text set by ShowParametersDialog while the dialog is held.
			if (parametersDialog != null)
			{
				// Nur überschreiben wenn der Parameters Dialog nicht offen ist.
				return;
			}
			base.SetStatusbarText();
		}


        private void SetCursor()
		{
			cursor = new CursorUValue(this, CursorStandard.CursorType.MeasureRuler);
		}

		private void InsertElement()
		{
			UpdateAllViews(ViewUpdateReason.Other);

			
			// Insertion needs a 2D view manager; without one nothing is inserted.
			ViewMan2D viewMan2D = startViewMap.ViewMan as ViewMan2D;

			if (viewMan2D == null)  return;



			bool bViewSpecific = viewMan2D.PrefersViewSpecific;
			UValueSectionElement tool = new UValueSectionElement(document, bViewSpecific, this.point1, this.point2, this.uValueProps);




			//Lettering bestimmen
			PsiDetailElement psiDetailElement = PsiDetailElement.Find(this.StartViewMap.ViewFoil.BaseObjectList);
			// Hidden U-value sections are switched on, and the main control and drawing are
			// refreshed so the new element shows.
			if (psiDetailElement.PsiProps.DrawUValueSectionElements == false)
			{
				psiDetailElement.PsiProps.DrawUValueSectionElements = true;

				Brivelin.PlugIns.PsiTherm.PsiTherm.UpdateMainControl();   //Update der Schaltflächen-visue.

				PsiDetailElement.UpdateDrawing(this.startViewMap.View, psiDetailElement.PsiProps);
			}

			BaseObjectCollList wuerfelElements = psiDetailElement.GetUlist();
			tool.UValProps.SetLettering2(wuerfelElements.Count + 1);



			viewMan2D.ViewVisibilities.SetBaseObjectTypeVisible(typeof(UValueSectionElement));

			// View-specific elements go exclusively to the start view map, others to the tool's
			// foil.
			if (tool.IsViewSpecific) document.InsertExclusively(tool, startViewMap, undoText);
			else                     document.Insert(tool, this.foil, undoText);			      

			bool ok = tool.Calc(tool.UValProps);
		}




		private bool CanInsert()
		{
			return true;
		}




		/// <summary>
		/// Returns false, so TransferPoint never demands a snap line before the first point.
		/// </summary>
		private bool RequiresSnapLine()
		{
			return false;
		}
    }
}
