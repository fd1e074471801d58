using System;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.PlugIns;
using Brivelin.PlugIns.PsiTherm.Elements.Tools;
using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;
using Brivelin.PlugIns.PsiTherm.Elements;

namespace Brivelin.PlugIns.PsiTherm.Elements.Tools
{
	#region Class ExtendPsiDetailToolAddPoint ///////////////////////////////////
	/// <summary>
	/// Tool for extending PolyDetails to create realistic details for Psi Therm 
	/// Schaltpunkt
	/// </summary>
	public class ExtendPsiDetailToolAddPoint : Brivelin.CyCore.Tools.ToolNPoints
	{
		#region private members /////////////////////////////////////////////////
		/// <summary>
		/// Corner inserted into the copied outline; OnMouseMove writes the cursor x and y into it,
		/// so the preview and the committed outline both follow the drag.
		/// </summary>
		private Brivelin.CyMath.Vector3 drawstart;		// inserted point on the selected line
		private double tol;					// tolerance passed to the cursor
		private Brivelin.CyMath.Vector3 translation	// translation vector of previewline shown on screen
							= new Brivelin.CyMath.Vector3();
		private Brivelin.CyCore.Collections.BaseObjectCollList	bogl							// list of elements to be manipulated
                               = new Brivelin.CyCore.Collections.BaseObjectCollList();

		private Brivelin.CyMath.Geo3D.Poly3 changedPoly			// the new geometry of the connected lines
                            = new Brivelin.CyMath.Geo3D.Poly3();

		private CyCore.Collections.TypeList typesToSearch		// types of elements tobe searched
                              = new CyCore.Collections.TypeList();

		private Brivelin.CyMath.Vector2 mousePos					// XY position of mouse for viewsepcific selection
                         = new Brivelin.CyMath.Vector2();

		private Brivelin.CyMath.Collections.Poly2List viewElements	// list of View Elements
                                 = new Brivelin.CyMath.Collections.Poly2List();

		/// <summary>
		/// Detail element found in the constructor; FillViewElementsList dereferences it, so it
		/// must be set before that call.
		/// </summary>
		private Brivelin.PlugIns.PsiTherm.Elements.PsiDetailElement element; // fromer used detailelement
		#endregion //////////////////////////////////////////////////////////////


		#region Constructor /////////////////////////////////////////////////////
		/// <summary>
        /// constructor. initialises cursor and stores all required information.
		/// </summary>
		/// <param name="viewMap">view</param>
		/// <param name="doc">document</param>
		/// <param name="foil">foil</param>
		/// <param name="undoText">text</param>
		/// <param name="cursor">cursor</param>
		/// <param name="exclusiveMode">mode</param>
		/// <param name="nPoints">number of points to set</param>
        public ExtendPsiDetailToolAddPoint(CyCore.IViewMap viewMap,
			Brivelin.CyCore.Document doc, Brivelin.CyCore.BFoil foil, string undoText,
            Brivelin.CyCore.Cursors.Cursor cursor, Brivelin.CyCore.Tools.Tool.ExclusiveMode exclusiveMode, 
			int nPoints) : base(doc, foil, undoText, cursor, exclusiveMode, nPoints)
		{
            // The exclusive mode handed to the constructor is overridden here; this tool always
            // runs with AllowAll.
            this.exclusivityMode = Tool.ExclusiveMode.AllowAll;

			// Array of element types identifying those bases objects
			// that will be search while the handling of the extension 
            int SuperElementPolyIndex = this.typesToSearch.Add(typeof(SuperElementPoly));
            int SuperElementRectIndex = this.typesToSearch.Add(typeof(SuperElementRect));

			bool viewSpecific = false; 

			this.startViewMap = viewMap;

			if (this.startViewMap.ViewMan  is Brivelin.CyCore.ViewMan2D)
			{
				viewSpecific = ((Brivelin.CyCore.ViewMan2D)this.startViewMap.ViewMan).PrefersViewSpecific;
			}

			// In view-specific mode the detail element is looked up from the foil of the current
			// view rather than from the foil that was passed in.
			if (viewSpecific)
			{
				element = PsiDetailElement.Find((Brivelin.CyCore.BFoil)currentViewMap.ViewFoil);
			}
			else
			{
				element =PsiDetailElement.Find(foil);
			}

			FillViewElementsList();

			if (cursor == null)
			{
				createcursor();
			}

		}

		#endregion //////////////////////////////////////////////////////////////



		#region Methods /////////////////////////////////////////////////////////

		/// <summary>
		/// returns the changed polygon
		/// </summary>
		public Brivelin.CyMath.Geo3D.Poly3 ChangedPoly
		{
			get { return changedPoly; }
		}

        

		/// <summary>
		/// Called by 
		/// <see cref="M:Brivelin.CyCore.Tools.Tool.OnMouseMove(System.Object,System.Windows.Forms.MouseEventArgs,Brivelin.CyCore.IViewMapGeo)"/>
		/// to display status bar text for the tool.  Override this function to 
		/// determine how your tool displays statusbar text.
		/// </summary>
		public override void SetStatusbarText()
		{
			//Set the statusbar text
            if (Count < 1)
                Brivelin.CyCore.Application.StatusbarText = String.Format(ResourceHelper.GetString("P2.FirstPointTxt"), new object[] { ResourceHelper.GetString("BaseProperties.GroupEntryPoint"), CyMath.Util.Round(CurrentPoint.x, 2), CyMath.Util.Round(CurrentPoint.y, 2), CyMath.Util.Round(CurrentPoint.z, 2) });
            else
                Brivelin.CyCore.Application.StatusbarText = String.Format(ResourceHelper.GetString("P2.FirstPointTxt"), new object[] { ResourceHelper.GetString("BaseProperties.Point"), CyMath.Util.Round(CurrentPoint.x, 2), CyMath.Util.Round(CurrentPoint.y, 2), CyMath.Util.Round(CurrentPoint.z, 2) });

		}

		/// <summary>
		/// Modifes the cursor when the current view ist being replaced.
		/// </summary>
		/// <param name="viewMap"></param>
		public override void ModifyCursorOnReplace(IViewMapGeo viewMap)
		{
			base.ModifyCursorOnReplace(viewMap);
		}

		/// <summary>
		/// Handles the MouseDown Events on the current view.
		/// Stores the viewmanager coordinates there not dependant of the view.
		/// </summary>
		/// <param name="sender">Sender of the event.</param>
		/// <param name="e">Mouseevent that occurred on the current view.</param>
		/// <param name="viewMap">View where the mouse has been activated</param>
		/// <returns></returns>
		public override CyCore.Tools.Tool.Result OnMouseDown(object sender,
            MouseEventArgs e, CyCore.IViewMapGeo viewMap)
		{
			// Cleared on every press; it stays null unless the click lands in a 2D view.
			mousePos = null;
			try
			{
				if (viewMap is ViewMap2D)
				{
					ViewMap2D viewMap2D = viewMap as ViewMap2D;

					if (viewMap != null)
					{
						int X = e.X;
						int Y = e.Y;
						// Device coordinates are converted to view-manager coordinates, so the
						// inside test in TransferPoint does not depend on which view was clicked.
						mousePos = viewMap2D.DCtoViewManC(new System.Drawing.Point(X,Y));
					}
				}

			}
			catch
			{}
    
			return base.OnMouseDown (sender, e, viewMap);
		}

		/// <summary>
		/// Does the calculation of the elements that need to be modified for this
		/// extension
		/// </summary>
		/// <param name="point"></param>
		/// <returns></returns>
        protected override Tool.Result TransferPoint(Vector3 point)
		{
            // Points are only taken in graphics views; everywhere else the click is ignored and
            // the tool keeps waiting.
            if  (!(this.startViewMap.ViewMan is Brivelin.CyCore.ViewManGraphics))
			{
                return Tool.Result.Continue;
			}

			Brivelin.CyCore.Tools.Tool.Result retVal = base.TransferPoint(point);

			try
			{
				// First click: find the outline edge under the point and build a copy of the
				// outline with the new corner in it.
				if (this.Count == 1)
				{
					// Fixed search distance, in model units, between the click and an outline
					// edge.
					double tolerance = 0.005;
                    Vector3 startPoint = new Vector3(Points[0]);

					retVal = Brivelin.CyCore.Tools.Tool.Result.Continue;

					this.FindNearPolyLines(startPoint, tolerance);
                    // A click on no edge leaves the tool waiting for another first point.
                    if (bogl.Count == 0) { this.Points.Clear(); this.Count = 0; return Tool.Result.Continue; }

					if (this.bogl.Count > 0)
					{
						// find closest element to the point selected
						Brivelin.CyCore.BaseObject cbo = null;

						Brivelin.CyMath.Vector2 clickPoint = new Brivelin.CyMath.Vector2(point);

						// The click lies on edges of several outlines. The mouse position decides
						// only when it falls inside exactly one of them; zero or two or more
						// matches fall back to the first one found.
						if (this.bogl.Count > 1)
						{
							// at least two overlap on that point

							int selectable = 0;

							foreach (Brivelin.CyCore.BaseObject bo in this.bogl)
							{
								Brivelin.CyCore.IResizableObject resizableObject = bo as Brivelin.CyCore.IResizableObject;
								if (resizableObject != null)
								{
									if (resizableObject.CanDoModification(ResizeModifications.PointsOnly))
									{
										Brivelin.CyMath.IGeo3D geometry = resizableObject.ResizeData;

										if (geometry != null)
										{
											Brivelin.CyMath.Geo3D.Poly3 poly3 = geometry as Brivelin.CyMath.Geo3D.Poly3;
											if (poly3 != null)
											{
												Brivelin.CyMath.Geo2D.Poly2 poly = new Brivelin.CyMath.Geo2D.Poly2(poly3);
												if (poly.IsPointInside(this.mousePos))
												{
													selectable++;
													cbo = bo;
												}
											}

										}
									}
								}
							}

							//if more than one Element is found to be clicked on unselect the element
							if (selectable != 1)
							{
								cbo = null;
							}
						}
						if (cbo == null)
						{
							//if nothing has been clicked upon select the first element.
							if (this.bogl.Count > 0)
								cbo = this.bogl[0] as Brivelin.CyCore.BaseObject;
						}

						if (cbo != null)
						{
							this.bogl.Clear();
							// currently clicked element
                            int BoglIndex = this.bogl.Add(cbo);

							IResizableObject irb = cbo as
                                                   Brivelin.CyCore.IResizableObject;
							
							Brivelin.CyMath.IGeo3D ibg = irb.ResizeData;
							// An object whose ResizeData is null ends the tool instead of
							// producing an empty outline.
							if (ibg == null) return CyCore.Tools.Tool.Result.Abort;
							
							try
							{
								Brivelin.CyMath.Geo3D.Poly3 templ = ibg as Brivelin.CyMath.Geo3D.Poly3;
								if (templ != null)
								{
									// start with roomcontour and fiddle on startpoint to front
									this.changedPoly = new Poly3();
									// Tag holds the index of the edge's start point, stored by
									// FindNearPolyLines. The new corner goes right after that
									// point. Example: a hit on edge 2 of a 4-point outline gives
									// the order 0,1,2,new,3.
									int NearestPointOnLine = (int)templ.Tag;

									for (int lopo = 0; lopo < 
										  templ.Points.Count; lopo++)
									{
                                        // proceeding old points until near point 
                                        // is reached.
										int tPR = changedPoly.Points.Add(templ.Points[lopo]);

										//current selected point
                                        if (lopo == NearestPointOnLine)
                                        {
                                            //	append current point
                                            int cCP = changedPoly.Points.Add(new Vector3(startPoint));
                                            drawstart =
                                              changedPoly.Points[
  changedPoly.Points.Count - 1];
                                        }
									}
									// The edge index travels with the new outline, and the outline
									// is always treated as closed.
									changedPoly.Tag = NearestPointOnLine;
									changedPoly.Closed = true;
								}
							}
							catch {}
						}		
					}

					//switch tranparent mode on and update the cursor
                    SwitchTransparentVisualizationMode(true);

					UpdateCursor();

                    // Seeds the preview translation with the click point until the first mouse
                    // move replaces it.
                    translation.CopyValuesFrom(point);
			        }

                    //Maximum Number of Points has been reached check for 
                    //redundant points and correct errors if there are any.
				if (this.Count == 2)
				{
					OnFinished();
					retVal = Brivelin.CyCore.Tools.Tool.Result.Continue;
				}

			}

			catch (Brivelin.PrilaZo.BaseException)
			{}
			catch (Exception ex)
			{
				// Base exceptions are swallowed silently; anything else is logged, and the tool
				// then returns whatever result it already had.
				Brivelin.PrilaZo.Logging.Log(this, "ErrorXCouldNotDoTan", ex, Brivelin.PrilaZo.LoggingType.Error);
			}
    
			return retVal;
		}
        
		/// <summary>
		/// After the tool dialg is finished execute actions here.
		/// </summary>
		private void OnFinished()
		{
            //the undo addition is handlet here not in the cursor.

            if (document.DocUndoManager.CurrentEntry != null)
            {
                //Update Process stabilized cause of Locked UndoEntry
                SwitchTransparentVisualizationMode(false);

                //reset the tool and clear the attributes
                this.bogl.Clear();
                this.Points.Clear();
                this.Count=0;
                UpdateCursor();

                return;

            }
            // View managers stay disabled during the resize. They are re-enabled in the finally
            // block only if this call was the one that disabled them.
            bool disabled = this.document.DisableAllViewMans(ViewManEnableToggleFlags.Unmanaged);
			try
			{
                // A self-intersecting outline is never written to the document; the user only gets
                // a message.
                if (!this.changedPoly.IsSelfIntersecting)
                {
                    //Extended Details element is dropped if self intersecting.
                    Brivelin.CyCore.Collections.BaseObjectCollList bogl =
                       new Brivelin.CyCore.Collections.BaseObjectCollList();

                    System.Collections.Generic.List<Brivelin.CyCore.BaseObjectEventDataResized> newResizeData = new System.Collections.Generic.List<Brivelin.CyCore.BaseObjectEventDataResized>();

                    if (this.bogl.Count > 0)
                    {
                        Brivelin.CyCore.BaseObject TBO = (this.bogl[0] as Brivelin.CyCore.BaseObject);
                        // The old geometry is copied before the resize is applied, so undo gets
                        // the shape as it was before this change.
                        Brivelin.CyMath.Geo3D.Poly3 oldgeo = new Poly3(((TBO as Brivelin.CyCore.IResizableObject).ResizeData) as Brivelin.CyMath.Geo3D.Poly3);

                        Brivelin.CyMath.Geo3D.Poly3 newgeo = this.changedPoly;
                        newgeo.Closed = true;

                        int topuR = bogl.Add(TBO);
                        newResizeData.Add(new BaseObjectEventDataResized(oldgeo, newgeo));
                    }

                    // Called even when the field was empty; both lists are then empty.
                    this.document.ResizeObjects(bogl, newResizeData, true);
                }
                else
                {
                    System.Windows.Forms.DialogResult result = System.Windows.Forms.MessageBox.Show(
                        ResourceHelper.GetString("ExtendPD.DropDetails"),
                        this.undoText,
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Information);

                }

			}

			finally
			{
				// Runs whether the resize succeeded, was refused or threw, so transparency, points
				// and the cursor are always reset.
				SwitchTransparentVisualizationMode(false);

                //reset the tool state
                this.bogl.Clear();
                this.Points.Clear();
                this.Count = 0;
                UpdateCursor();
				if (disabled)
				{
					this.document.EnableAllViewMans(true);
				}
			}

		}


		/// <summary>
		/// Call this to update the view when the current view is being changed
		/// </summary>
		/// <param name="viewMap"></param>
		/// <param name="e"></param>
		public override CyCore.Tools.Tool.Result OnMouseMove(object sender, 
                                      MouseEventArgs e, CyCore.IViewMapGeo viewMap)
		{
            Tool.Result retVal = base.OnMouseMove(sender, e, viewMap);

			// drawstart is set only after an edge was hit, so the preview follows the mouse only
			// once the first click found an outline.
			if (this.Count > 0)
				if (Points[0] != null && this.drawstart != null)
			{
                UpdateTranslation(this.CurrentPoint);
                // Only x and y follow the mouse; the corner keeps the z of the original click.
                this.drawstart.y = this.CurrentPoint.y;
                this.drawstart.x = this.CurrentPoint.x;
            }

			return retVal;
		}

        /// <summary>
        /// Overrides 
        /// <see cref="Tool.Finish"/>
        /// to update graphics.
        /// </summary>
        /// <param name="aborted">
        /// Flag is true if the current operation is aborted. </param>
        /// <returns></returns>
        public override Tool.Result Finish(bool aborted)
        {
            Tool.Result retVal = base.Finish(aborted);

            // On abort, the elements shown as transparent get their normal look back.
            if (aborted)
            {
                SwitchTransparentVisualizationMode(false);

                //Need to update all to refresh.
                UpdateCursor();
            }

            return retVal;
        }

        #endregion //////////////////////////////////////////////////////////////

		#region DetectUtils /////////////////////////////////////////////////////

        /// <summary>
        /// Fills the other LinesList due to a new actual detail element
        /// </summary>
        internal void FillViewElementsList()
        {
            // Fails if element is null, which happens when no detail element was found for the
            // foil.
            LocationHelper.ToPoly2List(viewElements, ((BGroup)element.Foil).BaseObjectList);
            
        }

		/// <summary>
		/// Handling for the cursor of this tool.
		/// </summary>
		private void createcursor()
		{
			base.Cursor = new Brivelin.CyCore.Cursors.CursorStandard(this, 
                                Brivelin.CyCore.Cursors.CursorStandard.CursorType.Cross);
		}

		
		/// <summary>
		/// Searches for near elements to the given point in the given tolerance
		/// these elements are returned in the attribute bogl.
		/// </summary>
		/// <param name="posCenter"></param>
		/// <param name="radius"></param>
		private void FindNearPolyLines(Brivelin.CyMath.Vector3 posCenter, double radius)
		{
			this.bogl.Clear();

			// run over all elements of the storey that are of the specified type
            foreach (CyCore.BaseObject bo in ((BGroup)this.startViewMap.ViewFoil).BaseObjectList)
			{
				if(typesToSearch.Contains(bo.GetType()))
				{
					Brivelin.CyCore.IResizableObject irb = bo as Brivelin.CyCore.IResizableObject;
					if (irb != null)
					{
						if (irb.CanDoModification(ResizeModifications.PointsOnly))
						{
							if (irb.ResizeData != null)
							{
								// select some polyline in this area that has enough room to fit in
								Brivelin.CyMath.Geo3D.Poly3 rd = irb.ResizeData as Brivelin.CyMath.Geo3D.Poly3;
								if (rd != null)
								{
										int polylen = rd.Points.Count;
										for (int i = 0; i < polylen; i++)
										{
											// The modulo wraps the last point back to the first,
											// so the closing edge is tested too.
											int nxt = ((i + 1) % rd.Points.Count);
											if (Vector3.OnLineSegment(posCenter, rd.Points[i], rd.Points[nxt], radius))
											{
												int indx = this.bogl.Add(bo);
												// The hit edge index is written into the object's
												// own ResizeData; TransferPoint reads it back from
												// there. Only the first hit edge of each object is
												// kept.
												rd.Tag = i;
												break;
											}
										}
								}

							}
						}
					}
				}
            }
		}

		/// <summary>
		/// Switches the transparency of elements which been found.
		/// </summary>
		private void SwitchTransparentVisualizationMode(bool tt)
		{
			bool disabled = this.document.DisableAllViewMans(ViewManEnableToggleFlags.Unmanaged);
			try
			{
				foreach (BaseObject bo in this.bogl)
				{
					BConstructionalElement btx = bo as BConstructionalElement;
					if (btx != null)
					{
						// The element is removed and inserted again around the change so the view
						// managers pick up the new transparency.
						this.document.ViewManRemove(bo, false);
						btx.TransparentVisualization = tt;
						this.document.ViewManInsert(bo, false);
					}
				}
				return;
			}
			finally
			{
				if (disabled)
				{
					this.document.EnableAllViewMans(true);
				}
			}
		}

        private void UpdateCursor()
        {
            //Reset the cursor to a standard position
            if (Points.Count > 0)
            {
                if (this.bogl != null)
                {
                    if (this.bogl.Count > 0)
                    {
                        //Update the cursor
                        this.UpdateAllViews(ViewUpdateReason.Decoration); // to beware of residues of cusors

                        // tol is never assigned in this class and stays at its default.
                        ExtendPsiDetailCursor Ecursor =
              new ExtendPsiDetailCursor(this, Points[0], tol);

                         //setting member cursor so controllin function gets executed
                        this.cursor = Ecursor;

                         //requesting an update to display a new cursor
                        this.UpdateAllViews(ViewUpdateReason.TimedPaint);

                        return;
                    }
                }
            }
            // With no points or no target element, the plain cross cursor comes back.
            createcursor();
        }

		/// <summary>
		/// Updates the translation of the extension
		/// </summary>
		/// <param name="curPoint"></param>
		public void UpdateTranslation(CyMath.Vector3 curPoint)
        {
            if (Points.Count < 1 || Points[0] == null)
                return;
            translation.CopyValuesFrom(
                (curPoint - Points[0]) + this.ToggleOffset);
            translation.z = 0;
        }

		/// <summary>
		/// Returns the translation of the extension
		/// </summary>
        public Vector3 Translation
        {
            get { return translation; }
        }

        #endregion /////////////////////////////////////////////////////////////
    }
	#endregion //////////////////////////////////////////////////////////////////
}
