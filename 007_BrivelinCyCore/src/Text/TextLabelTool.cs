/*
 * Runs an interactive two-point command that attaches a text label to a drawing object. The first
 * click picks the object under the cursor, and the second places the label; a BChildTextLabel is
 * then inserted and the tool resets for another label. Label and text settings come from a
 * properties list looked up per BChildTextLabel type and read through TextProps and
 * TextLabelProps, both here and by the CursorTextLabel preview. ToggleInputMode steps the text
 * alignment through nine combinations, which moves the preview box relative to the pointer.
 * OnTextLabelHowLineClick pushes a new tool onto the active document's tool stack.
 */
namespace Brivelin.CyCore.Text
{
	using System;
	using System.Text;

	using Brivelin.CyCore.Collections;
	using Brivelin.CyCore.Tools;
	using Brivelin.CyGUI;
	using Brivelin.CyGUI.Base;
	using Brivelin.CyMath;
	using Brivelin.CyMath.Geo3D;
	using Brivelin.PrilaZo;
	using Brivelin.PrilaZo.Windows.Forms;

	using Brivelin.CyGUI.Drawing;
	using ResourceHelper = Brivelin.CyCore.ResourceHelper;

	public class TextLabelTool : ToolNPoints
	{
		private BaseObjectCollList foundObjects;
		private BaseObject foundObject;

		private readonly BasePropertiesCollList properties;
		public TextLabelTool(Document doc, BFoil foil, string undoText)
			: base(doc, foil, undoText, null, ExclusiveMode.Exclusive, 2)
		{
			restrictToWorkingPlane = false;

			// An empty list is seeded with default label and text properties so that the typed
			// lookups in TextProps and TextLabelProps find an entry.
			properties = Application.BaseProps.FindBasePropertiesList(typeof(BChildTextLabel), 0);
			if (properties.Count == 0)
			{
				properties.Add(new ChildTextLabelProperties());
				properties.Add(new TextProperties(typeof(BChildTextLabel), 0));
			}
			cursor = new CursorTextLabel(this);
		}

		/// <summary>
		/// Shared by every instance; passed to the hit test at the first point.
		/// </summary>
		public static ObjectDetectionArgs DetectionArgs = new ObjectDetectionArgs();

		public override BasePropertiesCollList Properties
		{
			get { return properties; }
		}

		public override void ToggleInputMode()
		{
			TextProperties textProperties = TextProps;
			if (textProperties == null)
			{
				return;
			}

			// The cycle runs Left/Bottom, Left/Center, Left/Top, Center/Top, Right/Top,
			// Right/Center, Right/Bottom, Center/Bottom, Center/Center, then back to Left/Bottom.
			// Any other combination is left unchanged.
			if (textProperties.TextData.HAlign == HAlignment.Left)
			{
				if (textProperties.TextData.VAlign == VAlignment.Bottom)
				{
					textProperties.TextData.VAlign = VAlignment.Center;
				}
				else if (textProperties.TextData.VAlign == VAlignment.Center)
				{
					textProperties.TextData.VAlign = VAlignment.Top;
				}
				else if (textProperties.TextData.VAlign == VAlignment.Top)
				{
					textProperties.TextData.HAlign = HAlignment.Center;
				}
			}
			else if (textProperties.TextData.HAlign == HAlignment.Center)
			{
				if (textProperties.TextData.VAlign == VAlignment.Top)
				{
					textProperties.TextData.HAlign = HAlignment.Right;
				}
				else if (textProperties.TextData.VAlign == VAlignment.Bottom)
				{
					textProperties.TextData.VAlign = VAlignment.Center;
				}
				else if (textProperties.TextData.VAlign == VAlignment.Center)
				{
					textProperties.TextData.HAlign = HAlignment.Left;
					textProperties.TextData.VAlign = VAlignment.Bottom;
				}
			}
			else if (textProperties.TextData.HAlign == HAlignment.Right)
			{
				if (textProperties.TextData.VAlign == VAlignment.Top)
				{
					textProperties.TextData.VAlign = VAlignment.Center;
				}
				else if (textProperties.TextData.VAlign == VAlignment.Center)
				{
					textProperties.TextData.VAlign = VAlignment.Bottom;
				}
				else if (textProperties.TextData.VAlign == VAlignment.Bottom)
				{
					textProperties.TextData.HAlign = HAlignment.Center;
				}
			}

			// Redraws the cursor so the preview box takes the new alignment.
			UpdateAllViews(ViewUpdateReason.ReplaceCursor);
		}

		protected override Result TransferPoint(Vector3 point)
		{
			Result baseClassResult = base.TransferPoint(point);

			if (baseClassResult == Result.Done)
			{
				if (Count == 2)
				{
					bool prefersViewSpecific = currentViewMap.ViewMan.PrefersViewSpecific;
					BChildTextLabel childLabel = new BChildTextLabel(document, foundObject, 
						                                             currentViewMap.View, prefersViewSpecific, 
						                                             TextProps, TextLabelProps, Points[0]);
					// Points[0] is the picked position on the object, passed to the label;
					// Points[1] is where the label is moved.
					childLabel.Transformation.MoveTo(Points[1]);

					// View-specific labels go into the current view only, and others go into the
					// tool's foil; both use the same undo text.
					if (childLabel.IsViewSpecific)
					{
						document.InsertExclusively(childLabel, currentViewMap, undoText);
					}
					else
					{
						document.Insert(childLabel, foil, undoText);
					}

					Points.Clear();
					Count = 0;
				}
			}
			else if (baseClassResult == Result.GoOn)
			{
				if (Count == 1)
				{
					foundObjects = null;
					foundObject = null;

					// check if there are objects under the cursor
					IViewMapGeo viewMapGeo = currentViewMap as IViewMapGeo;
					if (viewMapGeo != null)
					{
						foundObjects = viewMapGeo.ObjectsUnderCursor(Points[0], DetectionArgs);
						if (foundObjects != null)
						{
							if (foundObjects.Count > 1)
							{
								// With several hits, the user chooses from a menu of type names.
								// ContextMenuItemAction stores the choice by menu index, and
								// DoEvents lets that click be handled before foundObject is
								// checked below.
								System.Windows.Forms.ContextMenu contextMenu = new System.Windows.Forms.ContextMenu();
								foreach (BaseObject baseObject in foundObjects)
								{
									if (baseObject != null)
									{
										contextMenu.MenuItems.Add(baseObject.GetTypeName(TypeNameCase.Singular), new EventHandler(ContextMenuItemAction));
									}
								}
							
								contextMenu.Show(currentViewMap.ViewForm, currentPixPoint);
								System.Windows.Forms.Application.DoEvents();
							}
						}

						if (foundObjects != null)
						{
							if (foundObjects.Count == 1)
							{
								foundObject = foundObjects[0] as BaseObject;
							}
						}
					}

					// If no object is found or none is chosen, the first click is discarded and
					// must be repeated.
					if (foundObject == null)
					{
						Points.Clear();
						Count = 0;
					}
					else
					{
						// cursor is updated, because the size of the text label is based
						// upon the aggregated or found child label.
						BChildTextLabel.UpdateChildTextLabel(foundObject, TextLabelProps, TextProps);
						CursorTextLabel cursor = this.cursor as CursorTextLabel;
						if (cursor != null)
						{
							cursor.UpdateDimensions(currentViewMap.View, TextProps);
						}
					}
				}
			}

			// GoOn is returned whatever the base reported, which keeps the tool active after a
			// label is inserted.
			return Result.GoOn;
		}

		public override void SetStatusbarText()
		{
			if (Count == 0)
			{
				Application.StatusbarText = String.Format("{0} [{1}]", 
					ResourceHelper.GetString("Picktool.start"), 
					ResourceHelper.GetString("TextLabel.pickAnAngleOrPoint"));
			}
			else
			{
				// After the first point, the current coordinates are shown rounded to two
				// decimals, e.g. 1.23456 becomes 1.23.
				Application.StatusbarText = String.Format("{0} [{1}] {2}, {3}, {4}", 
					ResourceHelper.GetString("Picktool.start"),
					ResourceHelper.GetString("Picktool.end"), 
					CyMath.Util.Round(currentPoint.x, 2),
					CyMath.Util.Round(currentPoint.y, 2),
					CyMath.Util.Round(currentPoint.z, 2));
			}
		}

		public override void Menu_PropertiesClick(object sender, DialogEventArgs e)
		{
			base.Menu_PropertiesClick(sender, e);

			// Cancelling the dialog leaves the existing font object in place.
			if (e.DialogResult == System.Windows.Forms.DialogResult.OK)
			{
				// texts and fonts may have changed
				TextProps.CreateFontObject();
			}
		}

		private void ContextMenuItemAction(object sender, EventArgs args)
		{
			System.Windows.Forms.MenuItem menuItem = sender as System.Windows.Forms.MenuItem;
			if (menuItem != null)
			{
				// The menu item's index is used directly as the position in foundObjects.
				foundObject = foundObjects[menuItem.Index] as BaseObject;
			}
		}

		public TextProperties TextProps
		{
			get { return properties.GetTypedObject(typeof(TextProperties)) as TextProperties; }
		}

		public ChildTextLabelProperties TextLabelProps
		{
			get { return properties.GetTypedObject(typeof(ChildTextLabelProperties)) as ChildTextLabelProperties; }
		}

		public static void OnTextLabelHowLineClick(IView activeView)
		{
			if (activeView == null)
			{
				return;
			}

			// Only a graphic view that has a document can host the tool.
			if (!activeView.IsGraphicView || activeView.Document == null)
			{
				return;
			}

			TextLabelTool textLabelTool = new TextLabelTool(activeView.Document,
				                                            activeView.ActiveFoil,
															ResourceHelper.GetString("Howline.undoName"));

			activeView.Document.ToolStack.Push(textLabelTool, true);

		}
		
	}
}
