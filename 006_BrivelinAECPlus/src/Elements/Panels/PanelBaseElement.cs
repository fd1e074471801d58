/*
 * Builds and maintains a panel element as a single beam-like node in an NC tree, whose
 * cross-section polygon is chosen from the panel's width, height and cross-section type. The
 * constructors and UpdateFootPrint both take their profile from GetCrossPolys, which dispatches to
 * a family of polygon builders that all draw downward from y = 0 and then shift the result so it
 * is centred vertically on the axis. ConstructSolidGeometry turns the tree into renderable solids.
 * UpdateEvents cuts openings of a wall into those solids as difference nodes and then rebuilds
 * them. GetVisualizationObject wraps the base scene node and can add red and blue square marks on
 * the top and bottom faces.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Diagnostics;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using System.Runtime.InteropServices;

using CyNcStruct = Brivelin.CyNcStruct;
using CyMath = Brivelin.CyMath;
using MeltaBex = Brivelin.MeltaBex;
using CySolid = Brivelin.CySolid;
using CyCore = Brivelin.CyCore;
using CyUtil = Brivelin.PrilaZo; 
using CyAEC = Brivelin.CyAEC;
using CyGUI = Brivelin.CyGUI;
using Infragistics.Win;
using Brivelin.PrilaZo.Attributes;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.CyCore;
using Brivelin.CyAEC.Elements;
using Brivelin.CyMath;
using Brivelin.CySolid;
using Brivelin.CySolid.Collections;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.AECPlus.Elements.Common;

namespace Brivelin.AECPlus.Elements.Panels
{
    /// <summary>
    /// Serializable through the SerializationInfo constructor and GetObjectData below, both of
    /// which only delegate to the base class, so the element adds no persisted fields of its own.
    /// </summary>
    [Serializable()]
    public class PanelBaseElement : AECNcNodeElement
    {
        public PanelBaseElement(Document doc, PanelBaseElementProperties properties)
            : base(doc, properties, true)
        {
            // Tags the root node with type 10401, the same value the axis-building constructor
            // assigns, so both construction paths produce nodes of one type.
            Bough.Typ = 10401;
        }
        public PanelBaseElement(Document doc, Matrix34 globalMatrix, double axisLen, PanelBaseElementProperties properties)
            : base(doc, properties, true)
        {
            // An axis shorter than 1E-4 is treated as unset and replaced by the properties'
            // Length; for example, an axisLen of 0 with Length 2.5 gives a 2.5-long axis.
            if (axisLen < (1E-4))
                axisLen = properties.Length;

            // The two axis points are the local origin and the point axisLen along the matrix's
            // local X, both mapped into global coordinates.
            Vector3List axisPoints = new Vector3List();

            axisPoints.Add(globalMatrix.MultPointX(0));
            int p1 = axisPoints.Add(globalMatrix.MultPointX(axisLen));

            NcTree tree = new NcTree();
            // GetCrossPolys reads PanelProperties, which depends on the properties the base
            // constructor has already stored, so this call only works after the base constructor
            // has run.
            Poly2List koords = this.GetCrossPolys();

            // Only the first cross polygon is used as the extruded profile; the node becomes the
            // element's Bough and belongs to the new tree's root.
            Bough = tree.Root.CreateBeamNode(true, properties.Name, globalMatrix, axisLen, axisPoints, koords[0], 1);
            Bough.Typ = 10401;
        }

        public PanelBaseElement(PanelBaseElement src) : base(src)
        {
        }

        /// <summary>
        /// Gives the copy a fresh Guid so it exists as a separate object, unlike CloneUndo, which
        /// keeps the original identity for undo snapshots.
        /// </summary>
        public override object Clone()
        {
            var result = new PanelBaseElement(this);
            result.objectGuid = Guid.NewGuid();
            return result;
        }

        public override object CloneUndo()
        {
            // Keeps the source Guid so that restoring from undo reinstates the same object rather
            // than a new one.
            return new PanelBaseElement(this);
        }

        public PanelBaseElement(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

        [AssignableProperty(typeof(ResourceHelper), "strPanelProperties", AssignablePropertyType.AECObject)]
        public PanelBaseElementProperties PanelProperties
        {
            get
            {
                // Returns null when the stored properties are not a PanelBaseElementProperties,
                // because the result is cast with as; every geometry method below dereferences
                // this without a check.
                return this.Properties.GetTypedObject(typeof(PanelBaseElementProperties)) as PanelBaseElementProperties;
            }
        }



        protected override void OnBaseObjectNotification(BaseObjectEventArgs eventArgs)
        {
            base.OnBaseObjectNotification(eventArgs);

            // Only attribute changes and document insertions coming from the parent are handled
            // here; geometry changes coming from a wall are handled in the else branch.
            if ((eventArgs.Description == BaseObjectEventDescription.AttributeChanged) ||
                (eventArgs.Description == BaseObjectEventDescription.ObjectDocInserted))
            {
                // Applies when this element lives in an NC tree but its parent does not. In that
                // case the parent that still lists this element as a child drops its reference,
                // and the element is removed from the document.
                if ((this.Parent == eventArgs.Sender) && this.IsTreeElement && !this.Parent.IsTreeElement)
                {
                    AECElement elem = this.Parent as AECElement;
                    if ((elem != null) && (elem.Children.Contains(this)))
                    {
                        BaseObject obj1 = this.Parent as BaseObject;
                        if (obj1 != null)
                        {
                            obj1.DetachReferenceTo(this);

                            // The removal is recorded as an undo item, and it only happens when
                            // Foil is set; without Foil only the parent's reference is detached.
                            if (this.Foil != null)
                                this.Document.Remove(this, Document.UndoMode.CreateItem);
                        }

                        // Returns early so that no further processing happens for an element that
                        // has just been detached.
                        return;
                    }
                }
            }
            else if (eventArgs.Description == BaseObjectEventDescription.GeometryChanged)
            {
                // When a wall's geometry changes, the element is taken out of the view manager
                // while UpdateEvents re-cuts the wall's openings and rebuilds the solids, and is
                // inserted again afterwards.
                if (eventArgs.Sender is BaseWall)
                {
                    this.Document.ViewManRemove(this, false);
                    this.UpdateEvents(eventArgs.Sender as AECElement);
                    this.Document.ViewManInsert(this, false);
                }

            }
        }

        protected override void OnDocumentBaseObjectModified(Document sender, BaseObjectEventArgs eventArgs)
        {
            base.OnDocumentBaseObjectModified(sender, eventArgs);
        }

        public override void UpdateModified(BaseObjectEventArgs eventArgs)
        {
            base.UpdateModified(eventArgs);
        }


        #region Footprint
        /// <summary>
        /// Returns a list whose first polygon is the panel profile. Callers only ever read index 0.
        /// The profile is chosen from CrossSectionType, or from Height alone when no type is set.
        /// </summary>
        internal Poly2List GetCrossPolys()
        {
            Poly2List retPoly = new Poly2List();

            PanelBaseElementProperties panelProps = this.PanelProperties;

            double werr = panelProps.Width / 2;
            double half = panelProps.Height;

            // In the untyped branch, these values are the notch depth (0.056) and notch height
            // (0.028) used for the U profile.
            double schenkelLoch = 56.0 / 1000;
            double schenkelLochBreite = 28.0 / 1000;

            // With no cross-section type set (length zero), only Height decides the profile. Any
            // height within 0.01 of 0.097, that is between 0.087 and 0.107, gets the U notch
            // shape; every other height gets a plain rectangle.
            if ((panelProps.CrossSectionType.Length < 1) || (panelProps.CrossSectionType == ""))
            {
                if (Math.Abs(panelProps.Height - 97.0 / 1000) < 0.01)
                {
                    Poly2 polyTemp = CreateUShape(schenkelLoch, schenkelLochBreite);
                    if (polyTemp != null)
                    {
                        int kIndex = retPoly.Add(polyTemp);
                    }
                }
                else
                {
                    Poly2 polyTemp = CreateRectShape();
                    if (polyTemp != null)
                    {
                        int kIndex = retPoly.Add(polyTemp);
                    }
                }
            }
            else
            {
                // These constants are the notch depths and heights passed to the builders: 0.020,
                // 0.028, 0.056 and 0.033.
                double wandDicke = 20.0 / 1000;
                double doppelLoch_L = 28.0 / 1000;
                double doppelLoch_T = 56.0 / 1000;
                double doppelLoch_TMPfive = 33.0 / 1000;



                Poly2 polyTemp = null;

                // calcRect collects every case that should fall back to a rectangle: an unknown
                // type, or a builder that returned null because it threw.
                bool calcRect = false;
                switch (panelProps.CrossSectionType)
                {
                    // Any CrossSectionType not listed among the cases ends up as the plain
                    // rectangle.
                    default:
                        calcRect = true;
                        break;
                    // Single U: one side notch on each side, 0.028 deep and 0.028 high, centred at
                    // mid-height.
                    case Brivelin.AECPlus.Language.String.strSingleU:
                        polyTemp = CreateUShape(doppelLoch_L, doppelLoch_L);
                        if (polyTemp != null)
                        {
                            int kIndex = retPoly.Add(polyTemp);
                        }
                        else
                        {
                            calcRect = true;
                        }
                        break;
                    // Double U: the same centred notches, but 0.056 deep and 0.028 high.
                    case Brivelin.AECPlus.Language.String.strDoubleU:
                        polyTemp = CreateUShape(doppelLoch_T, doppelLoch_L);
                        if (polyTemp != null)
                        {
                            int kIndex = retPoly.Add(polyTemp);
                        }
                        else
                        {
                            calcRect = true;
                        }
                        break;
                    // Two stacked side notches per side, each 0.028 by 0.028, with equal gaps
                    // between them.
                    case Brivelin.AECPlus.Language.String.strThreeU:
                        polyTemp = CreateDoubleUShape(doppelLoch_L, doppelLoch_L);
                        if (polyTemp != null)
                        {
                            int kIndex = retPoly.Add(polyTemp);
                        }
                        else
                        {
                            calcRect = true;
                        }
                        break;
                    // Three stacked side notches per side, each 0.028 by 0.028, with equal gaps
                    // between them.
                    case Brivelin.AECPlus.Language.String.strFourU:
                        polyTemp = CreateTripleUShape(doppelLoch_L, doppelLoch_L);
                        if (polyTemp != null)
                        {
                            retPoly.Add(polyTemp);
                        }
                        else
                        {
                            calcRect = true;
                        }
                        break;

                    // Top corners rebated 0.056 wide and 0.020 deep.
                    case Brivelin.AECPlus.Language.String.strHatProfileSingle:
                        polyTemp = CreateHoleShape(doppelLoch_T, wandDicke);
                        if (polyTemp != null)
                        {
                            retPoly.Add(polyTemp);
                        }
                        else
                        {
                            calcRect = true;
                        }
                        break;

                    // Top corners rebated 0.056 wide and 0.028 deep.
                    case Brivelin.AECPlus.Language.String.strHatProfile:
                        polyTemp = CreateHoleShape(doppelLoch_T, doppelLoch_L);
                        if (polyTemp != null)
                        {
                            int kIndex = retPoly.Add(polyTemp);
                        }
                        else
                        {
                            calcRect = true;
                        }
                        break;

                    // Top corners rebated 0.056 wide and 0.033 deep.
                    case Brivelin.AECPlus.Language.String.strHatProfileLarge:
                        polyTemp = CreateHoleShape(doppelLoch_T, doppelLoch_TMPfive);
                        if (polyTemp != null)
                        {
                            int kIndex = retPoly.Add(polyTemp);
                        }
                        else
                        {
                            calcRect = true;
                        }
                        break;

                    // Top corner rebates plus one side notch per side, all 0.056 deep and 0.028
                    // high, built by CreateDJoist.
                    case Brivelin.AECPlus.Language.String.strThreeHatProfile:
                        polyTemp = CreateDJoist(doppelLoch_T, doppelLoch_L);
                        if (polyTemp != null)
                        {
                            retPoly.Add(polyTemp);
                        }
                        else
                        {
                            calcRect = true;
                        }
                        break;
                }

                // The rectangle fallback can itself return null; in that case the returned list is
                // left empty.
                if (calcRect)
                {
                    polyTemp = CreateRectShape();
                    if (polyTemp != null)
                    {
                        int kIndex = retPoly.Add(polyTemp);
                    }

                }

            }

            return retPoly;
        }

        /// <summary>
        /// Builds a Width by Height rectangle. It is first drawn from y = 0 down to y = -Height and
        /// then shifted up by Height/2. For example, Width 0.2 and Height 0.1 give corners at
        /// (±0.1, 0.05) and (±0.1, -0.05). Any exception yields null.
        /// </summary>
        private Poly2 CreateRectShape()
        {
            try
            {
                PanelBaseElementProperties panelProps = this.PanelProperties;

                // werr is half the width, so that x spans -werr to +werr symmetrically; half holds
                // the full Height.
                double werr = panelProps.Width / 2;
                double half = panelProps.Height;

                Poly2 polyTemp = new Poly2();

                bool kIndex = polyTemp.AddPoint(new Vector2(-werr, 0));
                kIndex = polyTemp.AddPoint(new Vector2(werr, 0));
                kIndex = polyTemp.AddPoint(new Vector2(werr, -half));
                kIndex = polyTemp.AddPoint(new Vector2(-werr, -half));
                // Every builder ends with this same shift by half the Height, which places the
                // profile centred on the node's axis in y.
                polyTemp.Translate(0, 0.5 * half);
                return polyTemp;
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// Outline with a rectangular notch cut into each side, both centred at mid-height,
        /// schenkelLoch deep and schenkelLochBreite high. Points run clockwise from the top-left
        /// corner. With Width 0.2, Height 0.097, depth 0.056 and height 0.028, the notch bottoms
        /// sit at x = ±0.044, and after the shift the notches span y from 0.014 to -0.014.
        /// </summary>
        private Poly2 CreateUShape(double schenkelLoch, double schenkelLochBreite)
        {
            try
            {
                PanelBaseElementProperties panelProps = this.PanelProperties;

                double werr = panelProps.Width / 2;
                double half = panelProps.Height;

                Poly2 polyTemp = new Poly2();
                bool kIndex = polyTemp.AddPoint(new Vector2(-werr, 0));
                kIndex = polyTemp.AddPoint(new Vector2(werr, 0));
                // Goes down the right side to the top of the notch, then goes into the notch,
                // across it and back out before continuing to the bottom corner.
                kIndex = polyTemp.AddPoint(new Vector2(werr, -half / 2 + schenkelLochBreite / 2));
                polyTemp.AddPoint(new Vector2(werr - schenkelLoch, -half / 2 + schenkelLochBreite / 2));
                kIndex = polyTemp.AddPoint(new Vector2(werr - schenkelLoch, -half / 2 - schenkelLochBreite / 2));
                polyTemp.AddPoint(new Vector2(werr, -half / 2 - schenkelLochBreite / 2));
                polyTemp.AddPoint(new Vector2(werr, -half));
                kIndex = polyTemp.AddPoint(new Vector2(-werr, -half));
                // Comes back up the left side through the mirror-image notch, so that the outline
                // closes at the top-left corner.
                kIndex = polyTemp.AddPoint(new Vector2(-werr, -half / 2 - schenkelLochBreite / 2));
                kIndex = polyTemp.AddPoint(new Vector2(-werr + schenkelLoch, -half / 2 - schenkelLochBreite / 2));
                kIndex = polyTemp.AddPoint(new Vector2(-werr + schenkelLoch, -half / 2 + schenkelLochBreite / 2));
                bool kIndex1 = polyTemp.AddPoint(new Vector2(-werr, -half / 2 + schenkelLochBreite / 2));

                polyTemp.Translate(0, 0.5 * half);
                return polyTemp;
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// Two notches per side. The free height is split into three equal gaps: above the first
        /// notch, between the notches, and below the second. Example: Height 0.2 and notch height
        /// 0.028 give a gap of (0.2 - 0.056)/3 = 0.048, so the notches span -0.048..-0.076 and
        /// -0.124..-0.152 before the shift, and the bottom edge lands exactly at -0.2.
        /// </summary>
        private Poly2 CreateDoubleUShape(double schenkelLoch, double schenkelLochBreite)
        {
            try
            {
                PanelBaseElementProperties panelProps = this.PanelProperties;

                double    werr     = panelProps.Width / 2;
                double    half     = panelProps.Height;

                Poly2 polyTemp = new Poly2();

                double deltaHoleYAchse = (half - (schenkelLochBreite + schenkelLochBreite)) / 3;  // Abstand der Loecher in y-Achse

                // All three gaps take the same value; they are named separately only to make the
                // long running sums in the point coordinates readable.
                double deltaAussenkanteZuLoch    = deltaHoleYAchse;
                double deltaLochZuLoch           = deltaHoleYAchse;
                double deltaLochZuInnenKante     = deltaHoleYAchse;

                // The right side is walked top to bottom through both notches, and then the left
                // side is walked bottom to top in mirror order.
                bool kIndex = polyTemp.AddPoint(new Vector2(-werr, 0));
                polyTemp.AddPoint(new Vector2(werr, 0));
                kIndex = polyTemp.AddPoint(new Vector2(werr, -deltaAussenkanteZuLoch));
                kIndex = polyTemp.AddPoint(new Vector2(werr - schenkelLoch, -deltaAussenkanteZuLoch));
                kIndex = polyTemp.AddPoint(new Vector2(werr - schenkelLoch, -deltaAussenkanteZuLoch - schenkelLochBreite));
                kIndex = polyTemp.AddPoint(new Vector2(werr, -deltaAussenkanteZuLoch - schenkelLochBreite));
                kIndex = polyTemp.AddPoint(new Vector2(werr, -deltaAussenkanteZuLoch - schenkelLochBreite - deltaLochZuLoch));
                kIndex = polyTemp.AddPoint(new Vector2(werr - schenkelLoch, -deltaAussenkanteZuLoch - schenkelLochBreite - deltaLochZuLoch));
                kIndex = polyTemp.AddPoint(new Vector2(werr - schenkelLoch, -deltaAussenkanteZuLoch - schenkelLochBreite - deltaLochZuLoch - schenkelLochBreite));
                kIndex = polyTemp.AddPoint(new Vector2(werr, -deltaAussenkanteZuLoch - schenkelLochBreite - deltaLochZuLoch - schenkelLochBreite));
                kIndex = polyTemp.AddPoint(new Vector2(werr, -deltaAussenkanteZuLoch - schenkelLochBreite - deltaLochZuLoch - schenkelLochBreite - deltaLochZuInnenKante));
                polyTemp.AddPoint(new Vector2(-werr, -deltaAussenkanteZuLoch - schenkelLochBreite - deltaLochZuLoch - schenkelLochBreite - deltaLochZuInnenKante));
                polyTemp.AddPoint(new Vector2(-werr, -deltaAussenkanteZuLoch - schenkelLochBreite - deltaLochZuLoch - schenkelLochBreite));
                kIndex = polyTemp.AddPoint(new Vector2(-werr + schenkelLoch, -deltaAussenkanteZuLoch - schenkelLochBreite - deltaLochZuLoch - schenkelLochBreite));
                kIndex = polyTemp.AddPoint(new Vector2(-werr + schenkelLoch, -deltaAussenkanteZuLoch - schenkelLochBreite - deltaLochZuLoch));
                kIndex = polyTemp.AddPoint(new Vector2(-werr, -deltaAussenkanteZuLoch - schenkelLochBreite - deltaLochZuLoch));
                polyTemp.AddPoint(new Vector2(-werr, -deltaAussenkanteZuLoch - schenkelLochBreite));
                polyTemp.AddPoint(new Vector2(-werr + schenkelLoch, -deltaAussenkanteZuLoch - schenkelLochBreite));
                kIndex = polyTemp.AddPoint(new Vector2(-werr + schenkelLoch, -deltaAussenkanteZuLoch));
                kIndex = polyTemp.AddPoint(new Vector2(-werr, -deltaAussenkanteZuLoch));

                polyTemp.Translate(0, 0.5 * half);
                return polyTemp;
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// Three notches per side, with the free height split into four equal gaps. Example: Height
        /// 0.2 and notch height 0.028 give (0.2 - 0.084)/4 = 0.029. Four gaps plus three notches
        /// add up to 0.2, so the last point reaches the bottom edge at -Height.
        /// </summary>
        private Poly2 CreateTripleUShape(double schenkelLoch, double schenkelLochBreite)
        {
            try
            {
                PanelBaseElementProperties panelProps = this.PanelProperties;

                double   werr     = panelProps.Width / 2;
                double   half     = panelProps.Height;

                Poly2 polyTemp = new Poly2();

                double deltaHoleYAchse = (half - (schenkelLochBreite + schenkelLochBreite + schenkelLochBreite)) / 4;  // Abstand der Loecher in y-Achse

                double deltaAussenkanteZuLoch = deltaHoleYAchse;
                double deltaLochZuLoch = deltaHoleYAchse;
                double deltaLochZuInnenKante = deltaHoleYAchse;
                // oben is the fourth gap, the one below the last notch; like the other gaps it
                // equals deltaHoleYAchse.
                double oben = deltaHoleYAchse;

                bool kIndex = polyTemp.AddPoint(new Vector2(-werr, 0));
                kIndex = polyTemp.AddPoint(new Vector2(werr, 0));
                kIndex = polyTemp.AddPoint(new Vector2(werr, -deltaAussenkanteZuLoch));
                kIndex = polyTemp.AddPoint(new Vector2(werr - schenkelLoch, -deltaAussenkanteZuLoch));
                kIndex = polyTemp.AddPoint(new Vector2(werr - schenkelLoch, -deltaAussenkanteZuLoch - schenkelLochBreite));
                polyTemp.AddPoint(new Vector2(werr, -deltaAussenkanteZuLoch - schenkelLochBreite));
                kIndex = polyTemp.AddPoint(new Vector2(werr, -deltaAussenkanteZuLoch - schenkelLochBreite - deltaLochZuLoch));
                kIndex = polyTemp.AddPoint(new Vector2(werr - schenkelLoch, -deltaAussenkanteZuLoch - schenkelLochBreite - deltaLochZuLoch));
                kIndex = polyTemp.AddPoint(new Vector2(werr - schenkelLoch, -deltaAussenkanteZuLoch - schenkelLochBreite - deltaLochZuLoch - schenkelLochBreite));
                polyTemp.AddPoint(new Vector2(werr, -deltaAussenkanteZuLoch - schenkelLochBreite - deltaLochZuLoch - schenkelLochBreite));
                kIndex = polyTemp.AddPoint(new Vector2(werr, -deltaAussenkanteZuLoch - schenkelLochBreite - deltaLochZuLoch - schenkelLochBreite - deltaLochZuInnenKante));
                kIndex = polyTemp.AddPoint(new Vector2(werr - schenkelLoch, -deltaAussenkanteZuLoch - schenkelLochBreite - deltaLochZuLoch - schenkelLochBreite - deltaLochZuInnenKante));
                polyTemp.AddPoint(new Vector2(werr - schenkelLoch, -deltaAussenkanteZuLoch - schenkelLochBreite - deltaLochZuLoch - schenkelLochBreite - deltaLochZuInnenKante - schenkelLochBreite));
                polyTemp.AddPoint(new Vector2(werr, -deltaAussenkanteZuLoch - schenkelLochBreite - deltaLochZuLoch - schenkelLochBreite - deltaLochZuInnenKante - schenkelLochBreite));
                kIndex = polyTemp.AddPoint(new Vector2(werr, -deltaAussenkanteZuLoch - schenkelLochBreite - deltaLochZuLoch - schenkelLochBreite - deltaLochZuInnenKante - schenkelLochBreite - oben));
                kIndex = polyTemp.AddPoint(new Vector2(-werr, -deltaAussenkanteZuLoch - schenkelLochBreite - deltaLochZuLoch - schenkelLochBreite - deltaLochZuInnenKante - schenkelLochBreite - oben));
                polyTemp.AddPoint(new Vector2(-werr, -deltaAussenkanteZuLoch - schenkelLochBreite - deltaLochZuLoch - schenkelLochBreite - deltaLochZuInnenKante - schenkelLochBreite));
                kIndex = polyTemp.AddPoint(new Vector2(-werr + schenkelLoch, -deltaAussenkanteZuLoch - schenkelLochBreite - deltaLochZuLoch - schenkelLochBreite - deltaLochZuInnenKante - schenkelLochBreite));
                polyTemp.AddPoint(new Vector2(-werr + schenkelLoch, -deltaAussenkanteZuLoch - schenkelLochBreite - deltaLochZuLoch - schenkelLochBreite - deltaLochZuInnenKante));
                polyTemp.AddPoint(new Vector2(-werr, -deltaAussenkanteZuLoch - schenkelLochBreite - deltaLochZuLoch - schenkelLochBreite - deltaLochZuInnenKante));
                kIndex = polyTemp.AddPoint(new Vector2(-werr, -deltaAussenkanteZuLoch - schenkelLochBreite - deltaLochZuLoch - schenkelLochBreite));
                kIndex = polyTemp.AddPoint(new Vector2(-werr + schenkelLoch, -deltaAussenkanteZuLoch - schenkelLochBreite - deltaLochZuLoch - schenkelLochBreite));
                kIndex = polyTemp.AddPoint(new Vector2(-werr + schenkelLoch, -deltaAussenkanteZuLoch - schenkelLochBreite - deltaLochZuLoch));
                kIndex = polyTemp.AddPoint(new Vector2(-werr, -deltaAussenkanteZuLoch - schenkelLochBreite - deltaLochZuLoch));
                kIndex = polyTemp.AddPoint(new Vector2(-werr, -deltaAussenkanteZuLoch - schenkelLochBreite));
                polyTemp.AddPoint(new Vector2(-werr + schenkelLoch, -deltaAussenkanteZuLoch - schenkelLochBreite));
                polyTemp.AddPoint(new Vector2(-werr + schenkelLoch, -deltaAussenkanteZuLoch));
                bool kIndex1 = polyTemp.AddPoint(new Vector2(-werr, -deltaAussenkanteZuLoch));

                polyTemp.Translate(0, 0.5 * half);
                return polyTemp;
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// Narrows the top edge by schenkelLoch on each side down to a depth of schenkelLochBreite,
        /// which leaves a stepped rebate at both top corners; below that the full width runs to the
        /// bottom. Example: Width 0.2, inset 0.056 and depth 0.020 give a top edge from x = -0.044
        /// to 0.044, with the step at y = -0.020.
        /// </summary>
        private Poly2 CreateHoleShape(double schenkelLoch, double schenkelLochBreite)
        {
            try
            {
                PanelBaseElementProperties panelProps = this.PanelProperties;

                double werr  = panelProps.Width / 2;
                double half  = panelProps.Height;

                Poly2 polyTemp = new Poly2();

                bool kIndex = polyTemp.AddPoint(new Vector2(-werr + schenkelLoch,  0));
                polyTemp.AddPoint(new Vector2(werr - schenkelLoch, 0));
                bool kIndex1 = polyTemp.AddPoint(new Vector2(werr - schenkelLoch, -schenkelLochBreite));
                bool kIndex2 = polyTemp.AddPoint(new Vector2(werr, -schenkelLochBreite));
                polyTemp.AddPoint(new Vector2(werr, -half));
                bool kIndex3 = polyTemp.AddPoint(new Vector2(-werr, -half));
                polyTemp.AddPoint(new Vector2(-werr, -schenkelLochBreite));
                bool kIndex4 = polyTemp.AddPoint(new Vector2(-werr + schenkelLoch, -schenkelLochBreite));

                polyTemp.Translate(0, 0.5 * half);
                return polyTemp;
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// Combines the top-corner rebates of CreateHoleShape with one side notch per side. The
        /// height left after the rebate and the notch is split equally above and below the notch.
        /// Example: Height 0.2 and notch height 0.028 give (0.2 - 0.056)/2 = 0.072, so the notch
        /// spans -0.100..-0.128 and the bottom is at -0.2.
        /// </summary>
        private Poly2 CreateDJoist(double schenkelLoch, double schenkelLochBreite)
        {
            try
            {
                PanelBaseElementProperties panelProps = this.PanelProperties;

                double werr   = panelProps.Width / 2;
                double half   = panelProps.Height;

                Poly2 polyTemp = new Poly2();

                double deltaHoleYAchse;
                double deltaBund;

                deltaHoleYAchse = (half - (schenkelLochBreite + schenkelLochBreite)) / 2;
                deltaBund = deltaHoleYAchse;

                bool kIndex = polyTemp.AddPoint(new Vector2(-werr + schenkelLoch, 0));
                polyTemp.AddPoint(new Vector2(werr - schenkelLoch, 0));
                bool kIndex1 = polyTemp.AddPoint(new Vector2(werr - schenkelLoch, -schenkelLochBreite));
                kIndex = polyTemp.AddPoint(new Vector2(werr, -schenkelLochBreite));
                kIndex = polyTemp.AddPoint(new Vector2(werr, -schenkelLochBreite - deltaHoleYAchse));
                polyTemp.AddPoint(new Vector2(werr - schenkelLoch, -schenkelLochBreite - deltaHoleYAchse));
                bool kIndex2 = polyTemp.AddPoint(new Vector2(werr - schenkelLoch, -schenkelLochBreite - deltaHoleYAchse - schenkelLochBreite));
                kIndex = polyTemp.AddPoint(new Vector2(werr, -schenkelLochBreite - deltaHoleYAchse - schenkelLochBreite));
                bool kIndex3 = polyTemp.AddPoint(new Vector2(werr, -schenkelLochBreite - deltaHoleYAchse - schenkelLochBreite - deltaBund));
                kIndex = polyTemp.AddPoint(new Vector2(-werr, -schenkelLochBreite - deltaHoleYAchse - schenkelLochBreite - deltaBund));
                bool kIndex4 = polyTemp.AddPoint(new Vector2(-werr, -schenkelLochBreite - deltaHoleYAchse - schenkelLochBreite));
                kIndex = polyTemp.AddPoint(new Vector2(-werr + schenkelLoch, -schenkelLochBreite - deltaHoleYAchse - schenkelLochBreite));
                polyTemp.AddPoint(new Vector2(-werr + schenkelLoch, -schenkelLochBreite - deltaHoleYAchse));
                polyTemp.AddPoint(new Vector2(-werr, -schenkelLochBreite - deltaHoleYAchse));
                bool kIndex5 = polyTemp.AddPoint(new Vector2(-werr, -schenkelLochBreite));
                bool kIndex6 = polyTemp.AddPoint(new Vector2(-werr + schenkelLoch, -schenkelLochBreite));

                polyTemp.Translate(0, 0.5 * half);
                return polyTemp;
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// Pushes the current profile into the existing extrusion, so that changes to width, height
        /// or type take effect without recreating the node. If the first solid is not a
        /// SolidPolyAlongSpline, nothing changes; failures are logged at debug level with their
        /// stack trace.
        /// </summary>
        internal void UpdateFootPrint()
        {
            try
            {
                CyNcStruct.Solids.SolidPolyAlongSpline mainSolid = Bough.Solids[0] as CyNcStruct.Solids.SolidPolyAlongSpline;
                if (mainSolid != null)
                {
                    Poly2List koords = this.GetCrossPolys();
                    mainSolid.SetCrossPolyKoords(koords[0]);
                }
            }
            catch (Exception e)
            {
                CyUtil.Logging.Log(this, e.StackTrace, CyUtil.LoggingType.Debug);
            }
        }
        #endregion Footprint


        #region create solids for visualization
        /// <summary>
        /// Rebuilds this.solids from scratch. The cached scene node is discarded first so that
        /// GetVisualizationObject builds a new one that reflects the new solids. Errors are logged
        /// and leave whatever solids had been added before the failure.
        /// </summary>
        public override void ConstructSolidGeometry()
        {
            try
            {
                if (this.visualizationObject != null)
                    this.DisposeVisualizationObject(false);

                // Solids are cleared before the properties check, so an element without AEC
                // properties ends up with no solids at all.
                this.ClearSolidGeometry();

                AECProperties aecProps = this.GetAECProperties;
                if (aecProps == null)
                    return;

                // -1 means no material is assigned; otherwise the first material's visual index is
                // used for the whole node.
                int MatIndex = -1;
                if (aecProps.Materials.Count > 0)
                    MatIndex = aecProps.Materials[0].VisuMaterialIndex;

                // When external result objects are present, their solids are used unchanged and
                // the NC tree is not evaluated. In that case the footprint is not updated and no
                // texture matrix is set.
                if (mExternResultObjs != null)
                {
                    foreach (CyNcStruct.Solids.SolidObj solidObj in mExternResultObjs)
                    {
                        CySolid.Solid sol = solidObj.mCySolid;
                        int vv1 = this.solids.Add(sol);
                    }
                    return;
                }


                // A Bough that is detached from any tree is attached to a new one; Bough is
                // reassigned to the node AddClient returns, so later steps work on the attached
                // instance.
                NcTree tree = (this.Bough.GetParentTree() as NcTree);
                if (tree == null)
                {
                    tree = new NcTree();
                    Bough = tree.Root.AddClient(this.Bough);
                }
                UpdateFootPrint();

                this.Bough.MaterialID = MatIndex;


                // Stores the cross-section width and height as the node parameters PROF_W and
                // PROF_H before the tree creates its solids.
                NcPara para = this.Bough.Parameter.Set(new NcPara("PROF_W", CrossSectionWidth, null));
                NcPara para2 = this.Bough.Parameter.Set(new NcPara("PROF_H", CrossSectionHeight, null));

                CyNcStruct.Solids.SolidObjCollection solidObjCollection = tree.CreateSolids(null);
                if (solidObjCollection != null)
                {
                    foreach (CyNcStruct.Solids.SolidObj solidObj in solidObjCollection)
                    {
                        CySolid.Solid sol = solidObj.mCySolid;
                        // Each solid gets the inverse of its placement matrix as its texture
                        // matrix, so texture coordinates follow the piece's local frame.
                        sol.TextureMatrixInverted = Matrix34.Invert(solidObj.mMatrix);

                        int vv1 = this.solids.Add(sol);
                    }
                }

            }
            catch (Exception e)
            {
                CyUtil.Logging.Log(this, e.StackTrace, CyUtil.LoggingType.Debug);
            }
        }



        /// <summary>
        /// Öffnungen am Hintergrundelement verschneiden
        /// </summary>
        internal bool UpdateEvents(CyAEC.Elements.AECElement melem)
        {
            try
            {
                // Panels flagged removed_CNC are left untouched and report false.
                if (this.PanelProperties.IsManuel(ComponentManuelFlags.removed_CNC))
                    return false;



                NcNode node     = this.Bough;
                // Nodes of type 9501 are the hole nodes this method created on a previous run.
                // They are removed, and the solids are rebuilt without them, so that the
                // intersection tests below see the uncut panel and old holes do not pile up.
                NcBaseObjCollection collection0 = node.FindNodes(9501);
                if (collection0.Count > 0)
                {
                    foreach (NcNode n in collection0)
                    {
                        node.Clients.Remove(n);
                    }
                    this.ConstructSolidGeometry();
                }




                bool calced = false;

                NcPage page = new NcPage(node, CyNcStruct.eRefPageTyp.eBack);

                // p is built from the back page but is not used afterwards; the work below uses
                // mtemp and the local z = 0 plane instead.
                Plane p = new Plane(page.matrix.MultNormalNotNormalize(new Vector3(0, 0, 1)),
                                    page.matrix.Origin);
                // mtemp maps world geometry into the back page's local frame. In that frame the
                // page surface is the plane z = 0 used for the split.
                Matrix4 mtemp = new Matrix4(page.matrixInvers);

                Plane plane = new Plane(new Vector3(0, 0, 1), new Vector3(0, 0, 0));
                // The hole extrusion starts offset before the panel and runs past it by the same
                // amount, so the cut passes fully through. Example: with sizeZ 0.1, height becomes
                // 4.1 and the axis runs along mmat's local X from x = -2 to x = 2.1.
                double offset = 2; // in sym axis


                double height = page.sizeZ + 2 * offset;


                Matrix34 mmat = Matrix34.RotationY(0, 1f) * Matrix34.RotationZ(0, 1f) * page.matrix;

                // For each opening, the panel's solids are scanned until one overlaps it by more
                // than 1e-6 in volume. At most one hole node is created per opening because of the
                // break below.
                foreach (CyAEC.Elements.BaseOpening bopening in melem.Openings)
                {
                    foreach (CySolid.Solid sol in this.Solids)
                    {
                        if (sol.Intersectioned(bopening.OpeningSolid.Clone() as CySolid.Solid).Volume() > (1e-6))
                        {
                            CySolid.Solid x = bopening.OpeningSolid.Clone() as CySolid.Solid;
                            // A second clone is moved into page coordinates and split at z = 0.
                            // The cut faces are tagged with material 9999, which is how the next
                            // step picks out the opening's footprint on the page plane.
                            x.Transform(mtemp);

                            CySolid.Solid oTop = new CySolid.Solid();
                            CySolid.Solid oBottom = new CySolid.Solid();
                            x.Split(plane, oTop, oBottom, 9999);

                            Poly3ExList res3D = oBottom.GetFacesPolysMaterialSpecific(9999, true);
                            if (res3D != null)
                            {
                                if (res3D.Count > 0)
                                {
                                    // Only the first contour of the first cut face becomes the
                                    // hole profile. Polygons with fewer than three points, or with
                                    // an absolute area of 1e-5 or less, are skipped.
                                    Poly2 poly = new Poly2(res3D[(0)].Contours[(0)]);
                                    if (poly.Points.Count > 2)
                                    {
                                        if (CyMath.Util.Abs(poly.Area) > 1e-5)
                                        {
                                            double gx1 = poly.Points[0].x;
                                            double gy1 = poly.Points[0].y;
                                            BBox2 bBbox2 = poly.GetBBox();


                                            Vector3List kpoints = new Vector3List();

                                            kpoints.Add(mmat.MultPoint(new Vector3(-offset, 0, 0)));
                                            int p1 = kpoints.Add(mmat.MultPoint(new Vector3(-offset + height, 0, 0)));

                                            NcNode baseNode = node.CreateBeamNode(true, StringRes.strHole, mmat, height, kpoints, poly, 1);
                                            // The new child of the Bough is subtracted from the
                                            // panel and tagged 9501, which lets the next call find
                                            // and remove it.
                                            baseNode.BooleanOperation = eBooleanOperation.eDifference;
                                            baseNode.Typ = 9501;
                                        }
                                    }
                                }
                            }
                            // calced is set as soon as an overlap is found, even when no usable
                            // profile came out of it, so the geometry is rebuilt and true is
                            // returned in that case too.
                            calced = true;

                            break;
                        }
                    }
                }

                if (calced)
                    this.ConstructSolidGeometry();




                // Returns true when at least one opening overlapped the panel, and false on the
                // removed_CNC flag, when no opening overlapped, or when an exception occurred.
                return calced;
            }
            catch (Exception e)
            {
                CyUtil.Logging.Log(this, e.StackTrace, CyUtil.LoggingType.Debug);
                return false;
            }
        }


        /// <summary>
        /// Collects the faces that lie on the back page plane, with the plane normal flipped to
        /// point against the page's local Z. A solid with no such face contributes all of its faces
        /// instead. If any single solid yields no faces at all, or an exception occurs, the whole
        /// result is null; with no solids the result is an empty list.
        /// </summary>
        public List<CyMath.Geo3D.Poly3Ex> GetTopPoly()
        {
            try
            {
                var top = new List<CyMath.Geo3D.Poly3Ex>();


                NcPage page          = new NcPage(this.Bough, CyNcStruct.eRefPageTyp.eBack);
                Matrix34 matBack     = page.matrix;
                Vector3 topPoint     = matBack.Origin;
                Plane top_Plane      = new Plane(matBack.MultNormalNotNormalize(new Vector3(0, 0, 1)) * -1.0,
                                                topPoint);



                foreach (var x in this.solids)
                {
                    Poly3ExList res3D = x.GetFacesPolysPlaneSpecific(top_Plane);
                    if ((res3D == null) || (res3D.Count < 1))
                        res3D = x.FacesPolys();


                    if ((res3D == null) || (res3D.Count<1))
                        return null;



                    foreach (var poly in res3D)
                        top.Add(poly);
                }

                return top;
            }
            catch(Exception e)
            {
                CyUtil.Logging.Log(this, e.StackTrace, CyUtil.LoggingType.Debug);
                return null;
            }
        }



        #endregion create solids for visualization



        #region convert to visualisation object
        /// <summary>
        /// Mark nodes are kept between rebuilds and cleared before reuse. The copy constructor does
        /// not copy them, and GetObjectData does not write them, so clones and deserialized
        /// elements start with none.
        /// </summary>
        IGeometryNode nodeRed = null;
        IGeometryNode nodeBlue = null;

        /// <summary>
        /// Builds the scene node once and caches it; ConstructSolidGeometry discards the cache,
        /// which forces a rebuild on the next call. The base visualization is always the first
        /// child.
        /// </summary>
        public override MeltaBex.Public.ISceneNode GetVisualizationObject()
        {
            if (this.visualizationObject == null)
            {
                var group = MeltaBex.Public.SceneManager.CreateGroupNode();
                group.GUID = this.ObjectGuid;

                group.AddChild(base.GetVisualizationObject());

                // The marks appear only when the beta_activatePanelQualitySymbols setting is on;
                // the settings object is re-read on every rebuild.
                bool bShowMarks = new GlobalSettings.XmlSettings(true).beta_activatePanelQualitySymbols;
                if (bShowMarks)
                {
                    var poly_toparea = GetRectPoly(true);
                    if (poly_toparea != null)
                    {
                        if (nodeRed == null)
                            nodeRed = MeltaBex.Public.SceneManager.CreateGeometryNode();
                        else
                            nodeRed.ClearGeometry();

                        FillGeometryNode(group,
                            nodeRed,
                            poly_toparea,
                            new Color4(1, 0, 0));

                        group.AddChild(nodeRed);
                    }


                    var poly_bottomarea = GetRectPoly(false);
                    if (poly_bottomarea != null)
                    {
                        // The bottom square's point order is reversed, so its winding is opposite
                        // to that of the top square before it is tessellated.
                        poly_bottomarea.Revert();

                        if (nodeBlue == null)
                            nodeBlue = MeltaBex.Public.SceneManager.CreateGeometryNode();
                        else
                            nodeBlue.ClearGeometry();

                        var blueNode = FillGeometryNode(group,
                                      nodeBlue,
                                      poly_bottomarea,
                                      new Color4(0, 0, 1));

                        var vs = group.AddChild(nodeBlue);
                    }

                }

                this.visualizationObject = group;

                group.Selectable = true;
                // Both flags are set only when the group is created; the cached group returned on
                // later calls is not touched again.
                group.LockDispose = true;
            }

            return this.visualizationObject;
        }

        #region anzeige Farbmarkierung von Panelseiten
        /// <summary>
        /// Returns a closed 0.2 by 0.2 square centred halfway along the panel's length, on the top
        /// surface (top true) or the bottom surface (false). Example: a ray of length 3 gives local
        /// x from 1.4 to 1.6 and y from -0.1 to 0.1. Returns null on any exception.
        /// </summary>
        public Poly3 GetRectPoly(bool top)
        {
            try
            {
                NcPage page                  = new NcPage(this.Bough, CyNcStruct.eRefPageTyp.PlaneXY);
                // The ray is taken at plus or minus half the page's sizeZ, which selects the top
                // or bottom face.
                RayXYZ topLtoR               = page.GetRay(0, 0.5 * page.sizeZ);
                if (!top)
                    topLtoR                  = page.GetRay(0, -(0.5 * page.sizeZ));
                    

                var line3                    = new Line3(topLtoR.Org, topLtoR.End);
                // The line is brought into page-local coordinates so the square can be laid out
                // along local X and then mapped back to world coordinates.
                line3.Transform(new Matrix4(page.matrixInvers));

                var poly3                    = new Poly3();
                var vv1                      = poly3.Points.Add(new Vector3(  line3.Length * 0.5 + 0.1,  0.1,  line3.p1.z));
                var vv2                      = poly3.Points.Add(new Vector3(  line3.Length * 0.5 - 0.1,  0.1,  line3.p1.z));
                var vv3                      = poly3.Points.Add(new Vector3(  line3.Length * 0.5 - 0.1, -0.1,  line3.p1.z));
                var vv4                      = poly3.Points.Add(new Vector3(  line3.Length * 0.5 + 0.1, -0.1,  line3.p1.z));

                poly3.Closed                 = true;
                // Shifting the square by 0.001 along local Z, outward on the chosen side, keeps it
                // just off the face it marks.
                if (top)
                    poly3.Translate(0, 0, 0.001);
                else
                    poly3.Translate(0, 0, -0.001);

                poly3.Transform(new Matrix4(page.matrix));

                return poly3;
            }
            catch (Exception e)
            {
                CyUtil.Logging.Log(this, e.StackTrace, CyUtil.LoggingType.Debug);
                return null;
            }
        }


        /// <summary>
        /// Gives the node the group as parent and a new material in the given colour, then adds one
        /// face per tessellated triangle, each made of three vertices whose texture coordinates are
        /// their x and y. If tessellation returns null the node gets no faces; on an exception null
        /// is returned and the error is logged.
        /// </summary>
        private IGeometryNode FillGeometryNode(ISceneNode group, IGeometryNode node, Poly3 whichPoly, Color4 color)
        {
            try
            {
                node.Parent                  = group;
                node.Material                = SceneManager.CreateBaseMaterial();
                node.Material.BaseColor      = color;


                Triangle3List triangle_poly  = new Triangle3List();
                Triangle3List list           = Tesselator.Tesselate(whichPoly);
                if (list != null)
                    triangle_poly.AddRange(list);



                foreach (Triangle3 triangle in triangle_poly)
                {
                    node.AddVertex(triangle.p1, new CyMath.Vector2(triangle.p1.x, triangle.p1.y));
                    node.AddVertex(triangle.p2, new CyMath.Vector2(triangle.p2.x, triangle.p2.y));
                    node.AddVertex(triangle.p3, new CyMath.Vector2(triangle.p3.x, triangle.p3.y));
                    node.AddFace();
                }

                return node;
            }
            catch (Exception e)
            {
                CyUtil.Logging.Log(this, e.StackTrace, CyUtil.LoggingType.Debug);
                return null;
            }

        }
        #endregion anzeige Farbmarkierung von Panelseiten
        #endregion convert to visualisation object


        /// <summary>
        /// Read by ConstructSolidGeometry as the PROF_H node parameter; comes directly from the
        /// panel properties.
        /// </summary>
        public override double CrossSectionHeight
        {
            get
            {
                return this.PanelProperties.Height;
            }
        }
        /// <summary>
        /// Read by ConstructSolidGeometry as the PROF_W node parameter; comes directly from the
        /// panel properties.
        /// </summary>
        public override double CrossSectionWidth
        {
            get
            {
                return this.PanelProperties.Width;
            }
        }


        public override Transform3D TextureTransform
        {
            get
            {
                return this.PanelProperties.TextureTransform;
            }
        }


        public override eBeamDrawingType BeamDrawingType
        {
            get
            {
                // Every instance reports the panel drawing type, whatever its properties are.
                return eBeamDrawingType.ePanelElement;
            }
        }

    }


}
