/*
 * Places, draws and measures a text label in a 2D view: a font, colour, angle and alignment, plus
 * a world-sized box anchored at a position. The box dimensions are kept unscaled when the scaled
 * flag is off, and GetMappedRect and Draw multiply them by the view scale, or by 50 when no
 * ViewMan2D is available. GetMappedRect turns the local box into an aligned, rotated and
 * translated polygon, which bounding boxes, hit tests, line output and the selection frame all
 * share. Scale rebuilds the font and box relative to the factor last applied. Serialization writes
 * a versioned set of keys, and OnDeserialization recomputes the cached pixel height afterwards.
 */
#region Using directives

using System;
using System.Runtime.Serialization;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
using System.Drawing;
using System.Drawing.Text;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

using Brivelin.CyCore.Text;

#endregion

namespace Brivelin.CyCore.V2D
{
	[Serializable]
	public class V2DText : V2DObject, IDeserializationCallback
	{
		#region Declarations

		/// <summary>
		/// Anchor point of the text; the local box is rotated about it and then moved to it.
		/// </summary>
		protected Vector2 position;
		/// <summary>
		/// Unrotated local box with its top-left corner at (0,0), extending right and downward
		/// (negative y); rebuilt by UpdateRect.
		/// </summary>
		protected Poly2 rect;
		protected string text;
		protected Font theFont;
		protected Color fontColor;
		protected double angle;
		/// <summary>
		/// When false, the world sizes are multiplied by the view scale at draw and mapping time;
		/// when true, they are used as they are.
		/// </summary>
		protected bool scaled;
		/// <summary>
		/// Cached Font.GetHeight of theFont; Draw divides the per-line pixel height by it to get
		/// the on-screen font scale.
		/// </summary>
		protected float fontHeightPx;
		protected double rectHeightWC;
		protected double rectWidthWC;
		protected int lineCount;
		/// <summary>
		/// Version stamped into the stream; the deserialization constructor reads the text modifier
		/// only from version 2 and the scale factor only from version 3.
		/// </summary>
		protected int objectVersion;
		protected HAlignment hAlign;
		protected VAlignment vAlign;
		protected V2DTextModifier textModifier;
		/// <summary>
		/// Converts inch-based DPI measurements to millimetres in GetTextBoxDIN.
		/// </summary>
		const float MillimetersPerInch = 25.4f;
		private const int CurrentObjectVersion = 3;

		#endregion // Declarations

		#region Construction

		public V2DText(Vector2 pos, string text, Font font, double worldHeight, double worldWidth,
			double angle, Color color, int lineCount,
			V2DObjectBehaviorFlags behaviorFlags)
			: this(pos, text, font, worldHeight, worldWidth, false, angle, color, lineCount, HAlignment.Left, VAlignment.Top, behaviorFlags, V2DObject.DefaultPriority)
		{
		}

		public V2DText(Vector2 pos, string text, Font font, double worldHeight, double worldWidth,
			double angle, Color color, int lineCount,
			V2DObjectBehaviorFlags behaviorFlags, int priority)
			: this(pos, text, font, worldHeight, worldWidth, false, angle, color, lineCount, HAlignment.Left, VAlignment.Top, behaviorFlags, priority)
		{
		}

		public V2DText(Vector2 pos, string text, Font font, double worldHeight, double worldWidth,
			bool scaled, double angle, Color color, int lineCount,
			HAlignment hAlign, VAlignment vAlign, V2DObjectBehaviorFlags behaviorFlags, int priority)
			: base(behaviorFlags, priority)
		{
			// New objects always carry the current version, so GetObjectData writes every key that
			// the deserialization constructor can read.
			objectVersion = CurrentObjectVersion;

			position = new Vector2(pos);
			this.text = text;
			this.theFont = font;
			this.angle = angle;
			this.scaled = scaled;
			fontHeightPx = font.GetHeight();
			rectHeightWC = worldHeight;
			rectWidthWC = worldWidth;
			fontColor = color;
			this.lineCount = lineCount;
			// A count of zero or less would divide by zero in Draw and GetMappedRect, so it is
			// clamped to one line.
			if (this.lineCount <= 0)
			{
				this.lineCount = 1;
			}
			this.hAlign = hAlign;
			this.vAlign = vAlign;

			// Builds the local box from the world height and width just assigned; it must run
			// after they are set.
			UpdateRect();
			textModifier = null;
		}

		public V2DText(V2DText source) : base(source)
		{
			objectVersion = source.objectVersion;
			position = new Vector2(source.position);
			// The font is cloned and the modifier copied, so disposing or changing the copy's font
			// or modifiers does not affect the source.
			text = (string)(source.text.Clone());
			theFont = (Font)source.theFont.Clone();
			angle = source.angle;
			scaled = source.scaled;
			fontHeightPx = source.fontHeightPx;
			rectHeightWC = source.rectHeightWC;
			rectWidthWC = source.rectWidthWC;
			fontColor = source.fontColor;
			lineCount = source.lineCount;
			hAlign = source.hAlign;
			vAlign = source.vAlign;

			rect = new Poly2(source.rect);
			if (source.TextModifier != null)
			{
				textModifier = new V2DTextModifier(source.TextModifier);
			}
			// Carries the factor already applied, so a later Scale on the copy stays relative to
			// the same base size.
			currentScaleFactor = source.currentScaleFactor;
		}

		#endregion // Construction

		#region Serialization

		protected V2DText(SerializationInfo info,
			StreamingContext context) : base(info, context)
		{
			position = (Vector2)info.GetValue("position", typeof(Vector2));
			rect = (Poly2)info.GetValue("rect", typeof(Poly2));
			text = (string)info.GetValue("text", typeof(string));
			theFont = (Font)info.GetValue("theFont", typeof(Font));
			fontColor = (Color)info.GetValue("fontColor", typeof(Color));
			angle = (double)info.GetValue("angle", typeof(double));
			lineCount = (int)info.GetValue("lineCount", typeof(int));
			
			// reserved for mapmode
			int mapmodeReserved = (int)info.GetValue("mapmodeReserved", typeof(int));

			rectHeightWC = (double)info.GetValue("rectHeightWC", typeof(double));
			rectWidthWC = (double)info.GetValue("rectWidthWC", typeof(double));
			if (mapmodeReserved == 0)
			{
				objectVersion = (int)info.GetValue("objectVersion", typeof(int));
				hAlign = (HAlignment)info.GetValue("hAlign", typeof(HAlignment));
				vAlign = (VAlignment)info.GetValue("vAlign", typeof(VAlignment));
				scaled = (bool)info.GetValue("scaled", typeof(bool));
			}
			else
			{
				// Older streams may not contain a "scaled" entry, so the key is looked for first
				// and the flag defaults to false when it is missing.
				try
				{
					bool found = false;
					SerializationInfoEnumerator enumerator = info.GetEnumerator();
					while (enumerator.MoveNext())
					{
						if (string.Compare(enumerator.Name, "scaled") == 0)
						{
							found = true;
							break;
						}
					}
					if (found)
					{
						scaled = (bool)info.GetValue("scaled", typeof(bool));
					}
					else
					{
						scaled = false;
					}
				}
				catch
				{
					scaled = false;
				}
			}

			// Check the version number and read your values.
			if (objectVersion >= 2)
			{
				textModifier = (V2DTextModifier)info.GetValue("textModifier", typeof(V2DTextModifier));
			}

			if (objectVersion >= 3)
			{
				// For older versions the field initializer's 1.0 stays in place.
				currentScaleFactor = info.GetDouble("currentScaleFactor");
			}
		}

		#endregion // Serialization

		#region Other

		private static float GetFontHeightCorrectionFactor(Font font)
		{
			int lineSpacing = font.FontFamily.GetLineSpacing(font.Style);
			int cellAscent = font.FontFamily.GetCellAscent(font.Style);
			return font.Size * lineSpacing / cellAscent;
		}

		/// <summary>
		/// Ratio of the family's line spacing to its cell ascent in design units; for example, 2400
		/// / 2000 gives 1.2. The nHeight value read here does not enter the result.
		/// </summary>
		public static float GetFontHeightFactorDIN(Font font)
		{
			//get normal size
			float nHeight = font.GetHeight();

			int LineSpacing = font.FontFamily.GetLineSpacing(font.Style);
			int CellAscent = font.FontFamily.GetCellAscent(font.Style);
			return (float)LineSpacing / (float)CellAscent;
		}

		/// <summary>
		/// Subtracts the leading (line spacing minus em height) from the ascent before dividing.
		/// For example, spacing 2400, em 2048 and ascent 1900 give a leading of 352, and 2400 /
		/// 1548 ≈ 1.55.
		/// </summary>
		public static float GetFontHeightFactorDINOnUpperCase(Font font)
		{
			//get normal size
			float nHeight = font.GetHeight();

			int LineSpacing = font.FontFamily.GetLineSpacing(font.Style);
			int CellAscent = font.FontFamily.GetCellAscent(font.Style);
			int CellDescent = font.FontFamily.GetCellDescent(font.Style);

			int EmHeight = font.FontFamily.GetEmHeight(font.Style);

			int Leading = LineSpacing - EmHeight;
			return (float)LineSpacing / (float)(CellAscent - Leading);
		}

		public static bool GetTextBoxDIN(Graphics g, Font font, string text,
			ref double height, ref double width)
		{
			// Overload for callers that do not need the DIN factor; it is written into a throwaway
			// local.
			double dummy = 1d;
			return GetTextBoxDIN(g, font, text, ref height, ref width, ref dummy);
		}

		public static bool GetTextBoxDIN(Graphics g, Font font, string text,
			ref double height, ref double width, ref double fontFactorDIN)
		{
			// Measures in device pixels, converts to millimetres through the DPI, scales by the
			// DIN factor, then converts to metres. For example, 96 px at 96 DPI is 25.4 mm; times
			// 1.2 it is 30.48 mm, or 0.03048 m. The method always returns true.
			SizeF size = g.MeasureString(text, font);
			width = size.Width / g.DpiX * MillimetersPerInch;
			height = size.Height / g.DpiY * MillimetersPerInch;
			fontFactorDIN = GetFontHeightFactorDIN(font);
			width *= fontFactorDIN;
			height *= fontFactorDIN;

			// calc to Meter
			height = height / 1000;
			width = width / 1000;

			return true;
		}

		public static string GetOutputText(string text, Document document, IView view)
		{
			// Text without any "$" is returned unchanged, without enumerating the variables.
			if (text.IndexOf("$") < 0)
			{
				return text;
			}
			string outputText = text;

			ITextVariableEnumerator enumerator = DrawUtil.GlobalTextVariables.GetEnumerator();
			try
			{
				// Keys are replaced in enumeration order, so text inserted by one variable's value
				// can itself be matched by a later key.
				while (enumerator.MoveNext())
				{
					TextVariable textVariable = enumerator.Current;
					if (outputText.Contains(textVariable.Key))
					{
						outputText = outputText.Replace(textVariable.Key, textVariable.GetValue(new CoreTextVariableArgs(document, view)));
					}
				}
			}
			finally
			{
				// The enumerator is disposed only if it implements IDisposable, even when GetValue
				// throws.
				IDisposable disposable = enumerator as IDisposable;
				if (disposable != null)
				{
					disposable.Dispose();
				}
			}
			return outputText;
		}

		public static int GetLineCount(string text)
		{
			// Splits on Environment.NewLine and keeps empty parts. An empty string counts as 1
			// line, one separator gives 2, and a trailing newline adds an empty line to the count.
			return text.Split(new string[] { Environment.NewLine }, StringSplitOptions.None).Length;
		}

		#endregion

		#region Interface Implementation

		/// <summary>
		/// The box comes from GetMappedRect, so it includes alignment, rotation and any
		/// super/subscript growth. The viewMap argument is not used.
		/// </summary>
		public override V2DBoundingBox GetBoundingBox(ViewMan2D viewMan, ViewMap2D viewMap)
		{
			if (rect == null)
			{
				return null;
			}
			Poly2 mappedRect = GetMappedRect(viewMan);
			if (mappedRect != null)
			{
				return new V2DBoundingBox(mappedRect.GetBBox());
			}
			return null;
		}

		public override V2DBoundingBox GetDrawingRect(ViewMan2D viewMan, ViewMap2D viewMap)
		{
			return GetBoundingBox(viewMan, viewMap);
		}

		/// <summary>
		/// Returns null for hidden objects unless they draw only when selected. The polygon is
		/// mapped with the active view map's ViewMan, not a caller-supplied one.
		/// </summary>
		public override Line2List GetLines()
		{
			if (!Visible && !DrawSelectedOnly)
			{
				return null;
			}

			Line2List lines = new Line2List();
			Poly2 polyRect = GetMappedRect(Application.ActiveViewMap.ViewMan as ViewMan2D);
			for (int i = 1; i < polyRect.PointCount; ++i)
			{
				lines.Add(new Line2(polyRect.Points[i - 1], polyRect.Points[i]));
			}
			// A closed polygon also gets the segment from its last point back to its first.
			if (polyRect.Closed)
			{
				lines.Add(new Line2(polyRect.Points[polyRect.PointCount - 1], polyRect.Points[0]));
			}

			return lines;
		}

		public override BaseObject CreateBaseObject(ViewMan2D viewMan2D)
		{
			if (viewMan2D == null)
			{
				throw new BaseArgumentNullException("viewMan2D");
			}
			if (viewMan2D.ViewManDoc == null)
			{
				throw new BaseNullReferenceException("viewMan2D.ViewManDoc");
			}

			if (DontSaveToSymbol)
			{
				return null;
			}
			if (viewMan2D[0].View == null)
			{
				return null;
			}

			TextProperties textProps = null;
			// Reuses the text properties of an owning BText when there is one; otherwise new
			// properties are built from this object.
			BText refText = owner as BText;
			if (refText != null)
			{
				textProps = new TextProperties(refText.TextProps);
			}
			else
			{
				textProps = new TextProperties(typeof(BText), 0, this);
			}

			Brivelin.CyMath.Vector2 location = position;

			// The position is converted with ViewManCtoWC before the BText is created at it.
			Vector3 pos_WC_v3 = viewMan2D.ViewManCtoWC(new Brivelin.CyMath.Vector3(location));

			BText theText = new BText(viewMan2D.ViewManDoc, viewMan2D[0].View,
				true, pos_WC_v3, textProps);

			textProps.Dispose();
			return theText;
		}

		public override void Draw(ViewMap2D viewMap,
			Graphics graphics, V2DObjectDrawingFlags drawingFlags)
		{
			if (!Visible)
			{
				return;
			}

			// Highlight-only objects with an owner are drawn only while that owner is highlighted.
			// Selected-only objects are not drawn here, since DrawSelected draws them; a
			// highlight-only object with no owner falls through and is drawn.
			if (DrawSelectedOnly || DrawHighlightedOnly)
			{
				if (DrawHighlightedOnly && owner != null)
				{
					if (!owner.IsHighlighted)
					{
						return;
					}
				}
				else if (DrawSelectedOnly)
				{
					return;
				}
			}

			double scale = 50.0;
			ViewMan2D man = viewMap.ViewMan as ViewMan2D;
			if (man != null)
			{
				scale = man.Scale;
			}

			double height = rectHeightWC;
			double width = rectWidthWC;

			// Unscaled text stores its size per unit of view scale. For example, a height of 0.2
			// at scale 50 spans 10 world units.
			if (!scaled)
			{
				height *= scale;
				width *= scale;
			}

			Point origin = viewMap.ViewManCtoDC(position);

			Point p2 = viewMap.ViewManCtoDC(new Vector2((position.x + width), position.y - height));


			if (lineCount <= 0)
			{
				lineCount = 1;
			}
			// Pixel height of the box in device coordinates, split evenly across lines. For
			// example, 60 px over 3 lines is 20 px per line. Below 1 px nothing is drawn.
			int textHeight = (p2.Y - origin.Y) / lineCount;

			if (textHeight < 1)
			{
				return;
			}

			StringFormat sF = new StringFormat();
			sF.Alignment = StringAlignment.Near;
			if (hAlign == CyGUI.Drawing.HAlignment.Center)
			{
				sF.Alignment = StringAlignment.Center;
			}
			else if (hAlign == CyGUI.Drawing.HAlignment.Right)
			{
				sF.Alignment = StringAlignment.Far;
			}
			sF.LineAlignment = StringAlignment.Near;
			if (vAlign == CyGUI.Drawing.VAlignment.Center)
			{
				sF.LineAlignment = StringAlignment.Center;
			}
			else if (vAlign == CyGUI.Drawing.VAlignment.Bottom)
			{
				sF.LineAlignment = StringAlignment.Far;
			}

			Color drawColor = fontColor;
			// Highlighting replaces the colour first; Pale is then applied to whichever colour
			// results.
			if (Brivelin.PrilaZo.FlagSet.AllFlagsSet(drawingFlags, V2DObjectDrawingFlags.Highlighted))
			{
				drawColor = DrawUtil.HighlightColor;
			}
			if (Brivelin.PrilaZo.FlagSet.AllFlagsSet(drawingFlags, V2DObjectDrawingFlags.Pale))
			{
				drawColor = DrawUtil.PaleColorFrom(drawColor);
			}

			using (SolidBrush currentBrush = new SolidBrush(drawColor))
			{
				GraphicsState gp = graphics.Save();
				Matrix m = graphics.Transform;
				int xorigin = 0;
				int yorigin = 0;
				if (m != null)
				{
					// The existing transform is replaced below, so only its translation offset is
					// carried over into the new matrix; its scale and rotation are not.
					xorigin = (int)graphics.Transform.OffsetX;
					yorigin = (int)graphics.Transform.OffsetY;
				}
				try
				{
					m = new Matrix();
					// When printing, the font is scaled by the DIN factor, divided further by
					// scale/50 for scaled text. On screen, it is scaled so one line fills the
					// per-line pixel height: 20 px over a cached 16 px font height gives 1.25.
					if (Application.IsPrinting)
					{
						float fontFactorDIN = 1.0f;
						if (!scaled)
						{
							fontFactorDIN = GetFontHeightFactorDIN(theFont);
						}
						else
						{
							fontFactorDIN = GetFontHeightFactorDIN(theFont) * (float)(50.0 / scale);
						}
						m.Scale(fontFactorDIN, fontFactorDIN, MatrixOrder.Prepend);
					}
					else
					{
						float nPixFactor = textHeight / fontHeightPx;
						m.Scale(nPixFactor, nPixFactor, MatrixOrder.Prepend);
					}
					// The angle is in radians; 2π − angle is converted to degrees. For example,
					// π/2 becomes 270°, which in the y-down device space turns the text
					// counterclockwise by the world angle.
					m.Rotate((float)Util.RadiansToDegrees((2.0 * Math.PI) - angle), MatrixOrder.Append);
					m.Translate(origin.X + xorigin, origin.Y + yorigin, MatrixOrder.Append);

					graphics.Transform = m;
					graphics.TextRenderingHint = TextRenderingHint.AntiAliasGridFit;

					// A view stored in tag takes precedence over the view map's own view when
					// resolving text variables.
					IView view = (tag as IView);
					if (view == null)
					{
						view = viewMap.View;
					}

					if (TextModifier == null)
					{
						graphics.DrawString(GetOutputText(text, viewMap.View.Document, view), theFont, currentBrush, 0, 0, sF);
						return;
					}

					V2DTextModificationList modifications = TextModifier.Modifications;
					if (modifications != null)
					{
						if ((modifications.Count > 0) && (modifications[0] != null))
						{
							// Only the first modification is drawn. The stored text (without
							// variable substitution) is split at its StartIndex into a prefix, one
							// modified character and a suffix; for example, "H2O" at index 1 gives
							// "H", "2" and "O".
							int textIndex = modifications[0].StartIndex;
							V2DTextModificationType textMod = modifications[0].ModificationType;
							double textModScale = modifications[0].Scale;

							// Get first part
							string firstText = text.Substring(0, Util.Min(textIndex, text.Length));
							string secondText = null, thirdText = null;
							if (text.Length > textIndex)
							{
								secondText = text.Substring(textIndex, 1);
							}
							if (text.Length > (textIndex + 1))
							{
								thirdText = text.Substring(textIndex + 1, text.Length - (textIndex + 1));
							}

							PointF stringPos = new PointF(0, 0);

							graphics.DrawString(firstText, theFont, currentBrush, 0, 0, sF);

							float adjust = 0;
							if (secondText != null)
							{
								SizeF size = graphics.MeasureString(firstText, theFont, stringPos, sF);
								stringPos.X = stringPos.X + size.Width;
								if (sF.Alignment == StringAlignment.Center)
								{
									// With centred alignment the advance is halved, plus one
									// pixel, because each piece is itself centred on its x
									// coordinate.
									stringPos.X = (stringPos.X / 2.0f) + 1;
								}
								float scaleSize = theFont.Size;
								scaleSize *= (float)textModScale;

								Font scaleFont = new Font(theFont.Name, scaleSize, theFont.Style, theFont.Unit, 0);
								if (textMod == V2DTextModificationType.Subscript)
								{
									float fontH = scaleFont.GetHeight();
									// Vertical offset in pixels from a point height; for example,
									// a 12-unit height at 96 DPI gives 96 × 12 / 72 = 16 px down.
									// Superscript uses half of the base font's height, negated to
									// move up.
									adjust = (graphics.DpiY * (fontH / 72));
								}
								else if (textMod == V2DTextModificationType.Superscript)
								{
									float fontH = theFont.GetHeight();
									adjust = -(graphics.DpiY * ((fontH * 0.5f) / 72));
								}
								else if (textMod == V2DTextModificationType.ReScale)
								{
									adjust = 0;
								}

								graphics.DrawString(secondText, scaleFont, currentBrush, stringPos.X, adjust, sF);
							}

							if (thirdText == null)
							{
								return;
							}

							PointF thirdPos = new System.Drawing.PointF(stringPos.X, adjust);
							// The suffix is placed after the modified character's width, which is
							// measured with the base font rather than the scaled one.
							stringPos.X = stringPos.X + (graphics.MeasureString(secondText, theFont, thirdPos, sF).Width);
							graphics.DrawString(thirdText, theFont, currentBrush, stringPos.X, 0, sF);
							return;
						}
					}

					graphics.DrawString(GetOutputText(text, viewMap.View.Document, view), theFont, currentBrush, 0, 0, sF);
				}
				finally
				{
					// Restoring the saved state undoes the transform and rendering hint on every
					// path, including the early returns.
					graphics.Restore(gp);
				}
			}
		}

		public override void DrawSelected(ViewMap2D viewMap, Graphics graphics)
		{
			//draw a box arround the text

			if (!Visible && !DrawSelectedOnly)
			{
				return;
			}

			// Objects marked to draw normally keep their own colour for both the frame and the
			// text.
			Color boxColor = (DrawAlwaysNormal) ? fontColor : Application.Settings.Selection.SelectionColor;

			Poly2 polyRect = GetMappedRect(viewMap.ViewMan as ViewMan2D);

			using (Pen boxPen = new Pen(boxColor, 1))
			{
				// Walks the four corners of the mapped box and joins the last back to the first.
				for (int p = 0; p < 4; p++)
				{
					int pNext = p + 1;
					if (pNext > 3)
					{
						pNext = 0;
					}
					Point pt1 = viewMap.ViewManCtoDC(polyRect.Points[p]);
					Point pt2 = viewMap.ViewManCtoDC(polyRect.Points[pNext]);
					graphics.DrawLine(boxPen, pt1, pt2);
				}
			}

			// The text is redrawn in the frame colour by swapping fontColor temporarily, because
			// Draw always reads the field.
			Color tmpColor = fontColor;
			fontColor = boxColor;

			Draw(viewMap, graphics, V2DObjectDrawingFlags.None);

			fontColor = tmpColor;
		}

		public override bool SnapToPoint(ViewMap2D viewMap,
			Vector2 point, Vector2 snapPoint,
			double distance)
		{
			return false;
		}

		public override bool SnapToLine(ViewMap2D viewMap, Vector2 point,
			Line2 snapLine, Vector2 snapPoint, double distance)
		{
			// not availlable
			return false;
		}

		public override bool SelectByPoint(ViewMap2D viewMap, Vector2 point,
			ref double distance)
		{
			// check if point is in text bounding rect

			Poly2 polyRect = GetMappedRect(viewMap.ViewMan as ViewMan2D);
			// Hit testing uses the same aligned and rotated box that is drawn. The distance
			// argument is left unchanged.
			if (polyRect != null)
			{
				return polyRect.IsPointInside(point);
			}
			else
			{
				return false;
			}
		}

		public override bool SelectByRect(ViewMap2D viewMap,
			BBox2 rect, ref double distance)
		{
			//not available
			return false;
		}

		public override object Clone()
		{
			return new V2DText(this);
		}

		public override void Transform(Matrix4 matrix)
		{
			// Only the anchor point is transformed; the box size and font are unchanged, so
			// scaling in the matrix does not resize the text.
			position.Transform(matrix);

			Vector3 scale = new Vector3();
			Vector3 shear = new Vector3();
			Vector3 rotation = new Vector3();
			Vector3 translation = new Vector3();

			bool result = Matrix4.Decompose(matrix, scale, shear, rotation, translation);

			// A z rotation adds 2π − rz to the angle, which mirrors the sign flip that Draw
			// applies. For example, rz = π/2 adds 3π/2.
			if (!Util.NearZero(rotation.z))
			{
				angle += ((2 * Math.PI) - rotation.z);
			}
		}

		public override void GetObjectData(SerializationInfo info,
			StreamingContext context)
		{
			// The current version is stamped before writing so the stream contains every key read
			// for that version.
			objectVersion = CurrentObjectVersion;

			// Serialize from the base class, first.
			base.GetObjectData(info, context);

			// Add your values.
			//
			// NOTE: Do not change the string for the keywords, the types or the order in which you add them
			// as long as there are customer versions available where they are already used.
			info.AddValue("position", position);
			info.AddValue("rect", rect);
			info.AddValue("text", text);
			info.AddValue("theFont", theFont);
			info.AddValue("fontColor", fontColor);
			info.AddValue("angle", angle);
			info.AddValue("lineCount", lineCount);

			// reserved for mapmode
			info.AddValue("mapmodeReserved", 0);
			info.AddValue("rectHeightWC", rectHeightWC);
			info.AddValue("rectWidthWC", rectWidthWC);
			info.AddValue("scaled", scaled);

			info.AddValue("objectVersion", objectVersion);
			info.AddValue("hAlign", hAlign);
			info.AddValue("vAlign", vAlign);
			info.AddValue("textModifier", textModifier);
			info.AddValue("currentScaleFactor", currentScaleFactor);
		}

		public void OnDeserialization(object sender)
		{
			// After everything is deserialized in this instance,
			// this method gets called.

			if (theFont != null)
			{
				// fontHeightPx is not serialized, so it is rebuilt from the restored font once
				// deserialization completes.
				fontHeightPx = theFont.GetHeight();
			}
		}

		#endregion // Interface Implementation

		public Vector2 Position
		{
			get { return position; }
		}

		public string Text
		{
			get { return text; }
		}

		public Font TheFont
		{
			get { return theFont; }
		}

		public Color FontColor
		{
			get { return fontColor; }
		}

		public double Angle
		{
			get { return angle; }
		}

		public bool Scaled
		{
			get { return scaled; }
		}

		public double WorldHeight
		{
			get { return rectHeightWC; }
		}

		public double WorldWidth
		{
			get { return rectWidthWC; }
		}

		public int LineCount
		{
			get { return lineCount; }
		}

		public HAlignment HAlign
		{
			get { return hAlign; }
		}

		public VAlignment VAlign
		{
			get { return vAlign; }
		}

		public V2DTextModifier TextModifier
		{
			get { return textModifier; }
			set { textModifier = value; }
		}

		/// <summary>
		/// Factor that the current font and box already reflect relative to their original size, so
		/// Scale takes absolute factors.
		/// </summary>
		double currentScaleFactor = 1.0;

		public void Scale(double scaleFactor)
		{
			if (theFont == null)
			{
				return;
			}
			// The requested factor is applied relative to the one already in effect. For example,
			// going from 2 to 3 resizes by 1.5, and a repeated 2 is ignored.
			double factor = scaleFactor / currentScaleFactor;
			if (Util.NearEqual(factor, 1.0))
			{
				return;
			}
			currentScaleFactor = scaleFactor;

			TextData td = new TextData(theFont, fontColor,
				scaled, rectHeightWC, hAlign, vAlign);
			td.Height *= (float)factor;
			td.WorldHeight *= factor;

			// The old font is disposed and replaced, so any caller holding the value returned by
			// TheFont is left with a disposed font.
			theFont.Dispose();
			theFont = td.CreateFont();
			fontHeightPx = theFont.GetHeight();

			Form form = null;
			IView view = Application.ActiveView;
			if (view != null)
			{
				form = view.ViewMap.ViewForm;
			}
			else
			{
				form = Application.MDIForm;
			}
			// The box is re-measured against the active view's form, or the MDI form if there is
			// no active view. The result is written straight into the world height and width
			// fields.
			if (form != null)
			{
				Graphics g = form.CreateGraphics();
				double dummy = 1.0;
				bool success = GetTextBoxDIN(g, theFont, text, ref rectHeightWC, ref rectWidthWC, ref dummy);
				g.Dispose();
				// Scaled text keeps the measured aspect ratio but takes its height from the DIN
				// factor times the scaled world height. For example, a ratio of 0.2 and a height
				// of 0.004 give a width of 0.02.
				if (scaled)
				{
					double ratio = rectHeightWC / rectWidthWC;
					rectHeightWC = dummy * td.WorldHeight;
					rectWidthWC = rectHeightWC / ratio;
				}
			}
			else
			{
				// Without a form to measure on, only the width is scaled; the height is left as it
				// was.
				rectWidthWC *= factor;
			}

			UpdateRect();
		}

		private void UpdateRect()
		{
			if (rect == null)
			{
				rect = new Poly2();
			}
			else
			{
				// An existing four-point rect is updated in place; any other point count is
				// cleared and rebuilt.
				if (rect.Points.Count != 4)
				{
					rect.Points.Clear();
				}
			}
			if (rect.Points.Count == 4)
			{
				rect.Points[0].SetValues(0, 0);
				rect.Points[1].SetValues(0, -rectHeightWC);
				rect.Points[2].SetValues(rectWidthWC, -rectHeightWC);
				rect.Points[3].SetValues(rectWidthWC, 0);
			}
			else
			{
				rect.Points.Add(new Vector2(0, 0));
				rect.Points.Add(new Vector2(0, -rectHeightWC));
				rect.Points.Add(new Vector2(rectWidthWC, -rectHeightWC));
				rect.Points.Add(new Vector2(rectWidthWC, 0));
			}
			rect.Closed = true;
		}

		private Poly2 GetMappedRect(ViewMan2D viewMan)
		{
			double scale = 50.0;
			if (viewMan != null)
			{
				scale = viewMan.Scale;
			}

			Poly2 polyRect = null;

			if (TextModifier != null)
			{
				bool superScript = false;
				bool subscript = false;
				double modOffset = 0;
				// Each super/subscript grows the box by line height × scale, keeping the largest
				// such value. For example, a height of 10 over 2 lines with a 0.6 subscript adds
				// 3, giving 13. A rescale above 1 adds half its value on both sides: 1.5 adds 3.75
				// twice.
				double lineHeight = rectHeightWC / lineCount;

				foreach (V2DTextModification modification in TextModifier.Modifications)
				{
					if (modification != null)
					{
						if (modification.ModificationType == V2DTextModificationType.Subscript)
						{
							subscript = true;
							modOffset = Util.Max(modOffset, (lineHeight * modification.Scale));
						}
						else if (modification.ModificationType == V2DTextModificationType.Superscript)
						{
							superScript = true;
							modOffset = Util.Max(modOffset, (lineHeight * modification.Scale));
						}
						else if (modification.ModificationType == V2DTextModificationType.ReScale && modification.Scale > 1.0)
						{
							superScript = true;
							subscript = true;
							modOffset = Util.Max(modOffset, (lineHeight * modification.Scale) * .5);
						}
					}
				}
				double newHeight = rectHeightWC;
				double newWidth = rectWidthWC;
				if (superScript)
				{
					newHeight += modOffset;
				}
				if (subscript)
				{
					newHeight += modOffset;
				}

				polyRect = new Poly2();
				polyRect.Points.Add(new Vector2(0, 0));
				polyRect.Points.Add(new Vector2(0, -newHeight));
				polyRect.Points.Add(new Vector2(newWidth, -newHeight));
				polyRect.Points.Add(new Vector2(newWidth, 0));
				polyRect.Closed = true;
			}

			if (polyRect == null)
			{
				polyRect = new Poly2(rect);
			}
			// The same 50 default as Draw applies when no ViewMan2D is given.
			if (scaled == false)
			{
				polyRect.Scale(scale, scale);
			}

			// align the box
			BBox2 bBox = polyRect.GetBBox();
			// Alignment shifts the box relative to the anchor before rotation. For example, a
			// width of 40 centred moves it left by 20; Bottom moves it up by its full height.
			if (hAlign == HAlignment.Center)
			{
				polyRect.Translate(-bBox.Width * 0.5, 0);
			}
			else if (hAlign == HAlignment.Right)
			{
				polyRect.Translate(-bBox.Width, 0);
			}
			if (vAlign == VAlignment.Center)
			{
				polyRect.Translate(0, bBox.Height * 0.5);
			}
			else if (vAlign == VAlignment.Bottom)
			{
				polyRect.Translate(0, bBox.Height);
			}

			// then transform
			polyRect.Rotate(angle);
			polyRect.Translate(position.x, position.y);

			return polyRect;
		}
	}
}
