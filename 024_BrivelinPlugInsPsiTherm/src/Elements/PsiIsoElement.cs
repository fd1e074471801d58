/*
 * Draws the isotherm layer of a thermal detail in 2D; the element keeps no geometry of its own.
 * Insert2DRep looks up the parent detail element and takes its FEM plot and display settings from
 * it. It then inserts an isotherm-only plot object, temperature labels and, for f-value
 * calculations, a marker at the inside minimum temperature. Draw_IsoTempText chooses which nodes
 * of each lettered isotherm polygon get a label, and DrawIsotherme_DrawDottedText places and
 * orients each label. Move, Rotate and Mirror only record undo entries and re-insert the view
 * representation, and IsMutableBy refuses selection, shape and structure modifications.
 */
using System;
using System.ComponentModel;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;
using System.Globalization;
using System.Runtime.Serialization;
using System.Threading;

using Brivelin.PlugIns.PsiTherm.V2D;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyCore;
using Brivelin.CyCore.V2D;
using Brivelin.CyCore.UndoRedo;
using Brivelin.CyCore.Text;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using DraraLio.Fem2DHeat;
using DraraLio.Fem2DHeat.Plot;

namespace Brivelin.PlugIns.PsiTherm.Elements
{
	/// <summary>
	/// Element zur Darstellung der Isothermen
	/// </summary>
	[Serializable]
	public class PsiIsoElement : AECElement, IPsiThermElement
	{
		#region Constructors

		public PsiIsoElement(Document doc, PsiIsoProperties properties)
			: base(doc)
		{
			this.DrawingPriority = 18;
		}

		/// <summary>
		/// Copy Constructor
		/// </summary>
		/// <param name="source">Das zu kopierende Element</param>
		public PsiIsoElement(PsiIsoElement source)
			: base(source)
		{
		}

		/// <summary>
		/// Deserialization-Constructor
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		protected PsiIsoElement(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}

		#endregion

		#region Clone()

		/// <summary>
		/// The copy constructor keeps the source identity, so a new Guid is assigned here to make
		/// the clone a separate object; CloneUndo below deliberately skips this step so the undo
		/// copy keeps the same identity.
		/// </summary>
		public override object Clone()
		{
			// Deep-Copy-Konstruktor aufrufen
			PsiIsoElement newObject = new PsiIsoElement(this);

			// Neue ID zuteilen, Status überarbeiten
			newObject.objectGuid = Guid.NewGuid();

			// Und das Objekt zurückliefern
			return newObject;
		}

		#endregion

		#region Implementation of AECElement

		/// <summary>
		/// Das Element kann im Selektions-Modus nicht mehr veränder werden.
		/// </summary>
		/// <param name="modification"></param>
		/// <returns></returns>
		public override bool IsMutableBy(Modifications modification)
		{
			// Any selection-type flag in the mask is refused before the shape and structure flags
			// are checked.
			if ((modification & (Modifications.SelectGrapeHandle
				| Modifications.SelectBRep
				| Modifications.SelectFRep
				| Modifications.SelectRep)) != 0)
			{
				return false;
			}

			if ((modification & (Modifications.ShapeInsideOutside |
				Modifications.ShapeInsideOutsideMoisture |
				Modifications.ShapeParameter |
				Modifications.ShapeGeoRef2DMoist |
				Modifications.ShapeGeoRef2D |
				Modifications.ShapeGeoRef |
				Modifications.ShapeParameter |
				Modifications.StructureShout |
				Modifications.StructureSinsBri |
				Modifications.StructureSinsTop |
				Modifications.StructureSinsNor |
				Modifications.StructureSinsUaTop |
				Modifications.StructureSaus |
				Modifications.StructureSausAmbs2 |
				Modifications.StructureSausSubs2 |
				Modifications.StructureHopGrdflr |
				Modifications.StructureHopHight |
				Modifications.StructureHopSpac |
				Modifications.StructureUaTw)) != 0)
			{
				return false;
			}

			// Every other combination is accepted, including an empty mask.
			return true;
		}

		/// <summary>
		/// Wird vom ModifcationController gerufen wenn sich das BaseObject geändert hat.
		/// </summary>
		/// <param name="eventArgs"></param>
		public override void UpdateModified(BaseObjectEventArgs eventArgs)
		{
		}

		#endregion

		#region Translate(),Rotate() and Mirror()

		/// <summary>
		/// Das Element wird nicht verschoben, es wird nur bei Bedarf der Undo-Eintrag angelegt.
		/// </summary>
		/// <param name="translation"></param>
		/// <param name="createUndoEntry">
		/// Erzeugt den Undo-Eintrag für diese Methode.
		/// </param>
		public override void Move(Vector3 translation, bool createUndoEntry)
		{
			// Position is never changed; the undo entry only records the element's state when the
			// caller asks for it.
			if (createUndoEntry)
			{
				Document.DocUndoManager.AddElement(this);
			}
		}

		public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
		{
			if (createUndoEntry)
			{
				Document.DocUndoManager.AddOneEntry(UndoManager.UndoType.BaseObject, this, ResourceHelper.GetString(A.TF.L(21923)));
			}

			// Removing and re-inserting rebuilds the view representation from the parent's current
			// plot, since the element has no coordinates of its own to transform.
			Document.ViewManRemove(this, true);
			Document.ViewManInsert(this, true);
		}

		public override void Mirror(Vector3 center, Vector3 axis, bool createUndoEntry)
		{
			if (createUndoEntry)
			{
				Document.DocUndoManager.AddOneEntry(UndoManager.UndoType.BaseObject, this, ResourceHelper.GetString(A.TF.L(21923)));
			}

			Matrix4 transform = new Matrix4();
			transform.InitMirrored(center, axis);

			Document.ViewManRemove(this, true);
			Document.ViewManInsert(this, true);
		}

		public override void Mirror(Plane plane, bool createUndoEntry)
		{
		}

		public override void Transform(Matrix4 matrix, bool createUndoEntry)
		{
		}

		#endregion

		#region Insert2DRep() and 3DRep()

		public override void Insert2DRep(ViewMan2D viewMan)
		{
			try
			{
				// The element only appears in views whose view-specific preference matches its own
				// IsViewSpecific flag; a mismatch returns before any drawing happens.
				if (viewMan.PrefersViewSpecific) { if (!IsViewSpecific) { return; } }
				if (!viewMan.PrefersViewSpecific && IsViewSpecific) { return; }

				// Without a parent detail there is nothing to draw, because both the plot data and
				// the display settings come from the parent.
				PsiDetailElement parent = PsiDetailElement.GetParentFromPlotElement(this);

				if (parent == null) { return; }
				
				// A null plot skips the isotherm block and, through the same check below, the
				// minimum-temperature marker as well.
				PlotElementList femPlot = parent.GetFemPlot();
				if (femPlot != null)
				{
					// These settings suppress the FEM mesh and the fill colours, so the inserted
					// plot object shows isotherm lines only, coloured and lettered as the parent's
					// properties specify.
					V2DPsiThermProperties properties = new V2DPsiThermProperties();
					properties.elementScale = 1;
					properties.drawFEMElements = false;
					properties.drawFillColor = false;
					properties.fillColorTrans = 1;
					properties.drawIsotherms = true;
					properties.drawIsoWithColor = parent.PsiProps.DrawIsoColored;
					properties.drawIsoWithLettering = parent.PsiProps.DrawIsoWithLettering;
					properties.drawIsoTextHeight = parent.PsiProps.DrawIsoLetteringHeight;

					properties.drawFreeIsoLineWidth = parent.PsiProps.DrawFreeIsoLineWidth;
					properties.DrawFreeIsoWith = parent.PsiProps.DrawFreeIsoWith;
					properties.DrawFreeIsoTemp = parent.PsiProps.DrawFreeIsoTemp;
					properties.DrawFreeIsoColor = parent.PsiProps.DrawFreeIsoColor;

					V2DPsiTherm v2dPsiTherm = new V2DPsiTherm(femPlot,properties, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.OutputFlag);
					viewMan.InsertV2DObject(this, v2dPsiTherm);

					// Labels are drawn only when lettering is enabled, with one Draw_IsoTempText
					// call for each polygon in IsoLetteringList.
					if (parent.PsiProps.DrawIsoWithLettering)
					{
						// Jetzt die Texte pro Isotherme einzeichnen
						foreach (PlotIsoThermPoly isoThermPoly in femPlot.IsoLetteringList)
						{
							Draw_IsoTempText(femPlot, viewMan, isoThermPoly, parent.PsiProps);
						}
					}
				}

				if (femPlot != null)
				{
					// The marker needs all of these: an f-value calculation, a known
					// minimum-temperature position, existing results and FRsiAutoTsi switched on.
					if (parent.PsiProps.CalcType == ePsiThermTypeOfCalculation.fValue)
					{
						if (parent.PosOfMinTempInside != null)
						{
							if (parent.ResultsFValCalc != null)
							{
								if (parent.PsiProps.FRsiAutoTsi)
								{
									try
									{
										// Half-size of the marker follows the view scale, so with
										// Scale 100 the cross arms reach 0.125 from the point in x
										// and y.
										double scale = 0.00125 * viewMan.Scale;

										LineProperties lineProps = new LineProperties();
										Color orange = parent.GetFRsiColor();
										lineProps.LineColor = orange;
										lineProps.Width = 0.18f;
										Vector2 Parent_PosOfMinTempInside = parent.PosOfMinTempInside;
										Vector2 centerLeft = new Vector2(Parent_PosOfMinTempInside.x - scale, Parent_PosOfMinTempInside.y - scale);
										Vector2 centerRight = new Vector2(Parent_PosOfMinTempInside.x + scale, Parent_PosOfMinTempInside.y + scale);
										Vector2 topLeft = new Vector2(Parent_PosOfMinTempInside.x + scale, Parent_PosOfMinTempInside.y - scale);
										Vector2 bottomRight = new Vector2(Parent_PosOfMinTempInside.x - scale, Parent_PosOfMinTempInside.y + scale);
										// The two segments form an X through the minimum point,
										// one along each diagonal of the square with half-side
										// scale.
										viewMan.InsertLineSegment(this, centerLeft, centerRight, lineProps, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.OutputFlag);
										viewMan.InsertLineSegment(this, topLeft, bottomRight, lineProps, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.OutputFlag);

										// The fill uses the same colour at alpha 80 of 255, so the
										// disc behind the cross is translucent.
										Color c = Color.FromArgb(80, orange.R, orange.G, orange.B);
										FillProperties fillProps = new FillProperties(FillStyle.Solid, c);

										LineProperties arcBorder = new LineProperties();
										arcBorder.LineColor = orange;
										arcBorder.Width = 0.18f;

										Vector3 center = new Vector3(Parent_PosOfMinTempInside);
										Vector3 start = new Vector3(centerLeft);
										Vector3 end = new Vector3(centerRight);
										Vector3 normal = new Vector3(0, 0, 1);
										// The two arcs between the same diagonal corners, first
										// start to end and then end to start, together close a
										// full filled circle around the point.
										Arc3 arcPart = new Arc3(center, scale, scale, start, end, normal);
										viewMan.InsertArc3(this, arcPart, arcBorder, fillProps, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.OutputFlag);
										arcPart = new Arc3(center, scale, scale, end, start, normal);
										viewMan.InsertArc3(this, arcPart, arcBorder, fillProps, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.OutputFlag);
									}
									catch
									{
									}
								}
							}
						}
					}
				}
			}
			catch (Exception e)
			{
				// Failures are only logged and the representation stays partly inserted, while
				// errors in the marker block are swallowed by the inner catch without logging.
				Logging.Log(this, e.StackTrace, LoggingType.Production);
			}
		}

		private void Draw_IsoTempText(PlotElementList mainPlot, ViewMan2D viewMan2D, PlotIsoThermPoly isoPoly, PsiDetailProperties myProperties)
		{
			try
			{
				// The culture's own format object is changed whenever it is writable, so one
				// decimal digit stays in effect on this thread after the call.
				NumberFormatInfo local = Thread.CurrentThread.CurrentCulture.NumberFormat;
				if (!local.IsReadOnly)
				{
					local.NumberDecimalDigits = 1;
				}

				// Die Texte beginnen am ersten Knoten des Polygons
				int position = 0;

				// Jetzt in die Liste der anderen freien Isothermen gucken ... an den enstrechenden Positionen müssen
				// die Texte gestrichelt gezeichnet werden um den richtigen Wert mit Farbanteilen zu verdecken.

				List<HeatNode> alreadyDrawnNodes = new List<HeatNode>();
				// For each enabled free isotherm, the first node whose temperature matches the
				// free temperature within 0.0001 gets a label in that free colour. The node is
				// remembered so that regular labels near it are skipped later. DrawFreeIsoTemp and
				// DrawFreeIsoColor are indexed in parallel with DrawFreeIsoWith.
				for (int index = 0; index < myProperties.DrawFreeIsoWith.Length; index++)
				{
					if (myProperties.DrawFreeIsoWith[index])
					{
						foreach (HeatNode heatNode in isoPoly.nodes)
						{
							if (Math.Abs(heatNode.temperature - myProperties.DrawFreeIsoTemp[index]) < 0.0001f)
							{
								DrawIsotherme_DrawDottedText(mainPlot, viewMan2D, isoPoly, myProperties, heatNode,
									myProperties.DrawFreeIsoColor[index]);
								alreadyDrawnNodes.Add(heatNode);
								break;
							}
						}
					}
				}

				// Labelling starts at the first node. An empty node list throws here, and the
				// final catch then leaves the polygon without labels.
				HeatNode curText = isoPoly.nodes[position];
				Vector2 point0 = new Vector2(curText.X, curText.Y);

				// The starting label is left out when it would lie within 0.6 lettering heights of
				// a free-isotherm label.
				if (!IsOverlapping(myProperties, alreadyDrawnNodes, curText))
				{
					DrawIsotherme_DrawDottedText(mainPlot, viewMan2D, isoPoly, myProperties, curText, Color.Empty);
				}

				// With at least two nodes, the walk goes forward along the polygon and spaces
				// labels by projected distance on the chord from the start node to the last node.
				if (position < isoPoly.nodes.Count - 1)
				{
					HeatNode firstNode = isoPoly.nodes[position];
					HeatNode lastNode = isoPoly.nodes[isoPoly.nodes.Count - 1];
					Vector2 pointHat = new Vector2(firstNode.X, firstNode.Y);
					Vector2 p1 = new Vector2(lastNode.X, lastNode.Y);
					double length = new Line2(pointHat, p1).Length;

					// A chord of 0.0001 or less means a closed or degenerate polygon, so only the
					// start label is drawn.
					if (length > 0.0001)
					{
						// The threshold keeps 0.6 lettering heights between labels. With height
						// 2.5, a label at projected distance 1.7 moves the next threshold to 3.2,
						// so a node at 2.4 is skipped and one at 3.5 is labelled.
						double curStep = PsiDetailElement.GetProjectionParameter(point0, pointHat, p1) + (0.6 * myProperties.DrawIsoLetteringHeight);
						double curLength = myProperties.DrawIsoStepDistance;
						for (int idx = position + 1; idx < isoPoly.nodes.Count; idx++)
						{
							HeatNode curNode = isoPoly.nodes[idx];
							Vector2 p2 = new Vector2(curNode.X, curNode.Y);
							double curProt = PsiDetailElement.GetProjectionParameter(p2, pointHat, p1) * length;
							if (curProt > curStep)
							{
								if (!IsOverlapping(myProperties, alreadyDrawnNodes, curNode))
								{
									DrawIsotherme_DrawDottedText(mainPlot, viewMan2D, isoPoly, myProperties, curNode,
										Color.Empty);
								}
								curStep = curProt + (0.6 * myProperties.DrawIsoLetteringHeight);
							}
							curLength += myProperties.DrawIsoStepDistance;
						}
					}
				}
				if (position > 0)
				{
					HeatNode firstNode = isoPoly.nodes[position];
					HeatNode lastNode = isoPoly.nodes[0];
					Vector2 pointHat = new Vector2(firstNode.X, firstNode.Y);
					Vector2 p1 = new Vector2(lastNode.X, lastNode.Y);
					double length = new Line2(pointHat, p1).Length;
					if (length > 0.0001)
					{
						double curStep = PsiDetailElement.GetProjectionParameter(point0, pointHat, p1) + (0.6 * myProperties.DrawIsoLetteringHeight);
						double curLength = myProperties.DrawIsoStepDistance;
						for (int idx = position - 1; idx >= 0; idx--)
						{
							HeatNode curNode = isoPoly.nodes[idx];
							Vector2 p2 = new Vector2(curNode.X, curNode.Y);
							double curProt = PsiDetailElement.GetProjectionParameter(p2, pointHat, p1) * length;
							if (curProt > curStep)
							{
								DrawIsotherme_DrawDottedText(mainPlot, viewMan2D, isoPoly, myProperties, curNode,
									Color.Empty);
								curStep = curProt + (0.6 * myProperties.DrawIsoLetteringHeight);
							}
							curLength += myProperties.DrawIsoStepDistance;
						}
					}
				}
			}
			catch { }
		}

		/// <summary>
		/// Two labels overlap when their nodes are closer than 0.6 lettering heights in
		/// straight-line distance; with height 2.5 the limit is 1.5, so nodes at (0,0) and (1,1),
		/// about 1.414 apart, overlap. An empty list never overlaps.
		/// </summary>
		private static bool IsOverlapping(PsiDetailProperties myProperties, List<HeatNode> alreadyDrawnNodes, HeatNode curNode)
		{
			bool overlap = false;
			foreach (HeatNode aNode in alreadyDrawnNodes)
			{
				float dx = aNode.X - curNode.X;
				float dy = aNode.Y - curNode.Y;
				double v = Math.Sqrt((dx * dx) + (dy * dy));
				if (v < (0.6 * (myProperties.DrawIsoLetteringHeight)))
				{
					overlap = true;
					break;
				}
			}
			return overlap;
		}

		private void DrawIsotherme_DrawDottedText(PlotElementList mainPlot, ViewMan2D viewMan2D, PlotIsoThermPoly isoPoly,
			PsiDetailProperties myProperties, HeatNode curText, Color textColor)
		{
			TextProperties textProps = new TextProperties(typeof(PsiIsoElement), 0);

			double temp = curText.temperature;

			// Color.Empty keeps the default text colour from the properties, and the free-isotherm
			// calls pass their own colour here.
			if (textColor != Color.Empty)
			{
				textProps.TextData.Color = textColor;
			}

			// The temperature is rounded to one decimal and formatted with the current culture
			// before it is put into the localized format string.
			double temp2 = Math.Round(temp, 1);
			string temp3 = temp2.ToString();
			textProps.Text = String.Format(A.TF.L(52320), temp3);

			// Jetzt muss ich noch rauskriegen in welche Richtung das Verschieben erfolgen muss, das mache ich über die Gerade vom ersten zum
			// letzten Knoten des Isopolygons
			HeatNode startNode = isoPoly.nodes[0];
			HeatNode endNode = isoPoly.nodes[isoPoly.nodes.Count - 1];
			Vector2 start = new Vector2(startNode.X, startNode.Y);
			// The label direction comes from the chord between the polygon's first and last nodes,
			// and the normal is that chord turned 90 degrees counter-clockwise.
			Vector2 vec = new Vector2(endNode.X, endNode.Y) - start;
			vec.Normalize();
			Vector2 normal = new Vector2(-vec.y, vec.x);

			Vector2 p = new Vector2(curText.X, curText.Y);
			Vector2 nP = p + normal;
			bool onSide = ModellArea.IsPoint2Left(ref p, ref nP);
			Vector2 side = nP - p;
			Vector3 v3a = new Vector3(normal);
			Vector3 v3b = new Vector3(side);
			double dotP = Vector3.DotProduct(v3a, v3b);
			// The label counts as upside down when the side vector from IsPoint2Left points
			// opposite to the unit normal, which means a dot product of -1 within 0.0001.
			bool upsideDown = Math.Abs(1 + dotP) < 0.0001;

			textProps.Angle = Math.Atan2(side.y, side.x);
			// Upside-down labels are anchored on the left and the others on the right, each
			// vertically centred, so the text stays on one side of the node.
			if (upsideDown)
			{
				textProps.TextData.HAlign = HAlignment.Left;
				textProps.TextData.VAlign = VAlignment.Center;
			}
			else
			{
				textProps.TextData.HAlign = HAlignment.Right;
				textProps.TextData.VAlign = VAlignment.Center;
			}

			textProps.TextData.Scaled = true;

			// Box width is three text heights and the offset along the chord is a tenth of the
			// height. With height 2.5 that gives a width of 7.5 and an offset of 0.25, and the
			// offset is reversed for upside-down labels.
			double textHeight = myProperties.DrawIsoLetteringHeight;
			double width = 3.0 * textHeight;
			double scaledDistance = 0.1 * textHeight;

			if (upsideDown) { scaledDistance *= -1; }

			Vector3 pos = new Vector3(curText.X + vec.x * scaledDistance, curText.Y + vec.y * scaledDistance, 0);
			viewMan2D.InsertText(this, pos, textProps, textHeight, width, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.OutputFlag);
		}

		public override void ConstructSolidGeometry()
		{
			base.ConstructSolidGeometry();
		}

		public override void Insert3DRep(ViewMan3D viewMan)
		{

		}

		/// <summary>
		/// The parent is read directly from Parent here, while Insert2DRep asks PsiDetailElement
		/// for it.
		/// </summary>
		public override Poly2 GetPoly2D(ViewMan2D viewMan)
		{
			PsiDetailElement parent = Parent as PsiDetailElement;
			if (parent == null) { return null; }

			PlotElementList mainPlot = parent.GetFemPlot();
			if (mainPlot == null) { return null; }

			// Wenn keine Isothermen vorhanden sind
			if (mainPlot.maxT - mainPlot.minT < 0.001f) { return null; }

			return parent.GetPoly2D(viewMan);
		}
		#endregion

		#region OnReconvert...()
		public override void OnReconstructSolidGeometry()
		{
			base.OnReconstructSolidGeometry();
		}

		protected override void OnDocumentBaseObjectModified(Document sender, BaseObjectEventArgs eventArgs)
		{
			base.OnDocumentBaseObjectModified(sender, eventArgs);
		}

		#endregion

		#region UndoRedo

		public override object CloneUndo()
		{
			return new PsiIsoElement(this);
		}

		#endregion

		#region Collapsable PropertyDialog

		/// <summary>
		/// Erzeugt alle DialogPropertyPages für einen Settings/Properties-Editor.
		/// </summary>
		/// <param name="args">Wird für den Aufruf von CyDialogPageManager.AddPage(..) benötigt.</param>
		/// <returns>Referenzen werden benötigt um DataEventHandling und Collapsing einzustellen</returns>
		public override IList PreparePageDialog(CyDialogPageArgs args)
		{
			// Without a page dialog no pages are built and null is returned.
			if (args.PageDialog == null)
			{
				return null;
			}

			args.PageDialog.Text = ResourceHelper.GetString(A.TF.L(21923));

			IList pages = AddDialogPages(args);

			// The handling mode is set after the pages are added, and the same list is returned so
			// the caller can configure event handling and collapsing.
			args.PageDialog.DataEventHandling = PageEventHandlingType.OnAll;
			return pages;
		}
		#endregion

		#region Serialization

		/// <summary>
		/// ObjectVersion is set before the base call writes the element data, so saved files carry
		/// version 1 for this element.
		/// </summary>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// Versionsangabe der aktuell zu sichernden Daten setzen
			// Version 0.0.0.1 (1) = Erster Wurf
			ObjectVersion = 1;

			base.GetObjectData(info,context);
		}

		#endregion

		#region IPsiThermElement Members
		/// <summary>
		/// The element always belongs to the PsiTherm plug-in and never asks for a new calculation,
		/// because it only displays the parent's results.
		/// </summary>
		public bool IsPartOfPsiTherm { get { return true; } }
		
		public bool NewCalculationIsNecessary
		{
			get
			{
				return false;
			}
		}
		#endregion
	}
}
