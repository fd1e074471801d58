using System;
using System.Text;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Printing;
using System.Windows.Forms;
using System.Runtime.Serialization;
using System.IO;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Win32;
using Brivelin.PrilaZo.IO;
using Brivelin.MeltaBex.Public;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Printing;
using Brivelin.CyCore.Settings;
using Brivelin.CyCore.Serialization;
using Brivelin.CyCore.V2D;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.Graphics3D;

namespace Brivelin.CyCore
{
	/// <summary>
	/// A view map which displays the document in a 2D view.
	/// </summary>
	public class ViewMap2D : ViewMapGeo
	{
		//---------------- Internal Data ------------------
		protected CoordTrans			coordTrans;
		protected Bitmap				backBuffer;
		protected Graphics				backGraphics;
		protected object				mouseDownSender;
		protected MouseEventArgs		mouseDownEventArgs;
		protected object				mouseUpSender;
		protected MouseEventArgs		mouseUpEventArgs;

		private  bool                   _isInPrintPreview = false;
		private  BBox2					_clipBox = null;
		private  Rectangle				_clipRect;
		private  SizeF					_printDpi;
		private	 DINLineStyleTable		_lineStyleTable;

		protected Dictionary<BaseObject, HookInformation> objHookInfos = new Dictionary<BaseObject, HookInformation>();

		private  Matrix gdiPlusMatrix   = new Matrix();
		private  Matrix gdiPlusMatrixOC = new Matrix();
		private  bool   withCheckPale   = true;

		private const float INCH_TO_MM = 25.4f;
		private const float CM_TO_INCH = 2.54f;

		/// <summary>Constructs a new ViewMap2D object.</summary>
		//---------------------------------------------
		public ViewMap2D(IView view, ViewMan2D viewMan) : base(view, viewMan)
		//---------------------------------------------
		{
			coordTrans = new CoordTrans();
			backBuffer = new Bitmap(viewForm.ClientRectangle.Width, viewForm.ClientRectangle.Height);
			backGraphics = Graphics.FromImage(backBuffer);

            _lineStyleTable = DrawUtil.LineStyleTable.Clone() as DINLineStyleTable;
			_lineStyleTable.CreatePens();
		}

		//--------------------------------------------------------------------------------------------------------------
		/// <summary>Transform a pixel point to a world point corresponding to the point in the current view.</summary>
		/// <param name="pixPoint">The pixel point to be transformed.</param>
		/// <returns> The world point corresponding to the given pixel point.</returns>
		#region DCtoWC(pixPoint)
		//--------------------------------------------------------------------------------------------------------------
		public override Vector3 DCtoWC(Point pixPoint)
		{ 
			Vector3 viewmanC = new Vector3(coordTrans.DCtoViewManC(pixPoint));
			ViewMan2D viewMan = ViewMan2D;
			if (viewMan != null) return viewMan.ViewManCtoWC(viewmanC);
			return new Vector3();
		}

		//----------------------------------------------
		/// <summary>Transform a world point to a pixel point corresponding to the point in the current view.</summary>
		/// <param name="worldPoint">The world point to be transformed.</param>
		/// <returns>The pixel point corresponding to the given world point.</returns>
		public override Point WCtoDC(Vector3 worldPoint)
		//----------------------------------------------
		{ 
			Vector3 wcp = Vector3.zeroVector;
			ViewMan2D viewMan = ViewMan2D;
			if (viewMan != null) wcp = viewMan.WCtoViewManC(worldPoint);
			return coordTrans.ViewManCtoDC(new Vector2(wcp.x, wcp.y));
		}
        #endregion



		//------------------------------------------------
		/// <summary>Update the associated view with the help of a supplied reason.</summary>
		/// <param name="reason">The reson why the virw need to update.</param>
		/// <param name="viewMap">The reference to the view map who shall not be updated.</param>
		/// <remarks>This function may be called by the view manager or by the views itsself.</remarks>
		#region UpdateView(reason, viewMap)
		//------------------------------------------------
		public override void UpdateView(ViewUpdateReason reason, IViewMap viewMap)
		//------------------------------------------------
		{ 
			Control		viewControl = ViewControlX;
			if (viewControl == null) return;
			if(!viewControl.Visible) return;

			// InvalidateView repaints synchronously. The cursor cases draw straight on a temporary
			// control graphics instead.
			if(reason == ViewUpdateReason.InvalidateView)
			{
				viewControl.Invalidate();
				viewControl.Update();
				return;
			}

			Graphics gr = viewControl.CreateGraphics();
			try
			{
				UpdateView(reason, viewMap, gr);
			}
			finally
			{
				gr.Dispose();
			}

		}

		//------------------------------------------------
		/// <summary>Update the associated view with the help of a supplied reason.</summary>
		/// <param name="reason">The reson why the virw need to update.</param>
		/// <param name="viewMap">The reference to the view map who shall not be updated.</param>
		/// <param name="graphics">A graphics context for updating the cursor.</param>
		/// <remarks>This function may be called by the view manager or by the views itsself.</remarks>
		public override void UpdateView(ViewUpdateReason reason, IViewMap viewMap, Graphics graphics)
		//------------------------------------------------
		{ 
			switch (reason)
			{
			case	ViewUpdateReason.ClearCursor:
				if (!IsCursorCleared)
				{
					ToolStack.ClearCursor(graphics, this);
					cursorCleared = true;
				}
				break;
			case	ViewUpdateReason.ReplaceCursor:
				ToolStack.ReplaceCursor(graphics, this);
				break;
			case	ViewUpdateReason.DrawCursor:
				ToolStack.DrawCursor(graphics, this);
				break;
			case	ViewUpdateReason.DrawOldCursor:
				ToolStack.DrawOldCursor(graphics, this); 
				break;
			}
		}
        #endregion


		//---------------
		/// <summary>Prints the view using the default printing settings.</summary>
		#region Print
		//---------------
		public override void Print()
		//---------------
		{ 
            Printing.PrintDocument printDocument = Application.PrintDocument;
            if (printDocument == null) return;

            // Create printEvent to alert for the upcoming print aktion
            PrintViewEventArgs printEvent = new PrintViewEventArgs(printDocument, this);

            // Alert for printing
            printDocument.FireOnBeforePrintview(printEvent);
			// A handler of OnBeginPrint can veto printing through returnValueAbort.
			if(printEvent.returnValueAbort) return;

			// Shows the page setup dialog;            
			if(printDocument.ShowPageSetup(true)== false) return;

			// Get the default page settings
			PageSettings pageSettings = printDocument.DefaultPageSettings;
            if (pageSettings == null) return;

			RectangleF printableArea = pageSettings.PrintableArea;
			if (printableArea.IsEmpty) printableArea = pageSettings.Bounds;	// Mono reports no printable area: the whole page
			// Some drivers report PrintableArea in portrait even when landscape is selected, so
			// width and height are swapped to match the orientation.
			if(pageSettings.Landscape && printableArea.Width < printableArea.Height)
			{
				float buf = printableArea.Width;
				printableArea.Width  = printableArea.Height;
				printableArea.Height = buf;
			}
			// Margins
			printableArea.Offset(pageSettings.Margins.Left, (float)pageSettings.Margins.Top);
			printableArea.Width  = printableArea.Width  - (pageSettings.Margins.Left + pageSettings.Margins.Right);
			printableArea.Height = printableArea.Height - (pageSettings.Margins.Top  + pageSettings.Margins.Bottom);


			// Get the drawing size in model units (mm * 10 on model space 1:1)
			double drawingHeightMM = 0;
			double drawingWidthMM  = 0;
            BBox2 rect = GetOverallRect();
            if (!rect.IsEmpty)
			{
				// Model extents divided by Scale and multiplied by 1000 give paper millimetres at
				// the drawing scale. Example: 0.2 model units at Scale 1 gives 200 mm.
				drawingHeightMM = rect.Height / ViewMan2D.Scale * 1000.0; 
				drawingWidthMM  = rect.Width  / ViewMan2D.Scale * 1000.0; 
			}

			// Get the printable area without scale space
			double printAreaHeightMM = printableArea.Height / 100.0 * 2.54 * 10.0;
			double printAreaWidthMM  = printableArea.Width  / 100.0 * 2.54 * 10.0; 

			// Check if drawing fits into print area
			if(drawingHeightMM - printAreaHeightMM > 0.5 || drawingWidthMM - printAreaWidthMM > 0.5)  // Nicht passend
			{
				// Default print only printable area
				double printAreaWidth  = printAreaWidthMM  / 1000 * ViewMan2D.Scale;
				double printAreaHeight = printAreaHeightMM / 1000 * ViewMan2D.Scale;

				Vector2 printBoxMin = new Vector2();
				Vector2 printBoxMax = new Vector2();

				printBoxMin.x = -printAreaWidth  / 2.0;
				printBoxMin.y = -printAreaHeight / 2.0;

				printBoxMax.x = printAreaWidth  / 2.0;
				printBoxMax.y = printAreaHeight / 2.0;

				// Füge VersatzVektor hinzu
				Vector2 wcNullInViewManc = WCtoViewManC(new Vector3(0, 0, 0));
				printBoxMin.Translate(wcNullInViewManc);
				printBoxMax.Translate(wcNullInViewManc);

				ToolPrintArea toolPrintArea = new ToolPrintArea(view.Document, ActiveFoil, printBoxMin, printBoxMax);
				ToolStack.Push(toolPrintArea, true);
			}
			else
			{
				printDocument.PrintView(this);
			}
		}
		#endregion

		
		//-------------------------------------------------------------------------------------
		/// <summary>Called when the view is to be redrawed.</summary>
		/// <remarks>This function redraw the whole drawing by creating separat graphics 
		///	array per segment. The whole drawing will be constructed one by one. 
		///	</remarks>
		#region OnPaint(sender, e)
		//-------------------------------------------------------------------------------------
		public override void OnPaint(object sender, PaintEventArgs e)
		//-------------------------------------------------------------------------------------
		{ 
			if(e.Graphics == null) return;
			// While printing, the current buffer is put on the target as it is, without redrawing
			// into it.
			if (Application.IsPrinting)
			{
				Repaint(e.Graphics);
				return; 
			}

			Graphics graphics = null; 
			Rectangle clip = e.ClipRectangle;
            graphics = backGraphics;
			if(graphics == null || clip.Width==0 || clip.Height==0) return;

			// The clipped area is filled with the background before drawing, so stale content of
			// the reused back buffer does not show through.
			using (Brush br = new SolidBrush(((Form)view).BackColor))
			{
				graphics.FillRectangle(br, clip);
			}
                DrawAll(graphics, clip); 
            
			// immer im Paint Event eines Forms eine graphics Variable anfragen
			Graphics g = e.Graphics; // e.Graphics nicht dispoesn
			// The whole back buffer is copied, not only the clip, and the system clips it to the
			// invalid region.
			e.Graphics.DrawImageUnscaled(backBuffer, 0,0);

			graphics = g;
			if(!IsCursorCleared) UpdateView(ViewUpdateReason.DrawOldCursor, null, graphics);
		}
		#endregion

		#region OnSizeChanged(sender, e)
		//-------------------------------------------------------------------------------------
		/// <summary>Called when the user changes the view size.</summary>
		//-------------------------------------------------------------------------------------
		public override void OnSizeChanged(object sender, System.EventArgs e)
		//-------------------------------------------------------------------------------------
		{

			if (viewForm == null) return;
			if(backBuffer != null)
			{
				// A resize to the same size keeps the existing buffer and its content.
				if(backBuffer.Width == viewForm.ClientRectangle.Width && backBuffer.Height == viewForm.ClientRectangle.Height) return;
				if(backGraphics != null) backGraphics.Dispose(); 
				backBuffer.Dispose();
			}
			// A minimized window has a zero client area. No buffer is kept, and Repaint and
			// OnPaint return early on null.
			if(viewForm.ClientRectangle.Width == 0 || viewForm.ClientRectangle.Height == 0)
			{
				backBuffer   = null;
				backGraphics = null;
				return; //ignore minimization
			}
			backBuffer   = new Bitmap(viewForm.ClientRectangle.Width, viewForm.ClientRectangle.Height);
			backGraphics = Graphics.FromImage(backBuffer);

			viewForm.Invalidate();
			viewForm.Update();
		}
		#endregion

		#region OnClosed(sender, e)
		//-------------------------------------------------------------------------------------
		/// <summary>Called when the view is closed</summary>
		//-------------------------------------------------------------------------------------
		public override void OnClosed(object sender, System.EventArgs e)
		//-------------------------------------------------------------------------------------
		{ base.OnClosed(sender, e);
			if(backBuffer != null) backBuffer.Dispose();
			if(backGraphics != null)backGraphics.Dispose();
			backBuffer   = null;
			backGraphics = null;
		}
		#endregion

		
		//--------------------------------------------------------
		/// <summary>Actions which is to be performed when performing a mouse click.</summary>
		/// <param name="sender">The source who had send the message.</param>
		/// <param name="e">The mouse event arguments for the transferred event.</param>
		//--------------------------------------------------------
		public virtual void OnViewClick(object sender, System.Windows.Forms.MouseEventArgs e)
		//--------------------------------------------------------
		{ 
			base.OnMouseDown(sender, e);
		}

		#region OnMouseMove(sender, e)
		//-------------------------
		/// <summary>Performs an OnMouseMove event.</summary>
		/// <param name="sender">The object who had send the original event.</param>
		/// <param name="e">The event, which have happened.</param>
		//-------------------------
		public override void OnMouseMove(object sender, MouseEventArgs e)
		//-------------------------
		{ 
			ToolStack tools = ToolStack;
			if(!tools.IsEmpty)
			{
				base.OnMouseMove(sender, e);
				return;
			}

			if(dragStarting)
			{
				int dX = e.X - mousePos.X;
				int dY = e.Y - mousePos.Y;
				// Movements under 3 px from the press point are ignored, so small hand jitter does
				// not turn a click into a drag.
				if(System.Math.Sqrt(dX*dX + dY*dY) < 3) return;
				dragStarting = false;
			}

			if(e.Button == MouseButtons.Left)
			{
				if(view.FormTimer != null)
				{
					// Moving the mouse with the left button down ends the pending click timer.
					// From here on the press is handled as a drag instead of being replayed by
					// OnFormTimer.
					view.FormTimer.Stop();
					bool cursorOnSelObj = false;
					if(tools.Document.SelectedObjects.Count > 0)
					{
						BaseObjectCollList baseObjectCollList = ObjectsUnderCursor(new Point(e.X, e.Y), new ObjectDetectionArgs());
						if(baseObjectCollList != null)
						{
							foreach(IBaseObject ibo in tools.Document.SelectedObjects)
							{
								if(baseObjectCollList.Contains(ibo))
								{
									cursorOnSelObj = true;
									break;
								}
							}
						}
					}
					if(tools.IsEmpty && tools.Document != null && cursorOnSelObj)
					{
						int checkCount = 0;
						BaseObject checkObj = null;
						foreach(IBaseObject ibo in tools.Document.SelectedObjects)
						{
							// Only selected objects that can move along at least one axis count
							// towards the move.
							if(ibo.IsMutableBy(Modifications.MoveX) || 
								ibo.IsMutableBy(Modifications.MoveY) || 
								ibo.IsMutableBy(Modifications.MoveZ))
							{
								checkCount++;
								if(checkObj==null) checkObj = ibo as BaseObject;
							}
						}
						if(checkCount > 0) //Es sind Zielobjekte zum Verschieben vorhanden!
						{
							Tool newTool = null;
							// With exactly one movable object, its own mutation tool is preferred.
							// Several objects, or an object without its own tool, fall back to the
							// generic move tool.
							if(checkCount==1 && checkObj != null)
							{
								newTool = checkObj.GetMutationTool(Modifications.MoveX | Modifications.MoveY | Modifications.MoveZ);
							}
							if(newTool == null)
							{
                                newTool = new Brivelin.CyCore.Tools.ToolMove(tools.Document, ActiveFoil, false, false, true);
							}
							tools.Push(newTool, true);
							return;
						}
						return;
					}
					else if(cursorOnSelObj)
					{
						return;
					}

					if(tools.IsEmpty && mouseDownSender != null && mouseDownEventArgs != null)
					{
						if(mouseDownEventArgs.Button == MouseButtons.Left)
						{
							if(tools != null)
								tools.Push(new ToolSelect(view.Document, ToolSelect.BehaviourFlags.MultiSelect  | ToolSelect.BehaviourFlags.RectSelect), true);
						}
						else if(mouseDownEventArgs.Button == MouseButtons.Middle)
						{
							if(tools != null)
								tools.Push(new ToolSelect(view.Document, ToolSelect.BehaviourFlags.RectSelect  | ToolSelect.BehaviourFlags.PanMode), true);
						}
						// The held back press is delivered now, after the selection tool has been
						// pushed, so that the new tool receives it.
						OnViewClick(mouseDownSender, mouseDownEventArgs);
					}

					base.OnMouseMove(sender, e);
					return;
				}
			}
			base.OnMouseMove(sender, e);
		}
		#endregion


		#region OnMouseDown(sender, e)
		//-------------------------------------------------------------------------------------
		/// <summary>Called when the mouse goes down over the view map.</summary>
		/// <param name="sender">The object who had send the original event.</param>
		/// <param name="e">The event, which have happened.</param>
		//-------------------------------------------------------------------------------------
		public override void OnMouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
		//-------------------------------------------------------------------------------------
		{
			// A plain left click on an empty tool stack is held back for the system double click
			// time. A double click can then cancel it in OnDoubleClick before it acts as a single
			// click.
			if(ToolStack.IsEmpty && e.Button == MouseButtons.Left && (Control.ModifierKeys & Keys.Shift)!=Keys.Shift)
			{
				if(view.FormTimer != null)
				{
					mouseDownSender    = sender;
					mouseDownEventArgs = e;
					view.FormTimer.Interval = SystemInformation.DoubleClickTime;
					view.FormTimer.Start();
				}
			}	
			else
			{
				OnViewClick(sender, e);
			}
			mousePos.X = e.X;
			mousePos.Y = e.Y;

			// Together with mousePos, this starts the drag threshold that OnMouseMove checks.
			dragStarting   = true;
		}
		#endregion

		#region OnMouseUp
		//-------------------------------------------------------------------
		/// <summary>Handle MouseUp events.</summary>
		/// <param name="sender">The object who had send the original event.</param>
		/// <param name="e">The event, which have happened.</param>
		/// <param name="contextMenu">Receive an menu which can build up with additional elements.</param>
		//-------------------------------------------------------------------
		public override void OnMouseUp(object sender, System.Windows.Forms.MouseEventArgs e, System.Windows.Forms.ContextMenu contextMenu)
		//-------------------------------------------------------------------
		{ base.OnMouseUp(sender, e, contextMenu);
			if(e.Button == MouseButtons.Right && contextMenu != null)
			{
				if (view.Document.SelectedObjects.Count > 0)
				{
					contextMenu.MenuItems.Add("ViewMap2D.Vorlage:");
					MenuItem menuItem = null;
					bool bVisSymbol = false;
					if (view.Document.SelectedObjects.Count == 2)
					{
						IBaseObject left  = view.Document.SelectedObjects[0];
						IBaseObject right = view.Document.SelectedObjects[1];
						if(left is BMeshObject && right is BSymbol ||
							right is BMeshObject && left is BSymbol)
						{
							bVisSymbol = true;
						}
					}
					if(bVisSymbol)
					{
						menuItem = new MenuItem(ResourceHelper.GetString("ViewMap2D.VisSymbol"), new System.EventHandler(OnViewVisSymbol), Shortcut.None);
						int menuIndexUndo = contextMenu.MenuItems.Add(menuItem);
					}
					menuItem = new MenuItem(ResourceHelper.GetString("ViewMap2D.SaveSelObjAsSynbol"), new System.EventHandler(OnViewViewportItems), Shortcut.None);
					contextMenu.MenuItems.Add(menuItem);
				}
				CompleteContextMenu(contextMenu);
			}
			ToolStack.OnMouseUp(sender, e, this, contextMenu);

			// The release is kept only while the click timer is still running, so OnFormTimer can
			// replay press and release in the right order.
			if(view.FormTimer != null && view.FormTimer.Enabled)
			{
				mouseUpSender = sender;
				mouseUpEventArgs = e;
			}
			else
			{
				mouseUpSender = null;
				mouseUpEventArgs = null;
			}
		}



		//-------------------------------------------------------------------------------------
		/// <summary>Performs the control of the right mouse context menü for save selected objects as symbol.</summary>
		/// <param name="sender">The sender makes request to the event.</param>
		/// <param name="e">The arguments which have a event.</param>
		//-------------------------------------------------------------------------------------
		private void OnViewViewportItems(object sender, EventArgs e)
		//-------------------------------------------------------------------------------------
		{
			ViewMan2D viewManager = viewMan as ViewMan2D;
			if (viewManager != null) viewManager.SaveSelectedObjectsAsSymbol();
		}

		//-------------------------------------------------------------------------------------
		/// <summary>Performs the control of the right mouse context menü for visualize a symbol.</summary>
		/// <param name="sender">The sender makes request to the event.</param>
		/// <param name="e">The arguments which have a event.</param>
		//-------------------------------------------------------------------------------------
		private void OnViewVisSymbol(object sender, EventArgs e)
		//-------------------------------------------------------------------------------------
		{
			if (view.Document.SelectedObjects.Count != 2) return;
			BSymbol symbol;
			BMeshObject visObject;

			try
			{
				IBaseObject left  = view.Document.SelectedObjects[0];
				IBaseObject right = view.Document.SelectedObjects[1];
				if(left is BSymbol)
				{
					symbol = left  as BSymbol;
					visObject = right as BMeshObject;
				}
				else
				{
					visObject = left  as BMeshObject;
					symbol = right as BSymbol;
				}
				if (symbol == null || visObject == null) return;
				
				ISceneNode visNode = visObject.GetVisualizationObject();
				if (visNode == null || visNode.NonVisualChunks == null) return;
				
				String relFilename = visObject.Filename;
				string visStencilFilename;
				if(PathListItem.IsRelativePath(relFilename))
				{
					visStencilFilename = IOManager.IORegistry[CyFileType.Object].DefaultPaths.GetAbsolutePath(relFilename);
				}
				else
				{
					visStencilFilename = relFilename;
				}
				// Nothing is written unless the stencil file exists at the resolved path.
				if(String.IsNullOrEmpty(visStencilFilename) || !File.Exists(visStencilFilename)) return;

				// Stencil aus Datei laden, anfügen, wegschreiben!
				visNode = SceneManager.LoadSceneNode(visStencilFilename); // Visualisierung laden
				if (visNode == null) return;

				V2DObjectList v2dList = new V2DObjectList();
				v2dList.AddRange(symbol.V2DObjects.Copy());
				Transform3D ojToWorld = new Transform3D(visObject.Transformation);
				Transform3D wToView   = new Transform3D(symbol.Transformation); 

				Vector3 viewMin   = new Vector3();
				Vector3 viewMax   = new Vector3();

				viewMin.Transform(ojToWorld.Matrix);
				viewMax.Transform(wToView.Matrix);

				Vector3 diffVec = viewMax - viewMin;
				diffVec.z = 0;

				Vector3 scale = new Vector3();
				Vector3 angle = new Vector3();
				Vector3 position = new Vector3();
				Vector3 shear = new Vector3();

				bool success = Matrix4.Decompose(wToView.Matrix, scale, position, angle, shear);

				Matrix4 matrix = Matrix4.Scaling(scale.x, scale.y, scale.z);

				Matrix4 rotation = new Matrix4();
				rotation.InitZRotated(angle.z);
				matrix.PostConcat(rotation);
				matrix.PostTranslate(diffVec);

				PersistentSymbol persSymbol = new PersistentSymbol(v2dList, matrix, false);

				bool exist = false;
				foreach (FileChunk chunk in visNode.NonVisualChunks)
				{
					if (chunk != null)
					{
						if (chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_SYMBOL)
						{
							exist = true;
							break;
						}
					}
				}
				if(exist)
				{
					if (MessageBox.Show(
						ResourceHelper.GetString("ViewMap2D.ReplaceSymbolInfo"), 
						ResourceHelper.GetString("ViewMap2D.ReplaceSymbolInfoTitle"), 
						MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No) return;

					// Remove all old symbol chunks
					for (int i = visNode.NonVisualChunks.Count - 1; i>=0 ; i--)
					{
						FileChunk chunk = visNode.NonVisualChunks[i];
						if (chunk != null)
						{
							if (chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_SYMBOL)
								visNode.NonVisualChunks.RemoveAt(i);
						}
					}
				}

				FileChunk symbolChunk = SymbolWriter.CreateSymbolChunk(persSymbol);
				if (symbolChunk == null) return;

				int index = visNode.NonVisualChunks.Add(symbolChunk);
				bool success2 = SceneManager.WriteSceneNode(visNode, visStencilFilename);
			} 
			catch(Exception ex) 
			{
                Logging.Log(this, "ViewMap2D.VisSymbolErr", ex, LoggingType.Error);
			}
		}
		#endregion

		#region OnDoubleClick
		//-------------------------------------------------------------------
		/// <summary>Prepare a mouse context menu after mouse click.</summary>
		/// <param name="sender">The object who had send the original event.</param>
		/// <param name="e">The event, which have happened.</param>
		//-------------------------------------------------------------------
		public override void OnDoubleClick(object sender, System.EventArgs e)
		//-------------------------------------------------------------------
		{
			// Stopping the timer drops the pending single click, so a double click is not also
			// handled as a click.
			if(view.FormTimer != null) view.FormTimer.Stop();
			base.OnDoubleClick(sender, e);
		}
		#endregion

		#region OnFormTimer
		//-------------------------------------------------------------------
		/// <summary>Called when a previously set alarm event occures.</summary>
		/// <param name="sender">The object who had send the original event.</param>
		/// <param name="e">The event, which have happened.</param>
		//-------------------------------------------------------------------
		public override void OnFormTimer(object sender, System.EventArgs e)
		//-------------------------------------------------------------------
		{ 
			if(view.FormTimer != null)
			{
				view.FormTimer.Stop();
				ToolStack tools = ToolStack;

				// When the timer expires, no double click came, so the deferred press is replayed
				// and then the stored release.
				if(mouseDownSender != null && mouseDownEventArgs != null)
				{
					OnViewClick(mouseDownSender, mouseDownEventArgs);
				}
				if(mouseUpSender != null && mouseUpEventArgs != null)
				{
					OnMouseUp(mouseUpSender, mouseUpEventArgs, null);
				}
			}
		}
		#endregion

		#region OnPrintPage(sender, e)
		//-------------------------------------------------------------------
		/// <summary>Prints the view onto a page, showing a print preview first.</summary>
		/// <param name="sender">The object who had send the original event.</param>
		/// <param name="e">The print page event arguments.</param>
		//-------------------------------------------------------------------
		public override void OnPrintPage(object sender, PrintPageEventArgs e)
		//-------------------------------------------------------------------
		{
			if (e == null || e.Graphics == null) return;

			// This flag is set only while the preview dialog below is open. Any page request that
			// arrives during that time draws with the transform and clip rectangle prepared by the
			// outer call instead of setting up the page again.
			if (_isInPrintPreview)
			{
				// Drawing for the preview, using the prepared transformation
				GraphicsState previewState = e.Graphics.Save();
				try
				{
					e.Graphics.Transform       = gdiPlusMatrixOC;
					e.Graphics.PixelOffsetMode = PixelOffsetMode.HighQuality;
					e.Graphics.SmoothingMode   = SmoothingMode.HighQuality;
					e.Graphics.PageUnit        = GraphicsUnit.Pixel;
					// Mono's preview page is in hundredths of an inch (its Graphics tells the screen's dpi); the page was set up in printer pixels
					if (e.Graphics.DpiX != _printDpi.Width) e.Graphics.ScaleTransform(100f / _printDpi.Width, 100f / _printDpi.Height, MatrixOrder.Append);
					e.Graphics.SetClip(_clipRect);
					DrawAll(e.Graphics, _clipRect);
					e.Graphics.Flush(FlushIntention.Flush);
				}
				catch (Exception ex)
				{
					Logging.Log(this, ex.Message + ex.StackTrace);
				}
				finally
				{
					e.Graphics.Restore(previewState);
				}
				return;
			}

			GraphicsState state = e.Graphics.Save();
			// CoordTrans is a struct, so this keeps a copy of the screen transformation. The
			// finally block puts it back whatever happens with the page.
			CoordTrans oldCoordTrans = coordTrans;
			_clipRect = new Rectangle(0, 0, 0, 0);
			try
			{
				int dpiX = (int)e.Graphics.DpiX;
				int dpiY = (int)e.Graphics.DpiY;
				_printDpi = new SizeF(dpiX, dpiY);
				RectangleF printableArea = e.PageSettings.PrintableArea;
				if (printableArea.IsEmpty) printableArea = e.PageSettings.Bounds;	// Mono reports no printable area: the whole page
				if (e.PageSettings.Landscape && printableArea.Width < printableArea.Height)
				{
					float buf = printableArea.Width;
					printableArea.Width  = printableArea.Height;
					printableArea.Height = buf;
				}

				// Margins
				int marginLeft = e.PageSettings.Margins.Left;
				int marginTop  = e.PageSettings.Margins.Top;
				printableArea.Offset(e.PageSettings.Margins.Left, (float)e.PageSettings.Margins.Top);
				printableArea.Width  = printableArea.Width  - (e.PageSettings.Margins.Left + e.PageSettings.Margins.Right);
				printableArea.Height = printableArea.Height - (e.PageSettings.Margins.Top  + e.PageSettings.Margins.Bottom);

				// Get the drawing size in model units
				double drawingHeightMM = 0;
				double drawingWidthMM  = 0;
				if (viewForm == null) viewForm = view as Form;

				BBox2 rect = GetOverallRect();
				if (!rect.IsEmpty)
				{
					drawingHeightMM = rect.Height / ViewMan2D.Scale * 1000.0;
					drawingWidthMM  = rect.Width  / ViewMan2D.Scale * 1000.0;
				}

				// Get the printable area in mm and pixels
				double printAreaHeightMM = printableArea.Height / 100.0 * CM_TO_INCH * 10.0;
				double printAreaWidthMM  = printableArea.Width  / 100.0 * CM_TO_INCH * 10.0;
				// Millimetres are converted back to device pixels using the printer resolution.
				// Example: 203.2 mm at 600 dpi gives 4800 px.
				int printAreaHeightPix = (int)(printAreaHeightMM / INCH_TO_MM * dpiY);
				int printAreaWidthPix  = (int)(printAreaWidthMM  / INCH_TO_MM * dpiX);
				int printAreaLeftPix   = (int)(printableArea.Left / 100.0 * dpiX);
				int printAreaTopPix    = (int)(printableArea.Top  / 100.0 * dpiY);
				_clipRect = new Rectangle(0, 0, printAreaWidthPix, printAreaHeightPix);

				double printAreaWidth  = printAreaWidthMM  / 1000.0 * ViewMan2D.Scale;
				double printAreaHeight = printAreaHeightMM / 1000.0 * ViewMan2D.Scale;

				Vector3 ocMin = new Vector3();
				Vector3 ocMax = new Vector3();

				// 0.5 mm of tolerance prevents a drawing of exactly page size from being treated
				// as too large because of rounding.
				if (drawingHeightMM - printAreaHeightMM > 0.5 || drawingWidthMM - printAreaWidthMM > 0.5)
				{
					// Drawing does not fit: print the chosen print area or the whole drawing
					BBox2 printArea = Application.PrintDocument.PrintArea;
					// The area picked earlier with the print area tool is used only when its size
					// still matches this page within 1e-5. Otherwise the whole drawing is printed,
					// and Construct shrinks it to fit.
					if (printArea == null || Util.Abs(printArea.Height - printAreaHeight) > 0.00001 || Util.Abs(printArea.Width - printAreaWidth) > 0.00001)
					{
						ocMin.x = rect.min.x;
						ocMin.y = rect.min.y;
						ocMax.x = rect.max.x;
						ocMax.y = rect.max.y;
					}
					else
					{
						Vector2 wcNullInViewManc = WCtoViewManC(new Vector3(0, 0, 0));
						// The tool stored the area shifted by the world origin in view manager
						// coordinates, as Print does, so that shift is undone here.
						printArea.Translate(-wcNullInViewManc);
						ocMin.x = printArea.min.x;
						ocMin.y = printArea.min.y;
						ocMax.x = printArea.max.x;
						ocMax.y = printArea.max.y;
					}
				}
				else if (rect.IsEmpty)
				{
					// An empty drawing prints a page-sized area centred on the origin. This avoids
					// dividing by a zero extent in Construct.
					ocMin.x = -printAreaWidth  / 2.0;
					ocMin.y = -printAreaHeight / 2.0;
					ocMax.x = printAreaWidth   / 2.0;
					ocMax.y = printAreaHeight  / 2.0;
				}
				else
				{
					// Center the drawing on the page
					Vector2 center = rect.GetCenter();
					// The drawing fits, so a page-sized window centred on it is used. This keeps
					// the plotting scale at 1:Scale rather than enlarging the drawing.
					ocMin.x = center.x - printAreaWidth  / 2.0;
					ocMin.y = center.y - printAreaHeight / 2.0;
					ocMax.x = center.x + printAreaWidth  / 2.0;
					ocMax.y = center.y + printAreaHeight / 2.0;
				}

				coordTrans = new CoordTrans(_clipRect, ocMin, ocMax);

				gdiPlusMatrix = new Matrix();
				// Margins are turned into device pixels and applied as a translation. Example: a
				// margin of 100 hundredths at 600 dpi gives 600 px.
				gdiPlusMatrix.Translate((int)(marginLeft / 100.0 * dpiX), (int)(marginTop / 100.0 * dpiY), MatrixOrder.Append);
				gdiPlusMatrixOC = new Matrix();
				gdiPlusMatrixOC.Translate(printAreaLeftPix, printAreaTopPix, MatrixOrder.Append);

				e.Graphics.Transform       = gdiPlusMatrix;
				e.Graphics.PixelOffsetMode = PixelOffsetMode.HighQuality;
				e.Graphics.SmoothingMode   = SmoothingMode.HighQuality;
				e.Graphics.PageUnit        = GraphicsUnit.Pixel;
				e.Graphics.SetClip(_clipRect);

				DrawLicenceInfo(e);

				bool cancelled = false;
				// Mono's preview control leaves its own controller on the document: this page's print goes on with the one it began with
				PrintController printController = Application.MDIParent.PrintDocument.PrintController;
				try
				{
					// The preview renders the same print document, which calls back into this
					// method while _isInPrintPreview is true. The real page is drawn only if the
					// user confirms the preview.
					CustomPrintPreviewDialog previewDialog = new CustomPrintPreviewDialog();
					previewDialog.Document = Application.MDIParent.PrintDocument;
					_isInPrintPreview = true;
					if (previewDialog.ShowDialog() != DialogResult.OK)
					{
						cancelled = true;
						e.Cancel = true;
					}
				}
				finally
				{
					// The flag is reset in finally so that a failing preview cannot leave later
					// prints stuck in the preview branch.
					_isInPrintPreview = false;
					Application.MDIParent.PrintDocument.PrintController = printController;
				}

				if (!cancelled)
				{
					DrawAll(e.Graphics, _clipRect);
					e.Graphics.Flush(FlushIntention.Flush);
				}
			}
			finally
			{
				coordTrans = oldCoordTrans;
				e.Graphics.Restore(state);
			}
		}

		//-------------------------------------------------------------------
		/// <summary>Prints the licence information at the bottom of the page.</summary>
		/// <param name="e">The print page event arguments.</param>
		//-------------------------------------------------------------------
		private static void DrawLicenceInfo(PrintPageEventArgs e)
		//-------------------------------------------------------------------
		{
			GraphicsState state = null;
			try
			{
				Graphics graphics = e.Graphics;
				state = graphics.Save();
				// Without a licence company nothing is printed. The early return still restores
				// the graphics state in finally.
				if (Application.Version.LicenceCompany == null || Application.Version.LicenceCompany == string.Empty || Application.Version.LicenceCompany.Length < 1) return;

				StringFormat format = new StringFormat();
				format.Alignment     = StringAlignment.Near;
				format.LineAlignment = StringAlignment.Far;

				string text = "";
				if (Application.Version.IsDemo)
				{
					if (Application.Version.IsDemoActive) text = ResourceHelper.GetString("ViewMap2D.DemoVersion");
				}
				else
				{
					text = VersionResources.Caption + " - " + ResourceHelper.GetString("ViewMap2D.LicencedTo") + " " + Application.Version.LicenceCompany;
				}

				Font font = new Font("Arial", 10f);
				SizeF textSize = graphics.MeasureString(text, font);
				// The measured height is converted to millimetres so that the text can be scaled
				// to exactly 2.8 mm. Example: a measured height of 4 mm gives a textScale of 0.7.
				float textHeightMM = (float)(textSize.Height / graphics.DpiY * INCH_TO_MM);

				// Scale the text to a height of 2.8 mm, 20 mm from the left and 2 mm from the bottom
				float textScale = 2.8f / textHeightMM;
				// offsetY is divided by textScale here and multiplied by it again on the
				// translation, which gives a net 2 mm above the bottom edge. offsetX uses DpiY for
				// a horizontal distance.
				float offsetY   = 2f * graphics.DpiY / INCH_TO_MM / textScale;
				float offsetX   = 20f * graphics.DpiY / INCH_TO_MM;

				Matrix matrix = new Matrix();
				matrix.Scale(textScale, textScale, MatrixOrder.Prepend);
				matrix.Translate(offsetX, graphics.VisibleClipBounds.Height, MatrixOrder.Append);
				matrix.Translate(0f, -offsetY * textScale, MatrixOrder.Append);
				graphics.Transform = matrix;
				graphics.DrawString(text, font, Brushes.Black, 0f, 0f, format);
			}
			catch (Exception ex)
			{
				Logging.Log(null, ex.StackTrace, LoggingType.Error);
			}
			finally
			{
				if (state != null) e.Graphics.Restore(state);
			}
		}
		#endregion

		#region Snapping
		//---------------------------------------------
		/// <summary>Returns true if the point can be snapped to an object in the current view.</summary>
		/// <param name="point">the point in question.</param>
		/// <param name="snapInfo">if the result is true this object contains information how and where it was snapped.</param>
		/// <returns>True if the point can be snapped.</returns>
		#region Snap(point, snapInfo)
		//---------------------------------------------
		public override bool Snap(Vector3 point, SnapInfo snapInfo)
		//---------------------------------------------
		{
			if (point == null) throw new BaseArgumentNullException("point");
			if (snapInfo == null) throw new BaseArgumentNullException("snapInfo");

			SnapSettings snapSettings = Application.Settings.Snap;
			if (!snapSettings.Enabled) return false;                         

			ObjectDetectionArgs args = new ObjectDetectionArgs(snapSettings.SnapableObjects);
			return Snap(point, snapInfo, args);
		}

		//---------------------------------------------
		/// <summary>Returns true if the point can be snapped to an object in the current view.</summary>
		/// <param name="point">the point in question.</param>
		/// <param name="snapInfo">if the result is true this object contains information how and where it was snapped.</param>
		/// <param name="objectDetectionArgs">Define on which object the snapping shall be performed.</param>
		/// <returns>True if the point can be snapped.</returns>
		protected virtual bool Snap(Vector3 point, SnapInfo snapInfo, ObjectDetectionArgs objectDetectionArgs)
		//---------------------------------------------
		{ 
			if (point == null) throw new BaseArgumentNullException("point");
			if (snapInfo == null) throw new BaseArgumentNullException("snapInfo");

			// determine global snapping values
			GridSettings gridSettings = Application.Settings.Grid;
			SnapSettings snapSettings = Application.Settings.Snap;
			if (!snapSettings.Enabled) return false;                         

			if (objectDetectionArgs == null) objectDetectionArgs = new ObjectDetectionArgs(snapSettings.SnapableObjects);

			objectDetectionArgs.ActiveFoil = null; //Zur aktiven Form relativer Fang soll ignoriert werden!

			snapInfo.ViewMap = this;

			// get point in view coordinate system
			snapInfo.Point2D = WCtoViewManC(point);


			// compute snapping radius in view manager coordinates
			Vector2 vP1 = DCtoViewManC(new Point(0, 0));
			double radius = DCtoViewManC(new Point(snapSettings.SnapRadius, 0)).GetDistanceTo(vP1);

			// compute rectangle to get snap objects
			BBox2 rect = new BBox2(snapInfo.Point2D.x - radius, snapInfo.Point2D.y - radius,
				snapInfo.Point2D.x + radius, snapInfo.Point2D.y + radius);

			bool result = false;

			// get V2D objects, which could be snapped
			V2DObjectCollList snapList = null;
			ViewMan2D viewMan = ViewMan2D;
			if (viewMan!=null) snapList = viewMan.V2DObjectsIntersecting(this, rect, true);

			if (snapList != null)
			{
				bool pntFound = false;

				Line2 ln = new Line2();

				SnapDataList vertices     = new SnapDataList();
				SnapDataList lines        = new SnapDataList();
				SnapDataList intersection = new SnapDataList();

				foreach (V2DObject obj in snapList)
				{
					// Grid objects bypass the detection filter, so the rectangular grid can always
					// be snapped even when its owner type is not in the snappable set.
					if (!(obj.Owner is BGridRectangular))
						if (!objectDetectionArgs.Matches(obj.Owner)) continue;

					// vP1 is reused as an output parameter. SnapToPoint writes the snapped point
					// into it, which is why it is read right after a successful call.
					if (obj.SnapToPoint(this, snapInfo.Point2D, vP1, radius))
					{
						if (obj is V2DPoint || snapSettings.SnapLineEndpoints)
						{
							pntFound = true;
							SnapData sdata = new SnapData(snapInfo.Point2D.GetDistanceTo(vP1),vP1,SnapData.SnapType.Point);
							sdata.SnapPointWC = ViewManCtoWC(vP1);
							sdata.SnapObject  = obj;
							vertices.Add (sdata);
						}
					}

					if (snapSettings.SnapLines)
					{
						//snap orthogonal to a line
						if (obj.SnapToLine(this, snapInfo.Point2D, ln, vP1, radius))
						{
							pntFound = true;
							SnapData sdata = new SnapData(snapInfo.Point2D.GetDistanceTo(vP1),vP1,SnapData.SnapType.Line);
							sdata.SnapLine    = new Line2(ln);
							sdata.SnapPointWC = ViewManCtoWC(vP1);
							sdata.SnapObject  = obj;
							lines.Add (sdata);
						}
					}
				}

				if (pntFound)
				{
					//Calculate intesections of lines
					if (lines.Count>1 && snapSettings.SnapLineEndpoints)
					{
						bool foundPntIntersection = false;
						Vector2 smallestDistSnapPoint = new Vector2();
						Vector2 smallestDistLineIntersectSnapPoint = new Vector2();
						double minDistance = 1e99;

						foreach (SnapData sdInner in lines)
						{
							Line2 line1 = sdInner.SnapLine;

							if (line1 == null) continue;

							foreach (SnapData sdOuter in lines)
							{
								Line2 line2 = sdOuter.SnapLine;
								if (line2 == null) continue;
								if (line2 == line1) continue;

									Line2.IntersectLineResult result2 = line1.IntersectLine(line2, smallestDistSnapPoint);

								if (result2 == Line2.IntersectLineResult.None) continue;

									// Intersections outside one of the segments are accepted only
									// where that segment belongs to an infinite helper line.
									// Crossings that fall exactly on an endpoint of a finite line
									// are skipped, since the vertex snap already covers them.
									if (result2 == Line2.IntersectLineResult.Outside && !(sdInner.SnapObject is V2DLine && sdInner.SnapObject.Infinite && sdOuter.SnapObject is V2DLine && sdOuter.SnapObject.Infinite)) continue;
								if (result2 == Line2.IntersectLineResult.InsideObject && !(sdOuter.SnapObject is V2DLine && sdOuter.SnapObject.Infinite)) continue;
								if (result2 == Line2.IntersectLineResult.InsideSubject && !(sdInner.SnapObject is V2DLine && sdInner.SnapObject.Infinite)) continue;
								if (sdInner.SnapObject is V2DLine && !sdInner.SnapObject.Infinite && (smallestDistSnapPoint.NearEqual(sdInner.SnapLine.p1) || smallestDistSnapPoint.NearEqual(sdInner.SnapLine.p2))) continue;
								if (sdOuter.SnapObject is V2DLine && !sdOuter.SnapObject.Infinite && (smallestDistSnapPoint.NearEqual(sdOuter.SnapLine.p1) || smallestDistSnapPoint.NearEqual(sdOuter.SnapLine.p2))) continue;

								double distance = snapInfo.Point2D.GetDistanceTo(smallestDistSnapPoint);
								if (distance > radius) continue;

								foundPntIntersection = true;
								if (distance < minDistance)
								{
									minDistance = distance;
									smallestDistLineIntersectSnapPoint.CopyValuesFrom(smallestDistSnapPoint);
								}
							}
						}
						if (foundPntIntersection)
						{
							SnapData sdata = new SnapData(minDistance, smallestDistLineIntersectSnapPoint, SnapData.SnapType.Intersection);
							sdata.SnapPointWC = ViewManCtoWC(smallestDistLineIntersectSnapPoint);
							intersection.Add (sdata);
						}
					}

					lines.Sort();
					vertices.Sort();
					intersection.Sort();

					// merge the results
					if (vertices.Count>0  && intersection.Count>0)
					{
						// Die gefundenen Ergebnisse werden nach der Distanz aufgelistet. 
						if (vertices[0].Distance>intersection[0].Distance)
						{
							snapInfo.Add(intersection[0]);
						}
						else
						{
							snapInfo.Add(vertices[0]);
						}
						result = true;
					}
					if (vertices.Count>0)
					{
						snapInfo.Add(vertices[0]);
						result = true;
					}
					if (intersection.Count>0)
					{
						snapInfo.Add(intersection[0]);
						result = true;
					}
					if (lines.Count>0)
					{
						snapInfo.Add(lines[0]);
						result = true;
					}
				}
			}

			// snap to radial grid

			if ((snapSettings.RadialGridEnabled && (Control.ModifierKeys & Keys.Control) != Keys.Control) || 
				(!snapSettings.RadialGridEnabled && (Control.ModifierKeys & Keys.Control) == Keys.Control))
			{
				Tool actTool = ToolStack.Peek();
				if (actTool != null)
				{
					if (actTool.LastTransferPoint != null)
					{
						Vector3 startPoint = ViewMan2D.WCtoViewManC(actTool.LastTransferPoint);
						Matrix4 radMatrix = new Matrix4();
						radMatrix.InitTranslated(
							startPoint.x, 
							startPoint.y, 
							startPoint.z);

						V2DGridRadial grid = new V2DGridRadial(Application.RadialGrid);
						grid.Transform(radMatrix);

						Vector2 pointOnLn = WCtoViewManC(point);
						if (snapSettings.RadialProjectPoint)
						{
							if (snapInfo.Count > 0)
							{
								pointOnLn = snapInfo[0].SnapPoint;
								double snapDistance = snapInfo[0].Distance;
							}
						}
						Vector2 projectedPoint;
						Line2 projectedLine;
						double distanceToProjLine;			
						grid.SnapToClosestLine(this, pointOnLn, out projectedPoint, out projectedLine, out distanceToProjLine);
						if (projectedPoint != null)
						{
							if (projectedLine != null)
							{
								result = true;
								if (snapInfo.Count > 0)
								{
									if (!snapSettings.RadialProjectPoint)
										if (snapInfo[0].Distance < distanceToProjLine) return result;

									SnapData sdata = new SnapData(distanceToProjLine,projectedPoint, SnapData.SnapType.Line);
									sdata.SnapLine    = projectedLine;
									sdata.SnapObject  = grid;
									sdata.SnapPointWC = ViewManCtoWC(projectedPoint);
									// When the active tool has a last transfer point, a copy of
									// the application's radial grid is centred on it. The cursor
									// is then projected onto the grid's closest line. With
									// RadialProjectPoint set, the projection starts from the best
									// snap found so far rather than from the raw cursor. Without
									// it, an object snap that is closer than the grid line wins
									// and the grid result is dropped. Otherwise the grid line goes
									// in at index 0 so it becomes the preferred snap.
									snapInfo.Insert(0, sdata);
								}
								else
								{
									SnapData sdata = new SnapData(distanceToProjLine,projectedPoint, SnapData.SnapType.Line);
									sdata.SnapLine    = projectedLine;
									sdata.SnapObject  = grid;
									sdata.SnapPointWC = ViewManCtoWC(projectedPoint);
									snapInfo.Add(sdata);
								}
							}
						}
					}
				}
			}
			return result;
		}
		#endregion
		#endregion

		#region Selection
		//------------------------------------------------
		/// <summary>Optain the objects of the current view which are located under the specified world point.</summary>
		/// <param name="point">The point in world coordinates, which should be examined.</param>
		/// <param name="selectedObjects">The Objects, which are located under the specified point.</param>
		/// <returns>true if at least one object could be selected.</returns>
		#region SelectByPoint(point, selectedObjects)
		//------------------------------------------------
		public override bool SelectByPoint(Vector3 point, SelectionList selectedObjects)
		//------------------------------------------------
		{ if (point == null)				throw new BaseArgumentNullException("point");
			if (selectedObjects == null)	throw new BaseArgumentNullException("selectedObjects");

			// The radius is measured before vP1 is overwritten with the point being tested.
			Vector2	vP1 = DCtoViewManC(new Point(0, 0));
			double radius = DCtoViewManC(new Point(Application.Settings.Snap.SnapRadius, 0)).GetDistanceTo(vP1);
			vP1 = WCtoViewManC(point);

			ViewMan2D viewMan = ViewMan2D;
			if (viewMan != null && viewMan.SelectByPoint(this, vP1, selectedObjects, radius))   return true;

			return false;
		}
		#endregion
		#endregion

		#region SelectByRect(rect, selectedObjects)
		//-------------------------------------------------------------
		/// <summary>Optain the objects of the current view which are located inside the specified rectangle.</summary>
		/// <param name="selectionRect">The rectangle in view coordinates, which should be examined.</param>
		/// <param name="selectedObjects">The Objects, which are located inside the specified rectangle.</param>
		/// <returns>true if at least one object could be selected.</returns>
		//-------------------------------------------------------------
		public override bool SelectByRect(BBox2 selectionRect, SelectionList selectedObjects)
		//-------------------------------------------------------------
		{ if (selectionRect == null)	throw new BaseArgumentNullException("selectionRect");
			if (selectedObjects == null)	throw new BaseArgumentNullException("selectedObjects");

			ViewMan2D viewMan = ViewMan2D;
			if (viewMan != null) return viewMan.SelectByRect(this, selectionRect, selectedObjects);
			return false;
		}
        #endregion 

		#region ObjectsUnderCursor(point, args)
		//--------------------------------------------------------
		/// <summary>Returns the objects at the specified point which match the object detection mask.</summary>
		/// <param name="point">The point on the screen for checking the shown objects.</param>
		/// <param name="args">The object detection mask for deciding which object types are valid.</param>
		/// <returns>A list with the found objects, null if no object was not found.</returns>
		//--------------------------------------------------------
		public override BaseObjectCollList ObjectsUnderCursor(Point point, ObjectDetectionArgs args)
		//--------------------------------------------------------
		{ ViewMan2D viewMan = ViewMan2D;
			if (viewMan != null)  return viewMan.ObjectsUnderCursor(this, point, args);
			return null;
		}

		//--------------------------------------------------------
		/// <summary>Returns the objects at the specified point which match the object detection mask.</summary>
		/// <param name="point">The point in world coordinates for checking the shown objects.</param>
		/// <param name="args">The object detection mask for deciding which object types are valid.</param>
		/// <returns>A list with the found objects, null if no object was not found.</returns>
		//--------------------------------------------------------
		public override BaseObjectCollList ObjectsUnderCursor(Vector3 point, ObjectDetectionArgs args)
		//--------------------------------------------------------
		{ ViewMan2D viewMan = ViewMan2D;
			if (viewMan != null)  return viewMan.ObjectsUnderCursor(this, point, args);
			return null;
		}
        #endregion 

		#region ObjectUnderCursor(point)
		//--------------------------------------------------------
		/// <summary>Returns the first object at the specified point which matches the object detection mask.</summary>
		/// <param name="point">The point on the screen for checking the shown objects.</param>
		/// <param name="args">The object detection mask for deciding which object types are valid.</param>
		/// <returns>The first matching object, null if no object was not found.</returns>
		//--------------------------------------------------------
		public override IBaseObject ObjectUnderCursor(Point point, ObjectDetectionArgs args)
		//--------------------------------------------------------
		{ 
			ViewMan2D viewManager = viewMan as ViewMan2D;
			if (viewManager != null) 
			{
				IBaseObject obj = viewManager.ObjectUnderCursor(this, point, args);
				if(obj != null && args != null) args.HitPosition.CopyValuesFrom(DCtoWC(point));
				return obj;
			}
			return null;
		}

		//--------------------------------------------------------
		/// <summary>Returns the frist object at the specified point which matches the object detection mask.</summary>
		/// <param name="point">The point in world coordinates for checking the shown objects.</param>
		/// <param name="args">The object detection mask for deciding which object types are valid.</param>
		/// <returns>The first matching object, null if no object was not found.</returns>
		//--------------------------------------------------------
		public override IBaseObject ObjectUnderCursor(Vector3 point, ObjectDetectionArgs args)
		//--------------------------------------------------------
		{ 
			ViewMan2D viewManager = viewMan as ViewMan2D;
			if (viewManager != null) 
			{
				IBaseObject obj = viewManager.ObjectUnderCursor(this, point, args);
				if(obj != null && args != null) args.HitPosition.CopyValuesFrom(point);
				return obj;
			}
			return null;
		}
		#endregion
		
		#region MaterialUnderCursor(point, texTrans)
		//------------------------------------------------
		/// <summary>Returns the world object and the material under the cursor</summary>
		//------------------------------------------------
		public override Brivelin.MeltaBex.Public.IMaterial MaterialUnderCursor(Point point, ref Transform3D texTrans) 
		//------------------------------------------------
		{return null;}
		#endregion 

		#region ObjectsIntersectedByLine(line, filterType)
		//------------------------------------------------
		/// <summary>Return the objects which are intersected by a given line.</summary>
		/// <param name="line">The line to select the objects from.</param>
		/// <param name="filterType">A object type filter for the result.</param>
		//------------------------------------------------
		public override BaseObjectCollList ObjectsIntersectedByLine(Line3 line, Type filterType)
		//------------------------------------------------
		{ if (line == null) throw new BaseArgumentNullException("line");

			ViewMan2D viewManager = viewMan as ViewMan2D;
			if (viewManager != null) return viewManager.ObjectsIntersectedByLine(this, line, filterType);

			return null;
		}
		#endregion

		#region GetViewRay(...)
		//------------------------------------------------
		/// <summary>Construct a view ray which can be used for mesh selection.</summary>
		/// <param name="pixPoint">The pixel point where the ray should go thru.</param>
		/// <returns>The view ray.</returns>
		//------------------------------------------------
		public override Ray GetViewRay(Point pixPoint)
		//------------------------------------------------
		{
			Vector3 wcPoint = DCtoWC(pixPoint);
			return GetViewRay(wcPoint);
		}

		//------------------------------------------------
		/// <summary>Construct a view ray which can be used for mesh selection.</summary>
		/// <param name="worldPoint">The world point where the ray should go thru.</param>
		/// <returns>The view ray.</returns>
		//------------------------------------------------
		public override Ray GetViewRay(Vector3 worldPoint)
		//------------------------------------------------
		{
			Vector3 rayBase;
			Vector3 rayNormal;
			ViewMan2D viewManager = viewMan as ViewMan2D;
			if (viewManager != null)
			{
				if(viewManager is ViewManTopView)
				{
					// In a top view the ray starts 1000 units behind the point and points against
					// the plane normal. In other views it starts at the point itself.
					rayNormal = -viewManager.ViewPlane.Normal;        
					rayBase = worldPoint - rayNormal * 1000;
				}
				else
				{
					rayNormal = viewManager.ViewPlane.Normal;        
					rayBase = worldPoint;
				}
			}
			else
			{
				rayNormal = new Vector3(0,0,-1);        
				rayBase = worldPoint - rayNormal * 1000;
			}

			return new Ray(rayBase, rayNormal );                 
		}
		#endregion

		#region GetAnchorPointIndex
		//------------------------------------------------
		/// <summary>Retrieves the index of an anchor point at a given baseObject and position.</summary>
		/// <param name="baseObject">The object to examine.</param>
		/// <param name="point">The position in world coordinates to detect anchor points.</param>
		/// <returns>Returns an index ob anchor point which was hit. If no was was hit -1 will be returned.</returns>
		//------------------------------------------------
		public override int GetAnchorPointIndex(BaseObject baseObject, Vector3 point)
		//------------------------------------------------
		{ 
			if (baseObject == null) throw new BaseArgumentNullException("baseObject");
			if (point == null) throw new BaseArgumentNullException("point");

			ViewMan2D viewManager = viewMan as ViewMan2D;
			if (viewManager != null) 
			{
				int index = viewManager.GetAnchorPointIndex(this, baseObject, point);
				return index;
			}
			return -1;
		}
		#endregion 

		#region GetMeasureIntersectionPoints(baseObject, ml, iPoints)
		//------------------------------------------------
		/// <summary>Gets intersection points of an object with a given line which could be used for measure in a view.</summary>
		/// <param name="baseObject">The object to be intersected.</param>
		/// <param name="ml">The line to measure with.</param>
		/// <param name="iPoints">A list which will receive the intersection points</param>
		/// <returns>True if any intersecion points could be found, otherwise false.</returns>
		//------------------------------------------------
		public override bool GetMeasureIntersectionPoints(BaseObject baseObject, Brivelin.CyMath.Geo3D.Line3 ml, Vector3List iPoints)
		//------------------------------------------------
		{
			if (baseObject == null) throw new BaseArgumentNullException("baseObject");
			if (ml == null) throw new BaseArgumentNullException("ml");
			if (iPoints == null) throw new BaseArgumentNullException("iPoints");

			ViewMan2D viewManager = viewMan as ViewMan2D;
			return viewManager != null && viewManager.GetMeasureIntersectionPoints(baseObject, ml, iPoints);
		}
		#endregion 

		//-------------------
		/// <summary>Zooms the view by the given factor.</summary>
		/// <param name="factor">The factor used for zooming the view</param>
		/// <param name="immediateUpdate">if immediateUpdate is false the repaint has delay - makes the updating faster</param>
		#region ZoomFactor(factor, immediateUpdate)
		//-------------------
		public override void ZoomFactor(double factor, bool immediateUpdate)
		//-------------------
		{
			UpdateView(ViewUpdateReason.ClearCursor, this);
			bool viewFormUpdate = coordTrans.ZoomFactor(factor, viewForm.ClientRectangle);
            viewForm.Invalidate(true);
            if(immediateUpdate) viewForm.Update();
			UpdateView(ViewUpdateReason.ReplaceCursor, this);
		}
		#endregion 

		//------------------------------
		/// <summary>Zooms the display.</summary>
		/// <param name="zoomBox">The clipping rectangle.</param>
		#region ZoomRect(zoomBox)
		//------------------------------
		public override void ZoomRect(BBox2 zoomBox)
		//------------------------------
		{
			if(view == null || viewForm == null) return;

			//Maximaler Zoom bezogen auf den sichtbaren Bereich (das bildschirmfüllende Rechteck)
			//Eckpunkte des sichtbaren Bereiches
			Point max = new Point(viewForm.ClientRectangle.Left, viewForm.ClientRectangle.Top);
			Point min = new Point(viewForm.ClientRectangle.Right, viewForm.ClientRectangle.Bottom);

			Vector2 maxVM = coordTrans.DCtoViewManC(max);
			Vector2 minVM = coordTrans.DCtoViewManC(min);
			// delX ends up as the visible model height and delY as the visible model width. The
			// zoom factor is limited by whichever side of zoomBox fills the view first.
			double delX = maxVM.y - minVM.y;
			double delY = minVM.x - maxVM.x;
			//max zoom auf den sichtbaren Bereich  = min(delX/zoomBox.Width, delY/zoomBox.Height)
			double maxZoom = 1;
			double visAR = delX/delY;
			double boxAR = zoomBox.Height/zoomBox.Width;
			if (visAR < boxAR)  //Hoehe von zoomBox größer als die des Fensters
			{
				maxZoom = delX / zoomBox.Height;
			}
			else //ansonsten
			{
				maxZoom = delY / zoomBox.Width;
			}


			// The zoom is not updated on screen yet. The pan that follows moves the box centre
			// onto the client centre, and a single Update then shows the result.
			ZoomFactor(maxZoom, false); //Zoomen, aber nicht updaten            

			//Mitte der alten clipBox in Pixelkoordinaten 
			Point boxCenter = coordTrans.ViewManCtoDC(zoomBox.GetCenter());
			int cx = (viewForm.ClientRectangle.Right - viewForm.ClientRectangle.Left)/2;
			int cy = (viewForm.ClientRectangle.Bottom - viewForm.ClientRectangle.Top)/2;
			Point clientMid = new Point(cx, cy);
			PanStepX((boxCenter.X - clientMid.X), false);
			PanStepY((boxCenter.Y - clientMid.Y), false);

			viewForm.Update();
		}
		#endregion 

		//-------------
		/// <summary>Zoom display with factor in relation to a point.</summary>
		/// <param name="p">point in world coordinates</param>
		/// <param name="factor">zoom factor</param>
		#region ZoomPoint(p, factor)
		//-------------
		public override void ZoomFactorAtCursorPos(Vector3 p, double factor)
		//-------------
		{
			//Position des Cursors
			UpdateView(ViewUpdateReason.ClearCursor, this);
			// After zooming about the view centre, the view is panned by the pixel offset between
			// the zoomed position of p and the current mouse position, so the point under the
			// cursor stays under it.
			bool viewFormUpdate = coordTrans.ZoomFactor(factor, viewForm.ClientRectangle);
			Point mousePositionPixelsAfterZoom = WCtoDC(p);
			//Den entstanden Abstand zwischen Point und alter Position wieder aufheben
			PanStepXY(mousePositionPixelsAfterZoom.X - currentMousePos.X, mousePositionPixelsAfterZoom.Y - currentMousePos.Y);
			viewForm.Invalidate(true);
            viewForm.Update();
            UpdateView(ViewUpdateReason.ReplaceCursor, this);
		}
		#endregion 

		//-------------------
		/// <summary>"Zooms to see whole  current clipping area in the viewport".</summary>
		#region ShowAll()
		//-------------------
		public override void ShowAll()
		//-------------------
		{
			BBox2 box = GetOverallRect();
			if (box.IsEmpty) 
			{
				//no objects
				return;
			}

			// The box grows by 0.5 percent on each side so that the outermost lines are not
			// clipped at the window edge. Example: a width of 200 adds 1 unit left and right.
			double deltaX = box.Width  / 200;
			double deltaY = box.Height / 200;
			box.min.x -= deltaX;
			box.min.y -= deltaY;
			box.max.x += deltaX;
			box.max.y += deltaY;
			ZoomRect(box);

		}
		#endregion 

		//------------------------
		/// <summary>Gets the overall rect of all objects clipped by the viewport</summary>
		/// <returns>The reference to the overall rect.</returns>
		#region GetOverAllRect()
		//------------------------
		public virtual BBox2 GetOverallRect()
		//------------------------
		{
			BBox2		retval = new BBox2();
			ViewMan2D	viewManager = viewMan as ViewMan2D;
			if (viewManager == null) return retval;

			foreach (BaseObjectV2DObjectListPair pair in viewManager.ObjectV2DDictionary)
			{
				foreach (V2DObject v2dObj in pair.Value)
				{
					// Infinite helper lines and support objects are left out, otherwise the
					// overall rect would be unbounded or would include tool aids.
					if (v2dObj.Infinite) continue;						//Hilfslinie
					if (v2dObj.SupportObject) continue;					//HilfswerkzeugObjekt

					BBox2 objRect = v2dObj.GetDrawingRect(viewManager, this);
					if(objRect.min.x < retval.min.x) retval.min.x = objRect.min.x;		//Macht nur Sinn nachdem "hilfsgrenze" rausgeschmissen wird.
					if(objRect.min.y < retval.min.y) retval.min.y = objRect.min.y;		//Macht nur Sinn nachdem "hilfsgrenze" rausgeschmissen wird.
					if(objRect.max.x > retval.max.x) retval.max.x = objRect.max.x;		//Macht nur Sinn nachdem "hilfsgrenze" rausgeschmissen wird.
					if(objRect.max.y > retval.max.y) retval.max.y = objRect.max.y;		//Macht nur Sinn nachdem "hilfsgrenze" rausgeschmissen wird.
				}
			}

			return retval;
		}
		#endregion 

		//--------------------------
		/// <summary>Pans the display in the X direction.</summary>
		/// <param name="panStep">The pan step value.</param>
		#region PanStepX(panStep)
		//--------------------------
		public override void PanStepX(int panStep, bool immediateUpdate)
		//--------------------------
		{			
			coordTrans.PanStepX(panStep);

			// The back buffer is copied first because drawing a bitmap onto itself would read
			// pixels that have already been overwritten. A positive step moves the content left.
			// Example: a step of 10 on an 800 px buffer copies columns 10..799 to 0..789, and only
			// the strip 790..799 is invalidated for redrawing.
			Bitmap oldbitmap = new Bitmap(backBuffer);
			if(panStep>0)
			{
				Rectangle copyRect = new Rectangle(panStep, 0, oldbitmap.Width - panStep, oldbitmap.Height);
				backGraphics.DrawImage(oldbitmap, 0, 0, copyRect, GraphicsUnit.Pixel);
			}
			else
			{
				Rectangle destRect = new Rectangle(0, 0, oldbitmap.Width + panStep, oldbitmap.Height);
				backGraphics.DrawImage(oldbitmap, -panStep, 0, destRect, GraphicsUnit.Pixel);
			}
			oldbitmap.Dispose();
			oldbitmap = null;
			Repaint(null);

			//Visible area has moved.
			Point b = backGraphics.RenderingOrigin;
			b.X -= panStep;
			backGraphics.RenderingOrigin = b;

			//Determine clip rect of areas which need to be painted.
			Rectangle invalidationRect;
			if(panStep < 0)
				invalidationRect = new Rectangle(0, 0, System.Math.Abs(panStep), viewForm.ClientRectangle.Height);
			else 
				invalidationRect = new Rectangle(viewForm.ClientRectangle.Width - panStep, 0, panStep, viewForm.ClientRectangle.Height);

			viewForm.Invalidate(invalidationRect);

			if (immediateUpdate)
			{
				viewForm.Update();
			}

			//Restore cursor to new state.
			IsCursorCleared = true;
			UpdateView(ViewUpdateReason.ReplaceCursor, this);
		}
		#endregion

		//--------------------------
		/// <summary>Pans the display in the Y direction.</summary>
		/// <param name="panStep">The pan step value.</param>
		#region PanStepY(panStep)
		//--------------------------
		public override void PanStepY(int panStep, bool immediateUpdate)
		//--------------------------
		{
			coordTrans.PanStepY(panStep);

			Bitmap oldbitmap = new Bitmap(backBuffer);
			if(panStep > 0)
			{
				Rectangle copyRect = new Rectangle(0, panStep, oldbitmap.Width, oldbitmap.Height - panStep);
				backGraphics.DrawImage(oldbitmap, 0, 0, copyRect, GraphicsUnit.Pixel);
			}
			else
			{
				Rectangle destRect = new Rectangle(0, 0, oldbitmap.Width, oldbitmap.Height + panStep);
				backGraphics.DrawImage(oldbitmap, 0, -panStep, destRect, GraphicsUnit.Pixel);
			}
			oldbitmap.Dispose();
			oldbitmap = null;
			Repaint(null);

			IsCursorCleared = true;

			//Visible area has moved.
			Point b = backGraphics.RenderingOrigin;
			b.Y = b.Y - panStep;
			backGraphics.RenderingOrigin = b;

			//determine clip rect for areas which need to be painted.
			Rectangle invalidationRect;
			if(panStep < 0)
				invalidationRect = new Rectangle(0, 0, viewForm.ClientRectangle.Width, System.Math.Abs(panStep));
			else
				invalidationRect = new Rectangle(0, viewForm.ClientRectangle.Height - panStep, viewForm.ClientRectangle.Width, panStep);

			viewForm.Invalidate(invalidationRect);
			if(immediateUpdate)
			{
				viewForm.Update();
			}

			//Restore cursor to new state.
			IsCursorCleared = true;
			UpdateView(ViewUpdateReason.ReplaceCursor, this); 
		}
		#endregion

		//--------------------------
		/// <summary>Pans the display in the X and Y directions.</summary>
		/// <param name="PanStepX">The pan step value in X direction.</param>
		/// <param name="PanStepY">The pan step value in Y direction.</param>
		#region PanStepXY(PanStepX, PanStepY)
		//--------------------------
		public override void PanStepXY(int PanStepX, int PanStepY)
		//--------------------------
		{
			//move in x direction
			coordTrans.PanStepX(PanStepX);
			using (Bitmap bitmap = new Bitmap(backBuffer))
			{
				if(PanStepX > 0)
				{
					Rectangle copyRect = new Rectangle(PanStepX, 0, bitmap.Width - PanStepX, bitmap.Height);
					backGraphics.DrawImage(bitmap, 0, 0, copyRect, GraphicsUnit.Pixel);
				}
				else
				{
					Rectangle destRect = new Rectangle(0, 0, bitmap.Width + PanStepX, bitmap.Height);
					backGraphics.DrawImage(bitmap, -PanStepX, 0, destRect, GraphicsUnit.Pixel);
				}
			}

			//Visible area has moved.
			Point b = backGraphics.RenderingOrigin;
			b.X = b.X - PanStepX;
			backGraphics.RenderingOrigin = b;

			//determine clip rect for areas which need to be painted.
			Rectangle invalidationRectX;
			if(PanStepX < 0)
				invalidationRectX = new Rectangle(0, 0, System.Math.Abs(PanStepX), viewForm.ClientRectangle.Height);
			else
				invalidationRectX = new Rectangle(viewForm.ClientRectangle.Width - PanStepX, 0, PanStepX, viewForm.ClientRectangle.Height);

		
			//move in y direction
			coordTrans.PanStepY(PanStepY);
			using (Bitmap bitmap = new Bitmap(backBuffer))
			{
				if(PanStepY > 0)
				{
					Rectangle copyRect = new Rectangle(0, PanStepY, bitmap.Width, bitmap.Height - PanStepY);
					backGraphics.DrawImage(bitmap, 0, 0, copyRect, GraphicsUnit.Pixel);
				}
				else
				{
					Rectangle destRect = new Rectangle(0, 0, bitmap.Width, bitmap.Height + PanStepY);
					backGraphics.DrawImage(bitmap, 0, -PanStepY, destRect, GraphicsUnit.Pixel);
				}
			}

			//Visible area has moved.
			b = backGraphics.RenderingOrigin;
			b.Y -= PanStepY;
			backGraphics.RenderingOrigin = b;

			//determine clip rect for areas which need to be painted.
			Rectangle invalidationRectY;
			if(PanStepY < 0)
				invalidationRectY = new Rectangle(0, 0, viewForm.ClientRectangle.Width, System.Math.Abs(PanStepY));
			else
				invalidationRectY = new Rectangle(0, viewForm.ClientRectangle.Height - PanStepY, viewForm.ClientRectangle.Width, PanStepY);

			IsCursorCleared = true;
		}
		#endregion

		
		#region GetImage(width, height)
		//------------------------------------------------
		/// <summary>Creates a picture of a fixed specified size.</summary>
		/// <param name="width">Width of the output picture</param>
		/// <param name="height">Height of the output picture</param>
		/// <returns>An image with given size, which contains the current view.</returns>
		//------------------------------------------------
		public override System.Drawing.Image GetImage(int width, int height)
		//------------------------------------------------
		{
			Rectangle clientArea = new Rectangle(viewForm.ClientRectangle.Location, viewForm.ClientRectangle.Size);

			// The client area is cropped and centred to the requested aspect ratio before the
			// thumbnail is made, so the image is not stretched. Example: 800 x 600 for 100 x 100
			// becomes a 600 x 600 area starting at X 100.
			double aspectRatio1 = (double)clientArea.Width/(double)clientArea.Height;
			double aspectRatio2 = (double)width/(double)height;

			if(!Util.NearEqual(aspectRatio1, aspectRatio2))
			{
				if(aspectRatio1 > aspectRatio2)
				{
					int old = clientArea.Width;
					clientArea.Width =  (int)(clientArea.Width * aspectRatio2/aspectRatio1);
					clientArea.X += (int)((old - clientArea.Width)*0.5);
				}
				else
				{
					int old = clientArea.Height;
					clientArea.Height = (int)(clientArea.Height * aspectRatio1/aspectRatio2);
					clientArea.Y += (int)((old - clientArea.Height)*0.5);
				}
			}
			Image bitmap = new Bitmap(clientArea.Width, clientArea.Height);

			Graphics graphics = Graphics.FromImage(bitmap);
			graphics.Clear(Color.White);
			OnPaint(this, new PaintEventArgs(graphics, clientArea));
			graphics.Flush();
			graphics.Dispose();

			Image img = bitmap.GetThumbnailImage(width, height, new Image.GetThumbnailImageAbort(this.ImageThumbNailCallBack), IntPtr.Zero);
			bitmap.Dispose();
			return img;
		}
		#endregion 

		//--------------------
		/// <summary>Loads a geometric 2D object and puts it on the document as a symbol object.</summary>
		/// <param name="fileName">The name of the file to load.</param>
		/// <param name="fileType">The type of this file.</param>
		/// <param name="keyState">The state of the modifiers.</param>
		#region StartInsertionTool(fileName, fileType, keyState)
		//--------------------
		public override void StartInsertionTool(string fileName, CyFileType fileType, int keyState)
		//--------------------
		{
			if(fileType == CyFileType.Graphics2D)
			{
				BSymbol newBSymbol = null;
				try
				{
					V2DObjectList v2dObjectList = null;
					IGraphics2DLoader worker = IOManager.IORegistry[CyFileType.Graphics2D].FindLoaderByExtension(fileName) as IGraphics2DLoader;
					if (worker != null)
					{
						v2dObjectList = worker.Load(fileName);
					}
					if(v2dObjectList != null)
					{
						newBSymbol = new BSymbol(ViewMan.ViewManDoc, (V2DObjectCollList)v2dObjectList,fileName);
						Tool tool = new ToolPlaceSymbol(newBSymbol, view.Document, view.ActiveFoil, ResourceHelper.GetString("ViewMap2D.PlaceVisSymbol"), Tool.ExclusiveMode.Exclusive);
						ToolStack.Push(tool, true);
					}
				}
				catch (SystemException exception)
				{
					Logging.Log(this, "ViewMap2D.ErrorDuringImport", exception.Message, LoggingType.Error);
				}

				if(newBSymbol == null) return;
				viewMan.UpdateAllViews(ViewUpdateReason.InvalidateView, this);

                bool hasFocus = viewForm.Focus();
			}
			else
			{
				base.StartInsertionTool(fileName, fileType, keyState);
			}
		}
		#endregion

		#region GDIPlusMatrix (Property)
		//------------------------
		/// <summary>Gets the transformation matrix.</summary>
		#region GDIPlusMatrix
		//------------------------
		public virtual Matrix GDIPlusMatrix
		{
			get
			{
				// This is the same mapping as ViewManCtoDC, offset first and then scale, but
				// without rounding to whole pixels.
				Matrix retval = new Matrix(1, 0, 0, 1, (float)coordTrans.OffsetX, (float)coordTrans.OffsetY);
				retval.Scale((float)coordTrans.ScaleX, (float)coordTrans.ScaleY);
				return retval;
			}
		}
		#endregion 
		#endregion 

		#region ClipBox (Property)
		//---------------------------
		/// <summary>Gets the clipping rectangle.</summary>
		//---------------------------
		public virtual BBox2 ClipBox
		//---------------------------
		{
			get {return _clipBox;}
		}
		#endregion 

		
		//---------------------------------
		// Properties
		//---------------------------------

		#region ViewMan2D (Property)
		//---------------------------------
		/// <summary>Gets the V2D view manager.</summary>
		//---------------------------------
		public ViewMan2D ViewMan2D
		//---------------------------------
		{
			get {return viewMan as ViewMan2D;}
		}
		#endregion 

		#region withCheckPale (Property)
		//---------------------------------
		/// <summary>Enable or disable pale/light gray object display.</summary>
		/// <remarks>Set WithCheckPale true if pales shell be shown by this ViewMap2D; set false if ViewMap2D shell NOT bes drawn with pales.</remarks>
		#region WithCheckPale
		//---------------------------------
		public bool WithCheckPale
		//---------------------------------
		{
			get {return withCheckPale;}
			set {withCheckPale = value;}
		}
		#endregion 
		#endregion 

		#region ZoomThresholdPermissive
		//------------------------------------------------
		/// <summary>Gets or sets the zoom threshold permissive property.</summary>
		/// <remarks>If set, the zoom factors may be very small.</remarks>
		//------------------------------------------------
		public bool ZoomThresholdPermissive
		//------------------------------------------------
		{
			get
			{
				return coordTrans.ZoomThresholdPermissive;
			}
			set
			{
				coordTrans.ZoomThresholdPermissive = value;
			}
		}
		#endregion 

		#region LineStyleTable (Property)
		//---------------------------------
		/// <summary>Return the table of DIN line styles.</summary>
		//---------------------------------
		public DINLineStyleTable LineStyleTable
		//---------------------------------
		{
			get{return _lineStyleTable;}
		}
		#endregion 

		//-----------------------------------------
		// internal Properties
		//-----------------------------------------
		#region ViewControlX (Property)
		//---------------------------------
		/// <summary>Gets a windows forms control.</summary>
		/// <remarks>Get if available the ViewControlX; if not it returns the standard form control.</remarks>
		#region ViewControlX
		//---------------------------------
		internal Control ViewControlX
		//---------------------------------
		{
			get
			{
				Brivelin.CyCore.V2D.View2DControl.TempView tempView = view as Brivelin.CyCore.V2D.View2DControl.TempView;
				if(tempView != null) return tempView.Ctrl;
				return view as System.Windows.Forms.Control;
			}
		}
		#endregion 
		#endregion 

		#region Methods/Properties Added for Report Generation

		//-------------------------
		/// <summary>Gets or sets the coordinate transition.</summary>
		#region CoordinateTransformation
		//-------------------------
		public CoordTrans CoordinateTransformation
		//-------------------------
		{
			get{return coordTrans;}
		}
		#endregion

		#region InitViewMap (coordTrans)
		//-------------------------
		/// <summary>Initilize the ViewMap.</summary>
		/// <param name="coordTrans">The coordinate transformation to use.</param>
		#region InitViewMap
		//-------------------------
		public void InitViewMap(CoordTrans coordTrans)
		//-------------------------
		{
			this.coordTrans = coordTrans;
			
		}
		#endregion 
		#endregion
		#endregion


		//------------------------------------------------
		/// <summary>Initialize the view of 2D.</summary>
		/// <param name="wcMin">The maximum world point.</param>
		/// <param name="wcMax">The minimum world point.</param>
		//------------------------------------------------
		#region InitViewMap(wcMin, wcMax)
		//------------------------------------------------
		public override void InitViewMap(Vector3 wcMin, Vector3 wcMax)
		//------------------------------------------------
		{ 
			Rectangle controlRect = viewForm.ClientRectangle;
			Vector3 ocMin = ViewMan2D.WCtoViewManC(wcMin);
			Vector3 ocMax = ViewMan2D.WCtoViewManC(wcMax);
            if (viewMan is ViewManSection)
            {
                // A section view given a flat range of zero height would have no vertical extent.
                // It is replaced by a square range that starts at the working plane height.
                if (Util.Abs(ocMax.y - ocMin.y) < 0.00001)
                {
                    double deltaX = Util.Abs(ocMax.x - ocMin.x);
                    double zPos = WorkingPlane.PlanePoint.z;
                    ocMin.y = zPos;
                    ocMax.y = zPos + deltaX;
                }
            }
			coordTrans.Construct(controlRect, ocMin, ocMax);
		}
		#endregion


		#region ViewPortViewManC(min, max)
		//------------------------------------------------
		/// <summary>Retrieves the visible viewmanager coordinates depending on the current viewport.</summary>
		/// <param name="min">Receives the lower left corner.</param>
		/// <param name="max">Receives the upper right corner.</param>
		//------------------------------------------------
		public virtual void ViewPortViewManC(out Vector2 min, out Vector2 max)
		//------------------------------------------------
		{
			Rectangle controlRect = viewForm.ClientRectangle;
			min = DCtoViewManC(new Point(controlRect.Left,  controlRect.Bottom));
			max = DCtoViewManC(new Point(controlRect.Right, controlRect.Top));
		}
		#endregion 

		
		//------------------------------------------------
		/// <summary>Redraw the output buffer to the display driver control.</summary>
		//------------------------------------------------
		#region Repaint()
		//------------------------------------------------
		public virtual void Repaint(Graphics graphics)
		//------------------------------------------------
		{ 
			if(backBuffer == null) return;
			bool graphicsCreated = false;
			if(graphics == null) 
			{
				graphics = viewForm.CreateGraphics();
				graphicsCreated = true;
			}
			graphics.DrawImageUnscaled(backBuffer, 0,0);
			if (graphicsCreated) graphics.Dispose();
		}
		#endregion


		//---------------
		/// <summary>Invalidate the given rect.</summary>
		#region InvalidateRect(invalidationRect)
		//---------------
		public virtual void InvalidateRect(BBox2 invalidationRect, bool invalidateChildren, bool immediateUpdate)
		//---------------
		{
			Control viewControl = ViewControlX;

			if (viewControl != null) 
			{ 
				Point pixMin = ViewManCtoDC(invalidationRect.min);
				Point pixMax = ViewManCtoDC(invalidationRect.max);
				Point pixP1  = new Point(System.Math.Min(pixMin.X, pixMax.X),   System.Math.Min(pixMin.Y, pixMax.Y));
				Size  size   = new Size(System.Math.Abs(pixMin.X - pixMax.X), System.Math.Abs(pixMin.Y - pixMax.Y));
				
				// One pixel is added on every side so that antialiased or rounded edges are
				// repainted too.
				pixP1.X--; 
				pixP1.Y--;
				size.Width += 2; 
				size.Height += 2;

				Rectangle invalidationRect2 = new Rectangle(pixP1, size);
				viewControl.Invalidate(invalidationRect2, true);
				if(immediateUpdate) viewControl.Update();
			}
		}
		#endregion 

        //----------------------------
        /// <summary>Checks whether the object is to be shown with pale color.</summary>
        /// <param name="baseObject">The object to be checked.</param>
        /// <returns>True if the object is pale.</returns>
        #region IsPale
		//----------------------------
		public bool IsPale(BaseObject baseObject)
		//----------------------------
		{ 
			// Objects are never drawn pale on paper.
			if (Application.IsPrinting) return false;
			if (!withCheckPale) return false;
			return baseObject.IsPale(this);
		}
		#endregion 


		#region Draw
		//---------------------------
		/// <summary>Creates a pen for a line of the given length depending on the line style.</summary>
		/// <param name="graphics">Where the pen should be used.</param>
		/// <param name="lineProps">The line properties the pen is constructed from.</param>
		/// <param name="lenght">The length of the line where the pen should be used.</param>
		/// <returns>The created pen.</returns>
		//---------------------------
		private Pen CreateDINLineStyleLineProperties(Graphics graphics, LineProperties lineProps, double lenght)
		//---------------------------
		{
			// lineProps.Width is changed only temporarily for the pen and is restored before
			// returning, because the properties belong to the object and must keep the unscaled
			// width.
			double scale         = ViewMan2D.Scale;
			double actualZoom    = Util.Max(Util.Abs(coordTrans.ScaleX), Util.Abs(coordTrans.ScaleY));
			float  widthOriginal = lineProps.Width;
			Pen    pen           = null;

			if (lineProps.LineStyle == LineStyle.Solid)
			{
				pen = new Pen(lineProps.LineColor);
				if (pen != null)
				{
					if (widthOriginal > 0.01)
					{
						if (!Application.IsPrinting) lineProps.Width = DrawUtil.ComputeAktivViewScaleValue(scale, actualZoom, widthOriginal);
						pen.Width = lineProps.SetGraphicsUnitWidth(graphics);
						lineProps.Width = widthOriginal;   // RESTORE ORIGINAL WIDTH
					}
					if (!Application.Settings.Common.ShowLineWidth && !Application.IsPrinting) pen.Width = 1f;
				}
			}
			else if (lineProps.LineStyle == LineStyle.DIN_128_21)
			{
				GDILineStyle style = LineStyleTable.GetGDILineStyle(lineProps.PenStyle);
				if (style != null) pen = CreateDINLineStylePen(graphics, lineProps, lenght, scale, widthOriginal, pen, style);
			}

			// Callers always get a pen back. A fallback pen is returned when no style matched.
			if (pen == null) return new Pen(Color.AliceBlue, 1f);
			return pen;
		}
		
		//---------------------------
		/// <summary>Computes the dashed pens for DIN line styles.</summary>
		/// <param name="graphics">Where the pen should be used.</param>
		/// <param name="lineProps">The reference to the line properties where this pen shall be constructed from.</param>
		/// <param name="lenght">the length of the line where the pen should be used.</param>
		/// <param name="scale">The scale factor used for the active growp.</param>
		/// <param name="style">The reference to the GDI-Line-Style witch contains the pattern.</param>
		#region CreateDINLineStylePen
		//---------------------------
		public Pen CreateDINLineStylePen(Graphics graphics, LineProperties lineProps, double lenght, double scale, float unscaledWidth, Pen pen, GDILineStyle style)
		{
			if(style != null)
			{
				// Line length in view manager units times 1000 divided by Scale gives millimetres
				// at unit scale, so dash patterns follow paper size. Example: 0.05 at Scale 1
				// gives 50 mm.
				float lineLength = (float)lenght*1000 / (float)scale; //Line length in mm with unit scale
				float[] pattern = style.LineElement.ComputeDINLinePattern(lineLength, unscaledWidth);
				pen = V2DLine.CreateDINPen(this, graphics, lineProps, !Application.Settings.Common.ShowLineWidth, pattern);
			}
			return pen;
		}
		#endregion 

		#region CreateScaledPen(lineProps, graphics)
		//------------------------
		/// <summary>Create Pen with actual zoom scale factor.</summary>
		/// <param name="lineProps">The LineProperty.</param>
		/// <param name="graphics">The graphics.</param>
		/// <returns>The scaled pen.</returns>
		#region CreateScaledPen
		//------------------------
		public Pen CreateScaledPen(LineProperties lineProps, Graphics graphics)
		//------------------------
		{ 
			if (lineProps == null) throw new BaseArgumentNullException("lineProps");
			
			if(Application.IsPrinting) return lineProps.CreatePen(graphics);

			if(!Application.Settings.Common.ShowLineWidth) return lineProps.CreateHairlinePen();

			return CreateScaledLineProperties(lineProps, graphics);
		}
		#endregion

		//------------------------
		/// <summary>Create Pen with actual zoom scale factor.</summary>
		/// <param name="lineProps">The LineProperty.</param>
		/// <param name="graphics">The graphics.</param>
		/// <param name="v2obj">The edited v2dobject</param>
		/// <returns>An the scaled pen.</returns>
		#region CreateScaledPen(lineProps, graphics, v2obj)
		//------------------------
		public Pen CreateScaledPen(LineProperties lineProps, Graphics graphics, V2DObject v2obj)
		//------------------------
		{ 
			if (lineProps == null) throw new BaseArgumentNullException("lineProps");

			if (lineProps.LineStyle == LineStyle.DIN_128_21)
			{
				if (v2obj is V2DLine)
				{
					V2DLine v2dLine = v2obj as V2DLine;
					return CreateDINLineStyleLineProperties(graphics, lineProps, v2dLine.Line.Length);
				}
			}
			else if (lineProps.LineStyle == LineStyle.Solid)
			{
				V2DLine v2dLine = v2obj as V2DLine;
				return CreateDINLineStyleLineProperties(graphics, lineProps, v2dLine.Line.Length);
			}

			return CreateScaledPen(lineProps, graphics);
		}
		#endregion
        #endregion 
		#endregion

        #region Printing
		//------------------------
		/// <summary>Handling print drawing with  actual zoom scale factor</summary>
		/// <param name="lineProps">the LineProperty </param>
		/// <param name="graphics"> the graphics </param>
		#region CreateScaledLineProperties
		//------------------------
		private Pen CreateScaledLineProperties(LineProperties lineProps, Graphics graphics)
		//------------------------
		{ 
			try
			{
				double    scale        = ViewMan2D.Scale;									// Get actual Zoomscale
				double    actualZoom   = Util.Max(Util.Abs(coordTrans.ScaleX), Util.Abs(coordTrans.ScaleY));
				float     withOriginal = lineProps.Width;
				Pen       pen;

				// Widths of 0.01 or less are drawn as hairlines without zoom scaling.
				if(withOriginal <= 0.01) return lineProps.CreatePen(graphics);			// Force Hairline by w<=0

				lineProps.Width = DrawUtil.ComputeAktivViewScaleValue(scale, actualZoom, withOriginal);

				pen = lineProps.CreatePen(graphics);
				lineProps.Width = withOriginal;   // RESTORE ORIGINAL WIDTH

				return pen;
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return null;
			}
		}
		#endregion
		#endregion

		#region DrawAll(manager, clientRect)
		//------------------------
		/// <summary>Redraw all geometric objects in the view map.</summary>
		/// <param name="graphics">The graphics to draw in.</param>
		/// <param name="clipRect">The rectangle of the current display.</param>
		#region DrawAll
		//------------------------
		public virtual void DrawAll(Graphics graphics, Rectangle clipRect)
		//------------------------
		{
            DrawAll(graphics, clipRect, true); 
        }

        /// <summary>Redraw all geometric objects in the view map.</summary>
        /// <param name="graphics">The object manager.</param>
        /// <param name="clipRect">The rectangle of the current display.</param>
        /// <param name="intersectionTest">A geometric interscetion test should be performed</param>
        //------------------------
        public virtual void DrawAll(Graphics graphics, Rectangle clipRect, bool intersectionTest)
        //------------------------
        { 
            try
			{
				if(graphics == null) return;
				if (clipRect.IsEmpty) return;
				if (view == null) return;
				if (view.Document == null) return;
				if (view.Document.IsDisposed) return;

                // compute visible area of the viewport
                Point p   = clipRect.Location;
                // _clipBox is valid only while objects are drawing. The finally block resets it to
                // null, so ClipBox is null outside a draw.
                _clipBox  = new BBox2(DCtoViewManC(new Point(p.X, p.Y)),DCtoViewManC(new Point(p.X + clipRect.Width, p.Y + clipRect.Height)));

                // Create Object lists
                V2DObjectListCollList selectedObjects   = new V2DObjectListCollList();
				V2DObjectListCollList greyColoredObjects = new V2DObjectListCollList();
				V2DObjectListCollList cyanColoredObjects = new V2DObjectListCollList();
				V2DObjectListCollList erasObjects       = new V2DObjectListCollList();
                

                // iterate all V2DObject
                foreach (BaseObjectV2DObjectListPair pair in ((ViewMan2D)viewMan).ObjectV2DDictionary)
                {
                    BaseObject obj = pair.Key;
                    V2DObjectList v2dList = pair.Value;

                    // infinite objects are always visible
                    if (v2dList.IsInfinite)
                    {
						// Selection and highlight are not shown on paper, so while printing these
						// objects fall through to the normal or pale groups.
						if(obj.IsSelected && !Application.IsPrinting)
						{
							selectedObjects.Add(v2dList);
							continue;
						}

						if(IsPale(obj))
						{
							greyColoredObjects.Add(v2dList);
							continue;
						}
                        else if(obj.IsHighlighted && !Application.IsPrinting)
                        {
                            cyanColoredObjects.Add(v2dList);
                            continue;
                        }
                        else
                        {
                            erasObjects.Add(v2dList);
                            continue;
                        }
                    }

                    // check if object is visible
                    bool visible = true;
                    if (!Application.IsPrinting && intersectionTest)
                    {
                        V2DBoundingBox box = v2dList.GetDrawingRect(viewMan as ViewMan2D, this);
                        visible = CheckBox(clipRect, box);
                    }

                    if (visible)
                    {
						if(obj.IsSelected && !Application.IsPrinting)
						{
							selectedObjects.Add(v2dList);
							continue;
						}

						if(IsPale(obj))
						{
							greyColoredObjects.Add(v2dList);
						}
                        else if(obj.IsHighlighted && !Application.IsPrinting)
                        {
                            cyanColoredObjects.Add(v2dList);
                            continue;
                        }
						else
						{
							erasObjects.Add(v2dList);
						}
                    }
                }

                // draw all V2DObjects
				if(greyColoredObjects.Count > 0)
				{
					foreach (V2DObjectList v2dObjectList in greyColoredObjects) 
						foreach (V2DObject v2dObject in v2dObjectList) 
							v2dObject.Draw(this, graphics, V2DObjectDrawingFlags.Pale);
				}

				if(erasObjects.Count > 0)
				{
					foreach (V2DObjectList v2dObjectList in erasObjects) 
						foreach (V2DObject v2dObject in v2dObjectList) 
							v2dObject.Draw(this, graphics, V2DObjectDrawingFlags.None);
				}

				if(cyanColoredObjects.Count > 0)
				{
					foreach (V2DObjectList v2dObjectList in cyanColoredObjects) 
						foreach (V2DObject v2dObject in v2dObjectList) 
							v2dObject.Draw(this, graphics, V2DObjectDrawingFlags.Highlighted);
				}

				//draw selected objects
				if(selectedObjects.Count > 0)
				{
					foreach (V2DObjectList v2dObjectList in selectedObjects) 
						foreach (V2DObject v2dObject in v2dObjectList)
							v2dObject.DrawSelected(this, graphics); 
				}

				//empty arrays for next drawing
				greyColoredObjects.Clear();
				erasObjects.Clear();
				selectedObjects.Clear();
			}
			finally
			{
				// Always clear clipping Area after drawing is finished
				_clipBox = null;
			}
		}
		#endregion 
		#endregion

		#region CheckBox(clipRect, box)
		//------------------------
		/// <summary>Check if the box is within the current clip rectangle.</summary>
		/// <param name="clipRect">The rectangle to check.</param>
		/// <param name="box">The box to check.</param>
		/// <returns>True if the box is within the rectangle.</returns>
		#region CheckBox
		//------------------------
		internal bool CheckBox(Rectangle clipRect, V2DBoundingBox box)
		//------------------------
		{
			if(clipRect.IsEmpty) return false;

			if (box==null) return false;

			Point pixMin = ViewManCtoDC(box.min);
			Point pixMax = ViewManCtoDC(box.max);
			Point pixP1  = new Point(System.Math.Min(pixMin.X, pixMax.X),   System.Math.Min(pixMin.Y, pixMax.Y));
			Point pixP2  = new Point(System.Math.Max(pixMin.X, pixMax.X),   System.Math.Max(pixMin.Y, pixMax.Y));

			//vergrößern um 1 Pixel "rundungsbereich"
			if(pixP1.X > 0) pixP1.X = pixP1.X - 1;
			else pixP1.X = 0;
			if(pixP1.Y > 0) pixP1.Y = pixP1.Y - 1;
			else pixP1.Y = 0;

			if(pixP2.X < viewForm.Width)  pixP2.X = pixP2.X + 1; 
			else pixP2.X = viewForm.Width;
			if(pixP2.Y < viewForm.Height) pixP2.Y = pixP2.Y + 1;
			else pixP2.Y = viewForm.Height;

			if(clipRect.IntersectsWith(new Rectangle(pixP1, new System.Drawing.Size(pixP2.X - pixP1.X, pixP2.Y - pixP1.Y))))	return true;

			return false;
		}
		#endregion
		#endregion

		#region Transformation WC <=> OC
		#region DCtoViewManC(pixPoint)
		//------------------------
		/// <summary>Transform from display coordinates to object coordinates.</summary>
		/// <param name="pixPoint">The display point to transform.</param>
		/// <returns>The element in object coordinate.</returns>
		#region DCtoViewManC
		//------------------------
		public virtual Vector2 DCtoViewManC(Point pixPoint)
		//------------------------
		{ 
			return coordTrans.DCtoViewManC(pixPoint);
		}
		#endregion
		#endregion

		#region ViewManCtoDC(viewManCPoint)
		//------------------------
		/// <summary>Transform from object coordinates to display coordinates.</summary>
		/// <param name="viewManCPoint">The point in object coordinates.</param>
		/// <returns>The point in display coordinates.</returns>
		#region ViewManCtoDC
		//------------------------
		public virtual Point ViewManCtoDC(Vector2 viewManCPoint)
		//------------------------
		{ 
			return coordTrans.ViewManCtoDC(viewManCPoint);
		}
		#endregion
		#endregion
		#endregion

		#region DrawAllToImage(image)
		//------------------------
		/// <summary>Draw the whole document into an image.</summary>
		/// <param name="image">The image to draw in.</param>
		/// <returns>false if any error occurs.</returns>
		#region DrawAllToImage
		//------------------------
		public virtual bool DrawAllToImage(Image image)
		//------------------------
		{
			if (image == null)					throw new BaseArgumentNullException("image");
			if ((image.Width == 0)||(image.Height == 0))	throw new BaseInvalidOperationException("ViewMap2D::DrawAllToImage Invalid Dimensions");

			bool success = true;

			CoordTrans oldCoordTrans = coordTrans;
			try
			{
				using (Graphics g = Graphics.FromImage(image))
				{
					g.PageUnit = GraphicsUnit.Pixel;
					Rectangle clipRect = new Rectangle(0, 0, image.Width, image.Height);

					Vector2 min;
					Vector2 max;
					ViewPortViewManC(out min, out max);
					// A fresh transformation maps the current viewport onto the image. Construct
					// keeps the aspect ratio, so an image with a different aspect ratio shows
					// extra margin. The screen transformation is restored in finally.
					CoordTrans newCoordTrans = new CoordTrans(clipRect, new Vector3(min), new Vector3(max));
					coordTrans = newCoordTrans;

					//plot background
					g.FillRectangle(Brushes.White, clipRect);
					//plot visited objects
					DrawAll(g, clipRect);
				}
			}
			catch
			{
				success = false;
			}
			finally
			{
				//reset to original size
				coordTrans = oldCoordTrans;
			}
			return success;
		}
		#endregion 
		#endregion 

		#region Hooks
		//------------------------
		/// <summary>Show hooks belongs to BaseObject.</summary>
		/// <param name="hookObject">The object whose hooks are shown.</param>
		#region ShowHooks
		//------------------------
		public virtual void ShowHooks(BaseObject hookObject)
		//------------------------
		{
			try
			{
				if (hookObject == null || !(hookObject is IReshapeable)) return;

				IReshapeable reshapeObject = hookObject as IReshapeable;
				IGeo3D geometricData = reshapeObject.GeometricData;
                if (geometricData == null) return;

                Plane plane = reshapeObject.ReshapePlane;
				if (plane != null)
				{
					Plane vplane = this.ViewMan2D.ViewPlane;
					if (!vplane.Normal.NearEqual(plane.Normal))
						if (!vplane.Normal.NearEqual(plane.Normal.Inverted())) return;
				}

				try
				{
					HookInformation newHookInfo = new HookInformation(hookObject, geometricData);
					// Add throws on an object that is already registered. The empty catch lets
					// repeated calls leave the first entry in place.
					objHookInfos.Add(hookObject, newHookInfo);
				}
				catch{}
			}
			catch(Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
			}
		}
		#endregion 

		#region HideHooks
		//------------------------
		/// <summary>Hide hooks belongs to BaseObject.</summary>
		/// <param name="hookObject">The object whose hooks are hidden.</param>
		#region HideHooks
		//------------------------
		public virtual void HideHooks(BaseObject hookObject)
		//------------------------
		{
			if(hookObject != null)
			{
            }
		}
		#endregion 
		#endregion 
		#endregion 

		#region WorldCtoViewManC(wcPoint)
		//------------------------
		/// <summary>Transforms from world to view manager.</summary>
		/// <param name="wcPoint">The world point to transform.</param>
		/// <returns>Returns the transformed values in object coordinates.</returns>
		#region WorldCtoViewManC
		//------------------------
		public virtual Vector2 WorldCtoViewManC(Vector3 wcPoint)
		//------------------------
		{ 
			return WCtoViewManC(wcPoint);
		}
		#endregion 
		#endregion 

		#region ViewManCtoWorldC(viewManCPoint)
		//------------------------
		/// <summary>Transforms from view manager to world.</summary>
		/// <param name="viewManCPoint">The view point to transform.</param>
		/// <returns>Returns the transformed values in world coordinates.</returns>
		#region ViewManCtoWorldC
		//------------------------
		public virtual Vector3 ViewManCtoWorldC(Vector2 viewManCPoint)
		//------------------------
		{ 
			return ViewManCtoWC(viewManCPoint);
		}
		#endregion 
		#endregion

		#region Transformations View Coordinate (2D), World Coordinate (3D)
		/// <summary>Transforms from world to view manager.</summary>
		/// <param name="wcPoint">The world point to transform.</param>
		/// <returns>Returns the transformed values in object coordinates.</returns>
		//------------------------
		internal virtual Vector2 WCtoViewManC(Vector3 wcPoint)
		//------------------------
		{ Vector3 viewMPnt = ((ViewMan2D)viewMan).WCtoViewManC(wcPoint);
			Vector2 result = new Vector2(viewMPnt.x, viewMPnt.y);
			return result;
		}

		//------------------------
		/// <summary>Transforms from view manager to world.</summary>
		/// <param name="viewManCPoint">The view point to transform.</param>
		/// <returns>Returns the transformed values in world coordinates.</returns>
		//------------------------
		internal virtual Vector3 ViewManCtoWC(Vector2 viewManCPoint)
		//------------------------
		{ 
			Vector3 vPoint3 = new Vector3(viewManCPoint.x, viewManCPoint.y, 0);
			return ((ViewMan2D)viewMan).ViewManCtoWC(vPoint3);
		}
		#endregion 


		#region ImageThumbNailCallBack()
		//------------------------
		/// <summary>Have to set for thumnail image creation.</summary>
		/// <returns>Does not care.</returns>
		#region ImageThumbNailCallBack() 
		//------------------------
		private bool ImageThumbNailCallBack()
		//------------------------
		{
			return false;
		}
		#endregion 
		#endregion 


		#region CoordTrans
		//------------------------
		/// <summary>Transformation between display coordinates and view manager coordinates.</summary>
		//------------------------
		[Serializable]
		public struct CoordTrans : ISerializable
		{
			private double scaleX;
			private double scaleY;
			private double offsetX;
			private double offsetY;
			private bool   zoomThresholdPermissive;

			private const double MIN_SCALE            = 0.1;
			private const double MAX_SCALE            = 100000.0;
			private const double MIN_SCALE_PERMISSIVE = 1e-06;
			private const double MAX_SCALE_PERMISSIVE = 100000.0;

			/// <summary>An empty transformation.</summary>
			public static readonly CoordTrans Empty = new CoordTrans();

			/// <summary>
			/// minScale and maxScale are static. Setting ZoomThresholdPermissive on any one
			/// instance changes the zoom limits for every CoordTrans in the process.
			/// </summary>
			private static double minScale = MIN_SCALE;
			private static double maxScale = MAX_SCALE;

			/// <summary>Constructs a transformation which shows the given area in the view rectangle.</summary>
			public CoordTrans(Rectangle viewRect, Vector3 ocMin, Vector3 ocMax)
			{
				scaleX  = 1.0;
				scaleY  = -1.0;
				offsetX = 0.0;
				offsetY = 0.0;
				zoomThresholdPermissive = false;
				Construct(viewRect, ocMin, ocMax);
			}

			/// <summary>Constructs a transformation from serialized data.</summary>
			public CoordTrans(SerializationInfo info, StreamingContext context)
			{
				// Only offsets and scales are stored. The permissive flag always comes back false,
				// while the static limits keep whatever value was set last.
				offsetX = (double)info.GetValue("offsetX", typeof(double));
				offsetY = (double)info.GetValue("offsetY", typeof(double));
				scaleX  = (double)info.GetValue("scaleX", typeof(double));
				scaleY  = (double)info.GetValue("scaleY", typeof(double));
				zoomThresholdPermissive = false;
			}

			/// <summary>Sets up the transformation so that the given area fits into the view rectangle.</summary>
			public void Construct(Rectangle viewRect, Vector3 ocMin, Vector3 ocMax)
			{
				double viewWidth  = viewRect.Width;
				double viewHeight = viewRect.Height;
				double ocWidth    = Util.Abs(ocMax.x - ocMin.x);
				double ocHeight   = Util.Abs(ocMax.y - ocMin.y);

				// The view is first fitted to the width, then narrowed if the height would
				// overflow, so the whole area always fits and the aspect ratio is kept. Example:
				// view 800 x 600 and area 400 x 400 gives 2.0 by width, but 2.0 * 400 > 600, so
				// the scale becomes 1.5.
				double scale = viewWidth / ocWidth;
				if (scale * ocHeight > viewHeight) scale = viewHeight / ocHeight;

				double ocCenterX   = ocMin.x + 0.5 * (ocMax.x - ocMin.x);
				double ocCenterY   = ocMin.y + 0.5 * (ocMax.y - ocMin.y);
				double viewCenterX = viewRect.Width  / 2.0;
				double viewCenterY = viewRect.Height / 2.0;

				scaleX  = scale;
				scaleY  = -scale;
				// The offsets put the centre of the area onto the centre of the view rectangle.
				// offsetY adds because scaleY is negative.
				offsetX = -ocCenterX * scale + viewCenterX;
				offsetY = ocCenterY * scale + viewCenterY;
			}

			/// <summary>Zooms around the center of the view rectangle.</summary>
			/// <returns>False if the zoom limits would be exceeded.</returns>
			public bool ZoomFactor(double zoomFactor, Rectangle viewRect)
			{
				// The view manager point under the view centre is taken before the scale changes.
				// The new offsets are then solved so that the same point stays at the centre.
				Vector2 center = DCtoViewManC(new Vector2(viewRect.Width / 2.0, viewRect.Height / 2.0));

				// A factor that would push either scale outside the limits is refused with a beep.
				// Scale and offsets stay unchanged and false is returned.
				if (Util.Abs(scaleX * zoomFactor) < minScale || Util.Abs(scaleY * zoomFactor) < minScale ||
					Util.Abs(scaleX * zoomFactor) > maxScale || Util.Abs(scaleY * zoomFactor) > maxScale)
				{
					bool beeped = User32Api.MessageBeep(48);
					return false;
				}

				scaleX *= zoomFactor;
				scaleY *= zoomFactor;
				offsetX = -center.x * scaleX + viewRect.Width / 2.0;
				offsetY = center.y * -scaleY + viewRect.Height / 2.0;
				return true;
			}

			/// <summary>Pans in X direction.</summary>
			public void PanStepX(int PanStep)
			{
				offsetX -= PanStep;
			}

			/// <summary>Pans in Y direction.</summary>
			public void PanStepY(int PanStep)
			{
				offsetY -= PanStep;
			}

			/// <summary>Transforms from display coordinates to view manager coordinates.</summary>
			public Vector2 DCtoViewManC(Point pixPoint)
			{
				// This is the exact inverse of ViewManCtoDC apart from the integer rounding that
				// ViewManCtoDC applies.
				double invScaleX = 1.0 / scaleX;
				double invScaleY = 1.0 / scaleY;
				double x = pixPoint.X * invScaleX + -invScaleX * offsetX;
				double y = pixPoint.Y * invScaleY + -invScaleY * offsetY;
				return new Vector2(x, y);
			}

			/// <summary>Transforms from display coordinates to view manager coordinates.</summary>
			public Vector2 DCtoViewManC(Vector2 pixPoint)
			{
				double invScaleX = 1.0 / scaleX;
				double invScaleY = 1.0 / scaleY;
				return new Vector2(pixPoint.x * invScaleX + -invScaleX * offsetX, pixPoint.y * invScaleY + -invScaleY * offsetY);
			}

			/// <summary>Transforms from view manager coordinates to display coordinates.</summary>
			public Point ViewManCtoDC(Vector2 ocPoint)
			{
				double x = ocPoint.x * scaleX + offsetX;
				double y = ocPoint.y * scaleY + offsetY;
				// Rounding to whole pixels means a round trip through DCtoViewManC can be off by
				// up to half a pixel.
				return new Point(Util.RoundToInt(x), Util.RoundToInt(y));
			}

			/// <summary>Writes the transformation to the serialization info.</summary>
			public void GetObjectData(SerializationInfo info, StreamingContext context)
			{
				info.AddValue("offsetX", offsetX);
				info.AddValue("offsetY", offsetY);
				info.AddValue("scaleX", scaleX);
				info.AddValue("scaleY", scaleY);
			}

			/// <summary>Gets the scale in X direction.</summary>
			public double ScaleX
			{
				get { return scaleX; }
			}

			/// <summary>Gets the scale in Y direction.</summary>
			public double ScaleY
			{
				get { return scaleY; }
			}

			/// <summary>Gets the offset in X direction.</summary>
			public double OffsetX
			{
				get { return offsetX; }
			}

			/// <summary>Gets the offset in Y direction.</summary>
			public double OffsetY
			{
				get { return offsetY; }
			}

			/// <summary>Gets or sets whether very small zoom factors are allowed.</summary>
			public bool ZoomThresholdPermissive
			{
				get { return zoomThresholdPermissive; }
				set
				{
					zoomThresholdPermissive = value;
					if (zoomThresholdPermissive)
					{
						minScale = MIN_SCALE_PERMISSIVE;
						maxScale = MAX_SCALE_PERMISSIVE;
						return;
					}
					minScale = MIN_SCALE;
					maxScale = MAX_SCALE;
				}
			}
		}
		#endregion

		#region HookInformation
		//------------------------
		/// <summary>Holds an object and the geometry whose hooks are shown.</summary>
		//------------------------
		public class HookInformation
		{
			public BaseObject baseObject;
			public IGeo3D     geometry;

			public HookInformation(BaseObject baseObject, IGeo3D geometry)
			{
				this.baseObject = baseObject;
				this.geometry   = geometry;
			}
		}
		#endregion
	}
}
