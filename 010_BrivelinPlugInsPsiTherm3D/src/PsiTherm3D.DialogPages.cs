/*
 * Adds plug-in content to the host through event handlers. OnAddDialogPages turns a properties
 * object into one or more dialog pages by testing it against each element properties type in turn.
 * OnNcStructStructureCreated adds grid and axis lines from the detail element and the roof guide
 * elements to a line list the caller passes in. OnAddBarTool picks a stored or new set of bar
 * properties, builds a two-point bar placement tool from them, and pushes it onto the document's
 * tool stack. Each handler catches its own exceptions and logs the stack trace, so a failure never
 * reaches the host.
 */
using System;
using System.Collections.Generic;
using System.Drawing.Design;
using System.Runtime.InteropServices;
using Brivelin.CyCore;
using Brivelin.CyCore.Licensing;
using Brivelin.CyCore.Tools;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.DalraVel;
using Brivelin.PrilaZo;
using DortaRo.Common.Tools;
using DortaRo.Elements;
using DortaRo.Elements.BarElements;
using DortaRo.Elements.BarTools;
using DortaRo.Elements.Edit;
using DortaRo.Elements.Pages;
using DortaRo.Elements.SlabElements;
using Brivelin.PlugIns.PsiTherm3D.Elements3D;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.BoundaryLegend;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.ColorBar;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.MaterialLegend;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Pages;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Superelements;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Tools;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.UValue;

namespace Brivelin.PlugIns.PsiTherm3D
{
	public partial class PsiTherm3D : IPlugIn, ILicenseComponent, ILicenseComponentDialog
	{
		/// <summary>
		/// Uses a run of separate if blocks, not else-if, so an object that passes several type
		/// tests gets the pages of every block it matches. Each page gets its data reference, a 16
		/// and a 32 pixel icon and a localized title. It is then added under args.ParentPageNode
		/// when that is set, or at the top level of args.PageContainer otherwise. If an exception
		/// is thrown partway through, the pages already added stay in place.
		/// </summary>
		private void OnAddDialogPages(object properties, AddDialogPagesEventArgs args)
		{
			try
			{
				// A super element gets a single details page.
				bool flag = properties is SuperElement3DProperties;
				if (flag)
				{
					SuperElement3DProperties superElement3DProperties = properties as SuperElement3DProperties;
					SuperElement3DPage superElement3DPage = new SuperElement3DPage();
					superElement3DPage.SetDataReference(superElement3DProperties);
					superElement3DPage.TreeImage = ResourceHelper.LoadBitmap("PsiTherm3D.Resources.View_Dialog_Icon_IE_16bit_V3.bmp", 16);
					superElement3DPage.ListImage = ResourceHelper.LoadBitmap("PsiTherm3D.Resources.View_Dialog_Icon_IE_32bit_V3.bmp", 32);
					superElement3DPage.Text = ResourceHelper.GetString("PsiThermString.Details");
					bool flag2 = args.ParentPageNode != null;
					if (flag2)
					{
						args.ParentPageNode.PageNodes.Add(superElement3DPage);
					}
					else
					{
						args.PageContainer.PageNodes.Add(superElement3DPage);
					}
				}
				// Bar properties always get a profile page. A location page is added before it
				// only when the owning element is a bar placed by a bar tool.
				bool flag3 = properties is BarBaseProperties;
				if (flag3)
				{
					BarBaseProperties barBaseProperties = properties as BarBaseProperties;
					SuperBarElement superBarElement = barBaseProperties.Parent as SuperBarElement;
					// If Parent is not a SuperBarElement, the 'as' cast yields null and the
					// short-circuit skips the location page without throwing.
					bool flag4 = superBarElement != null && superBarElement.universalTool3D is BarToolBase;
					if (flag4)
					{
						BarElePositionPage barElePositionPage = new BarElePositionPage();
						barElePositionPage.SetDataReference(barBaseProperties);
						barElePositionPage.TreeImage = ResourceHelper.LoadBitmap("PsiTherm3D.Resources.BarElement_Dialog_Icon_IE_16bit_V3.bmp", 16);
						barElePositionPage.ListImage = ResourceHelper.LoadBitmap("PsiTherm3D.Resources.BarElement_Dialog_Icon_IE_32bit_V3.bmp", 32);
						barElePositionPage.Text = ResourceHelper.GetString("PsiThermString.Location");
						bool flag5 = args.ParentPageNode != null;
						if (flag5)
						{
							args.ParentPageNode.PageNodes.Add(barElePositionPage);
						}
						else
						{
							args.PageContainer.PageNodes.Add(barElePositionPage);
						}
					}
					BarEleBasePage barEleBasePage = new BarEleBasePage();
					// Casts the same object again, so this is the same reference as
					// barBaseProperties.
					barEleBasePage.SetDataReference(properties as BarBaseProperties);
					barEleBasePage.TreeImage = ResourceHelper.LoadBitmap("PsiTherm3D.Resources.BarElement_Dialog_Icon_IE_16bit_V3.bmp", 16);
					barEleBasePage.ListImage = ResourceHelper.LoadBitmap("PsiTherm3D.Resources.BarElement_Dialog_Icon_IE_32bit_V3.bmp", 32);
					barEleBasePage.Text = ResourceHelper.GetString("PsiThermString.Profile");
					bool flag6 = args.ParentPageNode != null;
					if (flag6)
					{
						args.ParentPageNode.PageNodes.Add(barEleBasePage);
					}
					else
					{
						args.PageContainer.PageNodes.Add(barEleBasePage);
					}
				}
				// Slabs follow the bar pattern: a location page only when the parent
				// SuperSlabElement's tool is a SlabToolBase, then a profile page every time.
				bool flag7 = properties is SuperSlabProperties;
				if (flag7)
				{
					SuperSlabProperties superSlabProperties = properties as SuperSlabProperties;
					SuperSlabElement superSlabElement = superSlabProperties.Parent as SuperSlabElement;
					bool flag8 = superSlabElement != null && superSlabElement.universalTool3D is SlabToolBase;
					if (flag8)
					{
						SlabElePositionPage slabElePositionPage = new SlabElePositionPage();
						slabElePositionPage.SetDataReference(superSlabProperties);
						slabElePositionPage.TreeImage = ResourceHelper.LoadBitmap("PsiTherm3D.Resources.SlabElement_Dialog_Icon_IE_16bit_V3.bmp", 16);
						slabElePositionPage.ListImage = ResourceHelper.LoadBitmap("PsiTherm3D.Resources.SlabElement_Dialog_Icon_IE_32bit_V3.bmp", 32);
						slabElePositionPage.Text = ResourceHelper.GetString("PsiThermString.Location");
						bool flag9 = args.ParentPageNode != null;
						if (flag9)
						{
							args.ParentPageNode.PageNodes.Add(slabElePositionPage);
						}
						else
						{
							args.PageContainer.PageNodes.Add(slabElePositionPage);
						}
					}
					SlabEleBasePage slabEleBasePage = new SlabEleBasePage();
					slabEleBasePage.SetDataReference(properties as SuperSlabProperties);
					slabEleBasePage.TreeImage = ResourceHelper.LoadBitmap("PsiTherm3D.Resources.SlabElement_Dialog_Icon_IE_16bit_V3.bmp", 16);
					slabEleBasePage.ListImage = ResourceHelper.LoadBitmap("PsiTherm3D.Resources.SlabElement_Dialog_Icon_IE_32bit_V3.bmp", 32);
					slabEleBasePage.Text = ResourceHelper.GetString("PsiThermString.Profile");
					bool flag10 = args.ParentPageNode != null;
					if (flag10)
					{
						args.ParentPageNode.PageNodes.Add(slabEleBasePage);
					}
					else
					{
						args.PageContainer.PageNodes.Add(slabEleBasePage);
					}
				}
				// Boundary slabs get the same two slab pages with the same icons and titles as
				// ordinary slabs. The location test casts Parent to BoundarySlabElement instead.
				bool flag11 = properties is BoundarySlabProperties;
				if (flag11)
				{
					BoundarySlabProperties boundarySlabProperties = properties as BoundarySlabProperties;
					BoundarySlabElement boundarySlabElement = boundarySlabProperties.Parent as BoundarySlabElement;
					bool flag12 = boundarySlabElement != null && boundarySlabElement.universalTool3D is SlabToolBase;
					if (flag12)
					{
						SlabElePositionPage slabElePositionPage2 = new SlabElePositionPage();
						slabElePositionPage2.SetDataReference(boundarySlabProperties);
						slabElePositionPage2.TreeImage = ResourceHelper.LoadBitmap("PsiTherm3D.Resources.SlabElement_Dialog_Icon_IE_16bit_V3.bmp", 16);
						slabElePositionPage2.ListImage = ResourceHelper.LoadBitmap("PsiTherm3D.Resources.SlabElement_Dialog_Icon_IE_32bit_V3.bmp", 32);
						slabElePositionPage2.Text = ResourceHelper.GetString("PsiThermString.Location");
						bool flag13 = args.ParentPageNode != null;
						if (flag13)
						{
							args.ParentPageNode.PageNodes.Add(slabElePositionPage2);
						}
						else
						{
							args.PageContainer.PageNodes.Add(slabElePositionPage2);
						}
					}
					SlabEleBasePage slabEleBasePage2 = new SlabEleBasePage();
					slabEleBasePage2.SetDataReference(properties as BoundarySlabProperties);
					slabEleBasePage2.TreeImage = ResourceHelper.LoadBitmap("PsiTherm3D.Resources.SlabElement_Dialog_Icon_IE_16bit_V3.bmp", 16);
					slabEleBasePage2.ListImage = ResourceHelper.LoadBitmap("PsiTherm3D.Resources.SlabElement_Dialog_Icon_IE_32bit_V3.bmp", 32);
					slabEleBasePage2.Text = ResourceHelper.GetString("PsiThermString.Profile");
					bool flag14 = args.ParentPageNode != null;
					if (flag14)
					{
						args.ParentPageNode.PageNodes.Add(slabEleBasePage2);
					}
					else
					{
						args.PageContainer.PageNodes.Add(slabEleBasePage2);
					}
				}
				// A boundary condition element gets one details page.
				bool flag15 = properties is BoundaryPropertries3D;
				if (flag15)
				{
					BoundaryPropertries3D boundaryPropertries3D = properties as BoundaryPropertries3D;
					BoundaryElementPage3D boundaryElementPage3D = new BoundaryElementPage3D();
					boundaryElementPage3D.SetDataReference(boundaryPropertries3D);
					boundaryElementPage3D.TreeImage = ResourceHelper.LoadBitmap("PsiTherm3D.Resources.BoundaryReg_Dialog_Icon_IE_16bit_V3.bmp", 16);
					boundaryElementPage3D.ListImage = ResourceHelper.LoadBitmap("PsiTherm3D.Resources.BoundaryReg_Dialog_Icon_IE_32bit_V3.bmp", 32);
					boundaryElementPage3D.Text = ResourceHelper.GetString("PsiThermString.CondBoundaryDetails");
					bool flag16 = args.ParentPageNode != null;
					if (flag16)
					{
						args.ParentPageNode.PageNodes.Add(boundaryElementPage3D);
					}
					else
					{
						args.PageContainer.PageNodes.Add(boundaryElementPage3D);
					}
				}
				// Boundary areas reuse the icon and title of the boundary condition page, so the
				// two look alike in the page tree.
				bool flag17 = properties is BoundaryAreaProperties;
				if (flag17)
				{
					BoundaryAreaProperties boundaryAreaProperties = properties as BoundaryAreaProperties;
					BoundaryAreaPage boundaryAreaPage = new BoundaryAreaPage();
					boundaryAreaPage.SetDataReference(boundaryAreaProperties);
					boundaryAreaPage.TreeImage = ResourceHelper.LoadBitmap("PsiTherm3D.Resources.BoundaryReg_Dialog_Icon_IE_16bit_V3.bmp", 16);
					boundaryAreaPage.ListImage = ResourceHelper.LoadBitmap("PsiTherm3D.Resources.BoundaryReg_Dialog_Icon_IE_32bit_V3.bmp", 32);
					boundaryAreaPage.Text = ResourceHelper.GetString("PsiThermString.CondBoundaryDetails");
					bool flag18 = args.ParentPageNode != null;
					if (flag18)
					{
						args.ParentPageNode.PageNodes.Add(boundaryAreaPage);
					}
					else
					{
						args.PageContainer.PageNodes.Add(boundaryAreaPage);
					}
				}
				// A U-value area mask gets one details page with its own icon.
				bool flag19 = properties is UValueAreaProperties;
				if (flag19)
				{
					UValueAreaProperties uvalueAreaProperties = properties as UValueAreaProperties;
					UValueAreaPage uvalueAreaPage = new UValueAreaPage();
					uvalueAreaPage.SetDataReference(uvalueAreaProperties);
					uvalueAreaPage.TreeImage = ResourceHelper.LoadBitmap("PsiTherm3D.Resources.UValueAreaMask_Dialog_Icon_IE_16bit_V3.bmp", 16);
					uvalueAreaPage.ListImage = ResourceHelper.LoadBitmap("PsiTherm3D.Resources.UValueAreaMask_Dialog_Icon_IE_32bit_V3.bmp", 32);
					uvalueAreaPage.Text = ResourceHelper.GetString("PsiThermString.UValueAreaMaskDetails");
					bool flag20 = args.ParentPageNode != null;
					if (flag20)
					{
						args.ParentPageNode.PageNodes.Add(uvalueAreaPage);
					}
					else
					{
						args.PageContainer.PageNodes.Add(uvalueAreaPage);
					}
				}
				// A roof guide that has a parent element gets one page per section, and a roof
				// guide without one gets a single page.
				bool flag21 = properties is GuideRoofProperties;
				if (flag21)
				{
					GuideRoofProperties guideRoofProperties = properties as GuideRoofProperties;
					bool flag22 = guideRoofProperties.Parent != null;
					if (flag22)
					{
						// Sections whose first crease is a verge get no page, but the index i is
						// still passed on. For example, three sections where section 1 is a verge
						// give pages titled "Details 1" and "Details 3", bound to sections 0 and
						// 2.
						for (int i = 0; i < guideRoofProperties.RoofSections.Count; i++)
						{
							// Reads RoofCreases[0] without a count check, so a section with no
							// creases throws here. The outer catch logs it, and the pages for
							// earlier sections are kept.
							bool flag23 = !guideRoofProperties.RoofSections[i].RoofCreases[0].IsVerge;
							if (flag23)
							{
								GuideRoofSectionPage guideRoofSectionPage = new GuideRoofSectionPage(i);
								guideRoofSectionPage.SetDataReference(properties as GuideRoofProperties);
								guideRoofSectionPage.TreeImage = ResourceHelper.LoadBitmap("PsiTherm3D.Resources.XYZGuide_Dialog_Icon_IE_16bit_V3.bmp", 16);
								guideRoofSectionPage.ListImage = ResourceHelper.LoadBitmap("PsiTherm3D.Resources.XYZGuide_Dialog_Icon_IE_32bit_V3.bmp", 32);
								// The title number is i + 1, so section index 0 shows as 1.
								guideRoofSectionPage.Text = ResourceHelper.GetString("PsiThermString.Details") + " " + (i + 1).ToString();
								bool flag24 = args.ParentPageNode != null;
								if (flag24)
								{
									args.ParentPageNode.PageNodes.Add(guideRoofSectionPage);
								}
								else
								{
									args.PageContainer.PageNodes.Add(guideRoofSectionPage);
								}
							}
						}
					}
					else
					{
						// With no parent there is no per-section loop and no verge test. The page
						// is fixed to section 0 and its title carries no number.
						GuideRoofSectionPage guideRoofSectionPage2 = new GuideRoofSectionPage(0);
						guideRoofSectionPage2.SetDataReference(properties as GuideRoofProperties);
						guideRoofSectionPage2.TreeImage = ResourceHelper.LoadBitmap("PsiTherm3D.Resources.XYZGuide_Dialog_Icon_IE_16bit_V3.bmp", 16);
						guideRoofSectionPage2.ListImage = ResourceHelper.LoadBitmap("PsiTherm3D.Resources.XYZGuide_Dialog_Icon_IE_32bit_V3.bmp", 32);
						guideRoofSectionPage2.Text = ResourceHelper.GetString("PsiThermString.Details");
						bool flag25 = args.ParentPageNode != null;
						if (flag25)
						{
							args.ParentPageNode.PageNodes.Add(guideRoofSectionPage2);
						}
						else
						{
							args.PageContainer.PageNodes.Add(guideRoofSectionPage2);
						}
					}
				}
				// A trim cut gets one trim plane details page.
				bool flag26 = properties is TrimCutProperties;
				if (flag26)
				{
					TrimCutProperties trimCutProperties = properties as TrimCutProperties;
					TrimCutPage trimCutPage = new TrimCutPage();
					trimCutPage.SetDataReference(trimCutProperties);
					trimCutPage.TreeImage = ResourceHelper.LoadBitmap("PsiTherm3D.Resources.TrimCut_Dialog_Icon_IE_16bit_V3.bmp", 16);
					trimCutPage.ListImage = ResourceHelper.LoadBitmap("PsiTherm3D.Resources.TrimCut_Dialog_Icon_IE_32bit_V3.bmp", 32);
					trimCutPage.Text = ResourceHelper.GetString("PsiThermString.TrimPlaneDetails");
					bool flag27 = args.ParentPageNode != null;
					if (flag27)
					{
						args.ParentPageNode.PageNodes.Add(trimCutPage);
					}
					else
					{
						args.PageContainer.PageNodes.Add(trimCutPage);
					}
				}
				// A color bar gets one details page.
				bool flag28 = properties is ColorBar3DProperties;
				if (flag28)
				{
					ColorBar3DProperties colorBar3DProperties = properties as ColorBar3DProperties;
					ColorBar3DPage colorBar3DPage = new ColorBar3DPage();
					colorBar3DPage.SetDataReference(colorBar3DProperties);
					colorBar3DPage.TreeImage = ResourceHelper.LoadBitmap("PsiTherm3D.Resources.ColorBar_Dialog_Icon_IE_16bit_V3.bmp", 16);
					colorBar3DPage.ListImage = ResourceHelper.LoadBitmap("PsiTherm3D.Resources.ColorBar_Dialog_Icon_IE_32bit_V3.bmp", 32);
					colorBar3DPage.Text = ResourceHelper.GetString("PsiThermString.ColorBarDetails");
					bool flag29 = args.ParentPageNode != null;
					if (flag29)
					{
						args.ParentPageNode.PageNodes.Add(colorBar3DPage);
					}
					else
					{
						args.PageContainer.PageNodes.Add(colorBar3DPage);
					}
				}
				// A material legend gets one details page.
				bool flag30 = properties is MaterialLegend3DProperties;
				if (flag30)
				{
					MaterialLegend3DProperties materialLegend3DProperties = properties as MaterialLegend3DProperties;
					MaterialLegend3DPage materialLegend3DPage = new MaterialLegend3DPage();
					materialLegend3DPage.SetDataReference(materialLegend3DProperties);
					materialLegend3DPage.TreeImage = ResourceHelper.LoadBitmap("PsiTherm3D.Resources.MaterialLegend_Dialog_Icon_IE_16bit_V3.bmp", 16);
					materialLegend3DPage.ListImage = ResourceHelper.LoadBitmap("PsiTherm3D.Resources.MaterialLegend_Dialog_Icon_IE_32bit_V3.bmp", 32);
					materialLegend3DPage.Text = ResourceHelper.GetString("PsiThermString.MaterialLegendDetails");
					bool flag31 = args.ParentPageNode != null;
					if (flag31)
					{
						args.ParentPageNode.PageNodes.Add(materialLegend3DPage);
					}
					else
					{
						args.PageContainer.PageNodes.Add(materialLegend3DPage);
					}
				}
				// A boundary legend gets one details page.
				bool flag32 = properties is BoundaryLegend3DProperties;
				if (flag32)
				{
					BoundaryLegend3DProperties boundaryLegend3DProperties = properties as BoundaryLegend3DProperties;
					BoundaryLegend3DPage boundaryLegend3DPage = new BoundaryLegend3DPage();
					boundaryLegend3DPage.SetDataReference(boundaryLegend3DProperties);
					boundaryLegend3DPage.TreeImage = ResourceHelper.LoadBitmap("PsiTherm3D.Resources.BoundaryLegend_Dialog_Icon_IE_16bit_V3.bmp", 16);
					boundaryLegend3DPage.ListImage = ResourceHelper.LoadBitmap("PsiTherm3D.Resources.BoundaryLegend_Dialog_Icon_IE_32bit_V3.bmp", 32);
					boundaryLegend3DPage.Text = ResourceHelper.GetString("PsiThermString.BoundaryLegend3DDetails");
					bool flag33 = args.ParentPageNode != null;
					if (flag33)
					{
						args.ParentPageNode.PageNodes.Add(boundaryLegend3DPage);
					}
					else
					{
						args.PageContainer.PageNodes.Add(boundaryLegend3DPage);
					}
				}
			}
			catch (Exception ex)
			{
				// Only ex.StackTrace is logged, so the exception message and type do not appear in
				// the log entry.
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
			}
		}

		/// <summary>
		/// Adds lines to the caller's list and never clears it, so entries already in the list stay
		/// in front. Lines are added in this order: detail grid lines, detail axis lines, then the
		/// grid lines of each roof guide element. Each Line3 becomes a RayXYZ built from its two
		/// end points p1 and p2.
		/// </summary>
		private void OnNcStructStructureCreated(Document document, List<RayXYZ> lines)
		{
			try
			{
				// When the thermal view foil cannot be found, or holds no detail element, the
				// detail lines are skipped and the roof guide lines are still collected.
				BFoilInternal bfoilInternal = ThermalViewFoilof(document);
				bool flag = bfoilInternal != null;
				if (flag)
				{
					PsiDetail3DElement psiDetail3DElement = PsiDetail3DElement.Find(bfoilInternal);
					bool flag2 = psiDetail3DElement != null;
					if (flag2)
					{
						// Grid lines go in before axis lines, so any code that reads the list by
						// position sees them in that order.
						foreach (Line3 line in psiDetail3DElement.GridLines)
						{
							lines.Add(new RayXYZ(true, line.p1, line.p2));
						}
						foreach (Line3 line2 in psiDetail3DElement.AxisLines)
						{
							lines.Add(new RayXYZ(true, line2.p1, line2.p2));
						}
					}
				}
				// Scans Application.ActiveFoil rather than the document passed in, so the roof
				// guide lines come from whichever foil is active at call time. Objects that are
				// not GuideRoofElement are skipped.
				foreach (BaseObject baseObject in Application.ActiveFoil.BaseObjectList)
				{
					bool flag3 = baseObject is GuideRoofElement;
					if (flag3)
					{
						// The 'as' cast cannot return null here, because the is-test above has
						// already passed.
						foreach (Line3 line3 in (baseObject as GuideRoofElement).GridLines)
						{
							lines.Add(new RayXYZ(true, line3.p1, line3.p2));
						}
					}
				}
			}
			catch (Exception ex)
			{
				// An exception in either part is caught here. Lines added before it stay in the
				// list.
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
			}
		}

		/// <summary>
		/// Starts interactive bar placement in the given view. The tool's bar properties come from
		/// the application's stored properties for SuperBarElement at index 0, so settings saved
		/// there carry over into new bars.
		/// </summary>
		private void OnAddBarTool(IView view, Guid catID)
		{
			try
			{
				// FindBaseProperties is called with both the element type and the properties type.
				// The result is cast with 'as', so a stored object of some other type also counts
				// as not found.
				BarBaseProperties barBaseProperties = Application.BaseProps.FindBaseProperties(typeof(SuperBarElement), 0, typeof(BarBaseProperties)) as BarBaseProperties;
				bool flag = barBaseProperties == null;
				if (flag)
				{
					// When nothing is stored yet, a fresh BarBaseProperties is made for
					// SuperBarElement with the same index 0 used in the lookup.
					barBaseProperties = new BarBaseProperties(typeof(SuperBarElement), 0, true);
				}
				// The tool works on the view's document and active foil, and takes a localized
				// column string as its name. It is built with ExclusiveMode.None.
				SuperBarTool2P superBarTool2P = new SuperBarTool2P(view.Document, view.ActiveFoil, ResourceHelper.GetString("PsiThermString.StringColumn"), null, Tool.ExclusiveMode.None, barBaseProperties);
				// The guide handler is subscribed before the tool is pushed, so it is already
				// connected by the time the tool starts running on the stack.
				superBarTool2P.OnAddGuides += this.OnAddBarGuides;
				// Pushing onto the document's ToolStack is what makes the new tool the active one.
				// If an exception is thrown before this line, no tool is started and the error is
				// only logged.
				view.Document.ToolStack.Push(superBarTool2P, true);
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
			}
		}

		/// <summary>
		/// Takes the same view and category parameters as OnAddBarTool, but its body is empty, so
		/// calling it creates no tool and changes no state.
		/// </summary>
		private void OnAddSlabTool(IView view, Guid catID)
		{
		}
	}
}
