using System;
using System.Diagnostics;
using Brivelin.CyCore;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyAEC.Elements;
using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.PlugIns.PsiTherm.Utils;

namespace Brivelin.PlugIns.PsiTherm.Elements.ColorBar
{
	/// <summary>
	///   Tool for drawing a result element.
	/// </summary>
	public class ToolColorBar : ToolOnePoint
	{
		private ColorBarProperties		props;
		private Poly3					drawPoly;

		/// <summary>
		///   Create tool for drawing color bar.
		/// </summary>
		public ToolColorBar(PsiDetailElement det, Document doc, BFoil foil, string undoText, Tool.ExclusiveMode exclusiveMode) 
			: base (doc, foil, undoText, null, exclusiveMode)
		{
			// Starts from the stored user default properties when present; a clone is taken so
			// changes for this insertion do not alter those defaults.
			props = Application.BaseProps.FindBaseProperties(typeof(ColorBarElement), 0, typeof(ColorBarProperties)) as ColorBarProperties;
            if (props == null)
			{
				props = new ColorBarProperties(typeof(ColorBarProperties), 0);
			}
			else
			{
				props =  (ColorBarProperties) props.Clone();
			}

			//
			// Take the height of the detail's bounding contour.
			//
			if(det != null)
			{
				try
				{
					// The bar height follows the height of the first bounding contour of the
					// detail, unless that height is 0.01 or less. Any error, such as an empty
					// contour list, keeps the default height.
					BBox2 bb = det.BoundContur[0].GetBBox();
					if(bb != null)
					{
						if(bb.Height > 0.01) props.Height = bb.Height;
					}
				}
				catch
				{
                    // ignored
				}
			}
							
			// This element is only built to get the toggle offsets and the outline for the cursor
			// preview; it is never inserted.
			ColorBarElement  aec = new ColorBarElement(doc, props);
			
			IToggleOffsetProvider toggleProvider = aec as IToggleOffsetProvider;
			
			if (toggleProvider != null)
			{
				toggleProvider.AddToggleOffsets (toggleOffsets, Modifications.TransformBeforehand);
			}
							
			drawPoly = aec.GetBoxPoly3();
			// Closing the polygon draws the preview as a full rectangle.
			drawPoly.Closed = true;
		}

		protected virtual void UpdateCursor ()
		{ 
			CursorStandard curStd = cursor as CursorStandard;
			if (curStd != null) 
			{ 
				curStd.TypeOfCursor = CursorStandard.CursorType.Paint; 
				curStd.Lines3DClear (); 
				curStd.Lines3DAddPoly (drawPoly); 
			} 
		}

		public override void ModifyCursorOnReplace(IViewMapGeo viewMap)
		{
			base.ModifyCursorOnReplace(viewMap);
			// Only the view the tool was started in shows the preview outline.
			if (viewMap != currentViewMap) return;
			UpdateCursor();
		}

		public override void ToggleInputMode ()
		{
			base.ToggleInputMode();
		}

		/// <summary>
		/// Inserts a new color bar into the detail view at the given point
		/// </summary>
		/// <param name="point">Affected spatial point</param>
		private void InsertColorBar (Vector3 point)
		{
			try
			{
				bool prefersViewSpecific = false;
			
				ViewMan2D viewMan = startViewMap.ViewMan as ViewMan2D;
				if (viewMan != null) 
				{
					prefersViewSpecific = viewMan.PrefersViewSpecific;
				}
				
				BFoil baseFoil = startViewMap.ViewFoil;

				// Search for an existing color bar, which may be not overwritten
				ColorBarElement colDia = ColorBarElement.Find(baseFoil);
				if(colDia != null)
				{
					System.Windows.Forms.MessageBox.Show(ResourceHelper.GetString("tooCol_Error_Install_Text"), colDia.GetTypeName(TypeNameCase.Element));
					return;
				}

				// Check if we are in a DetailView with a valid PsiElement
				PsiDetailElement det = PsiDetailElement.Find(baseFoil);
				// Outside a detail view with a detail element there is nothing to attach the bar
				// to, so the method returns silently.
				if(det == null)
					return;

				// Check if color bar are enabled
				if(!det.PsiProps.DrawColorBar)
					det.PsiProps.DrawColorBar = true;

				Vector3 position			= point + ToggleOffset;
				// Each inserted element gets its own clone, so the tool's props stay separate from
				// the placed bar.
				ColorBarElement aec			= new ColorBarElement(document, props.Clone() as ColorBarProperties);
				aec.Transformation.Matrix.InitTranslated(position.x, position.y, position.z);

				//
				// Set parent
				//
				aec.ParentObj				= det;
				// The parent must be set before the reference is registered, because the call goes
				// through ParentObj.
				aec.ParentObj.AddReferenceToSuperelement (aec);

				// viewMan is null when the view manager is not a ViewMan2D; then the visibility
				// setting is skipped.
				if (viewMan != null)
					viewMan.ViewVisibilities.SetBaseObjectTypeVisible(typeof(ColorBarElement));
				// View-specific insertion limits the bar to the starting view; otherwise it goes
				// onto the tool's foil.
				if (prefersViewSpecific)
				{
					document.InsertExclusively (aec, startViewMap, undoText);
				}
				else
				{
					document.Insert (aec, foil, undoText); 
				}
				
				PsiTherm.UpdateMainControl();
			}
			catch (Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.Error);
			}
		}

		/// <summary>
		/// Places the color bar at the transferred point
		/// </summary>
		/// <param name="point"></param>
		/// <returns></returns>
		protected override Tool.Result TransferPoint (Vector3 point)
		{
			// Get result of base element
			Result result = base.TransferPoint (point);
			
			// The tool ends after one placement; a failed insertion is only logged, and the tool
			// still returns Finished.
			if (result == Result.Success)
			{					
				// Create the color bar with default attributes
				InsertColorBar(point);
				return Result.Finished;
			}
				
			return result;
		}

		/// <summary>
		/// Generates new color-bar
		/// </summary>
		/// <param name="doc">Given document</param>
		/// <param name="foil">Given foil</param>
		/// <returns></returns>
		internal static ColorBarElement CreateColorBar (Document doc, BFoil foil)
		{
			try
			{
				// Same default lookup and height rule as the constructor, without a cursor
				// preview. Any failure returns null, so callers must check for it.
				ColorBarProperties props = Application.BaseProps.FindBaseProperties(typeof(ColorBarElement), 0, typeof(ColorBarProperties)) as ColorBarProperties;
				if(props == null)
				{
					props = new ColorBarProperties(typeof(ColorBarProperties), 0);
				}
				else
				{
					props =  (ColorBarProperties) props.Clone();
				}
			
				//
				// Get size of given AEC element
				//
				PsiDetailElement det = PsiDetailElement.Find(foil);
				if(det != null)
				{
					try
					{
						BBox2 bb = det.BoundContur[0].GetBBox();
						if(bb != null)
						{
							if(bb.Height > 0.01) props.Height = bb.Height;
						}
					}
					catch
					{
						// ignored
					}
				}

				ColorBarElement col			= new ColorBarElement(doc, props);
				return col;
			} 
			catch
			{
				return null;
			}
		}

	}
	
	/// <summary>
	/// The old properties for a color dialog
	/// </summary>
	public class V2DColorBarProperties
	{
		/// <summary>
		/// Kept only as a data holder for the older color dialog settings; nothing here reads it.
		/// </summary>
		public bool drawIsoWithLettering	= true;
		public double drawIsoTextHeight		= 0.01;
		public bool drawEleNum				= true;
		public Vector2 pos					= new Vector2();	    // Position des RechteckDiagramms (links-oben)
		public Vector2 size					= new Vector2();	// Size of temperature diagram
		public double isoStepDistance		= 0.2; // [m^C] Distance between contour lines
	}
}
