/*
 * Static menu and key handlers that start the tools of the guides menu. Every left-click handler
 * acts only when a view is given, is a graphic view and has a document. It then builds a tool for
 * the view's active foil and pushes it onto that document's ToolStack. Three families are used:
 * GuideLineTool for straight guide lines, GuideElementTool, whose InputTool is pushed, for
 * rectangle, circle, arc and ellipse guides, and GuideTool3D for spatial guides chosen by an
 * EnterMode. The right-click handlers open the guide properties dialog instead of starting a tool.
 */
using System;
using System.Text;
using Brivelin.PrilaZo;
using Brivelin.DalraVel;
using Brivelin.CyGUI;
using Brivelin.CyCore.Tools;


namespace Brivelin.CyCore.Guides
{
	/// <summary>
	///  Eine Klasse zur Verwaltung des Menüs Hilfslinien.
	/// </summary>
    public class Guides
    {
        /// <summary>
        /// The private constructor keeps the class from being instantiated, since all handlers are
        /// static.
        /// </summary>
        private Guides()
        {
        }
        // Aktion, der der Tasteneingabe SenkrechteLinie zugeordnet ist.
        public static void OnGuideHow1Click(IView activeView, string parentKey)
        {
            // The three nested checks fall through silently: without a view, a graphic view or a
            // document no tool is created and nothing is pushed.
            if (activeView != null)
            {
                if (activeView.IsGraphicView)
                {
                    if (activeView.Document != null)
                    {
                        // Line guides are infinite by default; only a parentKey for which
                        // CompareTo with GuidesRoutine returns zero limits them to a range.
                        // parentKey must not be null, because CompareTo is called on it.
                        GuideLineExtensionType guideLineExtensionType = GuideLineExtensionType.Infinite;
                        if (parentKey.CompareTo("GuidesRoutine") == 0)
                        {
                            guideLineExtensionType = GuideLineExtensionType.Range;
                        }
                        // Builds a vertical guide-line tool for the active foil, passing the
                        // GUIDES_HOW_1 resource string, the chosen extension and the line type.
                        GuideLineTool tool = new GuideLineTool(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString("GUIDES_HOW_1"), guideLineExtensionType, GuideLineType.Vertical);
                        // Pushing onto the document's ToolStack makes the new tool the one that
                        // handles the following input.
                        activeView.Document.ToolStack.Push(tool, true);
                    }
                }
            }
        }

        // Aktion, der der Tasteneingabe WaagerechteLinie zugeordnet ist.
        public static void OnGuideHow2Click(IView activeView, string parentKey)
        {
            if (activeView != null)
            {
                if (activeView.IsGraphicView)
                {
                    if (activeView.Document != null)
                    {
                        // The extension is chosen as in the vertical handler: Infinite unless
                        // parentKey is GuidesRoutine, in which case Range.
                        GuideLineExtensionType guideLineExtensionType = GuideLineExtensionType.Infinite;
                        if (parentKey.CompareTo("GuidesRoutine") == 0)
                        {
                            guideLineExtensionType = GuideLineExtensionType.Range;
                        }
                        // Differs from the vertical handler only in GuideLineType.Horizontal; the
                        // same GUIDES_HOW_1 resource string is passed.
                        GuideLineTool tool = new GuideLineTool(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString("GUIDES_HOW_1"), guideLineExtensionType, GuideLineType.Horizontal);
                        activeView.Document.ToolStack.Push(tool, true);
                    }
                }
            }
        }

        // Aktion, der der Tasteneingabe VorgegebeneWinkel zugeordnet ist.
        public static void OnGuideHow3Click(IView activeView, string parentKey)
        {
            if (activeView != null)
            {
                if (activeView.IsGraphicView)
                {
                    if (activeView.Document != null)
                    {
                        // For example, a call from the GuidesRoutine parent makes this
                        // preset-angle guide a Range guide, and a call from any other key leaves
                        // it Infinite.
                        GuideLineExtensionType guideLineExtensionType = GuideLineExtensionType.Infinite;
                        if (parentKey.CompareTo("GuidesRoutine") == 0)
                        {
                            guideLineExtensionType = GuideLineExtensionType.Range;
                        }
                        // UserDefined is the line type this handler passes to the GuideLineTool.
                        GuideLineTool tool = new GuideLineTool(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString("GUIDES_HOW_1"), guideLineExtensionType, GuideLineType.UserDefined);
                        activeView.Document.ToolStack.Push(tool, true);
                    }
                }
            }
        }

        // Aktion, der der Tasteneingabe Orthogonal zugeordnet ist.
        public static void OnGuideHow4Click(IView activeView, string parentKey)
        {
            if (activeView != null)
            {
                if (activeView.IsGraphicView)
                {
                    if (activeView.Document != null)
                    {
                        GuideLineExtensionType guideLineExtensionType = GuideLineExtensionType.Infinite;
                        if (parentKey.CompareTo("GuidesRoutine") == 0)
                        {
                            guideLineExtensionType = GuideLineExtensionType.Range;
                        }
                        // Perpendicular is the line type passed here; the extension choice and
                        // resource string follow the handlers above.
                        GuideLineTool tool = new GuideLineTool(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString("GUIDES_HOW_1"), guideLineExtensionType, GuideLineType.Perpendicular);
                        activeView.Document.ToolStack.Push(tool, true);
                    }
                }
            }
        }
        /// <summary>
        /// Starts a GuideLineTool with GuideLineType.Angular after the same view and document
        /// checks, with Infinite or Range chosen from parentKey as in the other line handlers.
        /// </summary>
        public static void OnGuideHow5Click(IView activeView, string parentKey)
        {
            if (activeView != null)
            {
                if (activeView.IsGraphicView)
                {
                    if (activeView.Document != null)
                    {
                        GuideLineExtensionType guideLineExtensionType = GuideLineExtensionType.Infinite;
                        if (parentKey.CompareTo("GuidesRoutine") == 0)
                        {
                            guideLineExtensionType = GuideLineExtensionType.Range;
                        }
                        GuideLineTool tool = new GuideLineTool(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString("GUIDES_HOW_1"), guideLineExtensionType, GuideLineType.Angular);
                        activeView.Document.ToolStack.Push(tool, true);
                    }
                }
            }
        }
        /// <summary>
        /// Starts a GuideLineTool with GuideLineType.Parallel, using the same checks and the same
        /// parentKey-based extension rule as the other line handlers.
        /// </summary>
        public static void OnGuideHow6Click(IView activeView, string parentKey)
        {
            if (activeView != null)
            {
                if (activeView.IsGraphicView)
                {
                    if (activeView.Document != null)
                    {
                        GuideLineExtensionType guideLineExtensionType = GuideLineExtensionType.Infinite;
                        if (parentKey.CompareTo("GuidesRoutine") == 0)
                        {
                            guideLineExtensionType = GuideLineExtensionType.Range;
                        }
                        GuideLineTool tool = new GuideLineTool(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString("GUIDES_HOW_1"), guideLineExtensionType, GuideLineType.Parallel);
                        activeView.Document.ToolStack.Push(tool, true);
                    }
                }
            }
        }
        /// <summary>
        /// Starts a GuideLineTool with GuideLineType.Central, using the same checks and the same
        /// parentKey-based extension rule as the other line handlers.
        /// </summary>
        public static void OnGuideHow7Click(IView activeView, string parentKey)
        {
            if (activeView != null)
            {
                if (activeView.IsGraphicView)
                {
                    if (activeView.Document != null)
                    {
                        GuideLineExtensionType guideLineExtensionType = GuideLineExtensionType.Infinite;
                        if (parentKey.CompareTo("GuidesRoutine") == 0)
                        {
                            guideLineExtensionType = GuideLineExtensionType.Range;
                        }
                        GuideLineTool tool = new GuideLineTool(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString("GUIDES_HOW_1"), guideLineExtensionType, GuideLineType.Central);
                        activeView.Document.ToolStack.Push(tool, true);
                    }
                }
            }
        }
         // Aktion, der der Tasteneingabe Parallelabstand zugeordnet ist.
                      public static void OnGuideHow8Click(IView activeView, string parentKey)
        {
            if (activeView != null)
            {
                if (activeView.IsGraphicView)
                {
                    if (activeView.Document != null)
                    {
                        GuideLineExtensionType guideLineExtensionType = GuideLineExtensionType.Infinite;
                        if (parentKey.CompareTo("GuidesRoutine") == 0)
                        {
                            guideLineExtensionType = GuideLineExtensionType.Range;
                        }
                        // ParallelDistance is the line type passed here; everything else matches
                        // the other GuideLineTool handlers.
                        GuideLineTool tool = new GuideLineTool(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString("GUIDES_HOW_1"), guideLineExtensionType, GuideLineType.ParallelDistance);
                        activeView.Document.ToolStack.Push(tool, true);
                    }
                }
            }
        }
         // Aktion, der der Tasteneingabe Rechteck zugeordnet ist.
        public static void OnGuideRectHow1Click(IView activeView, string parentKey)
        {
            if (activeView != null)
            {
                if (activeView.IsGraphicView)
                {
                    if (activeView.Document != null)
                    {
                        // This GuideElementTool gets only document, foil and the GUIDES_MODULE_1
                        // string, with no GuideType or shape type, unlike the circle, arc and
                        // ellipse handlers below.
                        GuideElementTool guideElementTool = new GuideElementTool(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString("GUIDES_MODULE_1"));
                        // The element tool itself is not pushed, only its InputTool, and only when
                        // that is set; a null InputTool leaves the tool stack unchanged.
                        if (guideElementTool.InputTool != null)
                        {
                            activeView.Document.ToolStack.Push(guideElementTool.InputTool, true);
                        }
                    }
                }
            }
        }
         // Aktion, der der Tasteneingabe ZweiPunkteDurchmesser zugeordnet ist.
                public static void OnGuideCircleHow1Click(IView activeView, string parentKey)
        {
            if (activeView != null)
            {
                if (activeView.IsGraphicView)
                {
                    if (activeView.Document != null)
                    {
                        // Circle guide whose shape type is
                        // ToolCircle.CircleType.TwoPointsDiameter; the InputTool is pushed only if
                        // the element tool provides one.
                        GuideElementTool guideElementTool = new GuideElementTool(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString("GUIDES_MODULE_1"), GuideType.Circle, ToolCircle.CircleType.TwoPointsDiameter);
                        if (guideElementTool.InputTool != null)
                        {
                            activeView.Document.ToolStack.Push(guideElementTool.InputTool, true);
                        }
                    }
                }
            }
        }
         // Aktion, der der Tasteneingabe ZweiPunkteRadius zugeordnet ist.
                public static void OnGuideCircleHow2Click(IView activeView, string parentKey)
        {
            if (activeView != null)
            {
                if (activeView.IsGraphicView)
                {
                    if (activeView.Document != null)
                    {
                        // Circle guide with ToolCircle.CircleType.TwoPointsRadius; otherwise
                        // identical to the diameter handler above.
                        GuideElementTool guideElementTool = new GuideElementTool(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString("GUIDES_MODULE_1"), GuideType.Circle, ToolCircle.CircleType.TwoPointsRadius);
                        if (guideElementTool.InputTool != null)
                        {
                            activeView.Document.ToolStack.Push(guideElementTool.InputTool, true);
                        }
                    }
                }
            }
        }
         // Aktion, der der Tasteneingabe ZweiPunkteRechteck zugeordnet ist.
                public static void OnGuideCircleHow3Click(IView activeView, string parentKey)
        {
            if (activeView != null)
            {
                if (activeView.IsGraphicView)
                {
                    if (activeView.Document != null)
                    {
                        // Circle guide with ToolCircle.CircleType.TwoPointsRectangle; otherwise
                        // identical to the other circle handlers.
                        GuideElementTool guideElementTool = new GuideElementTool(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString("GUIDES_MODULE_1"), GuideType.Circle, ToolCircle.CircleType.TwoPointsRectangle);
                        if (guideElementTool.InputTool != null)
                        {
                            activeView.Document.ToolStack.Push(guideElementTool.InputTool, true);
                        }
                    }
                }
            }
        }
         // Aktion, der der Tasteneingabe DreiPunkte zugeordnet ist.
                public static void OnGuideCircleHow4Click(IView activeView, string parentKey)
        {
            if (activeView != null)
            {
                if (activeView.IsGraphicView)
                {
                    if (activeView.Document != null)
                    {
                        // Circle guide with ToolCircle.CircleType.ThreePoints; otherwise identical
                        // to the other circle handlers.
                        GuideElementTool guideElementTool = new GuideElementTool(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString("GUIDES_MODULE_1"), GuideType.Circle, ToolCircle.CircleType.ThreePoints);
                        if (guideElementTool.InputTool != null)
                        {
                            activeView.Document.ToolStack.Push(guideElementTool.InputTool, true);
                        }
                    }
                }
            }
        }
         // Aktion, der der Tasteneingabe BogenDreiPunkte zugeordnet ist.
                public static void OnGuideCircleHow5Click(IView activeView, string parentKey)
        {
            if (activeView != null)
            {
                if (activeView.IsGraphicView)
                {
                    if (activeView.Document != null)
                    {
                        // Arc guide with ToolArc.ArcType.ThreePoints; the trailing true goes to
                        // the GuideElementTool constructor, while OnGuideEllipseHow3Click passes
                        // false.
                        GuideElementTool guideElementTool = new GuideElementTool(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString("GUIDES_MODULE_1"), GuideType.Arc, ToolArc.ArcType.ThreePoints, true);
                        if (guideElementTool.InputTool != null)
                        {
                            activeView.Document.ToolStack.Push(guideElementTool.InputTool, true);
                        }
                    }
                }
            }
        }
         // Aktion, der der Tasteneingabe BogenDreiPunkteRadius zugeordnet ist.
                public static void OnGuideCircleHow6Click(IView activeView, string parentKey)
        {
            if (activeView != null)
            {
                if (activeView.IsGraphicView)
                {
                    if (activeView.Document != null)
                    {
                        // Arc guide with ToolArc.ArcType.ThreePointsRadius and true as the last
                        // argument.
                        GuideElementTool guideElementTool = new GuideElementTool(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString("GUIDES_MODULE_1"), GuideType.Arc, ToolArc.ArcType.ThreePointsRadius, true);
                        if (guideElementTool.InputTool != null)
                        {
                            activeView.Document.ToolStack.Push(guideElementTool.InputTool, true);
                        }
                    }
                }
            }
        }
         // Aktion, der der Tasteneingabe EllipseZweiPunkte zugeordnet ist.
                public static void OnGuideEllipseHow1Click(IView activeView, string parentKey)
        {
            if (activeView != null)
            {
                if (activeView.IsGraphicView)
                {
                    if (activeView.Document != null)
                    {
                        // Ellipse guides take a ToolEllipse.EllipseType value, here
                        // TwoPointsRadius, instead of a circle or arc type.
                        GuideElementTool guideElementTool = new GuideElementTool(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString("GUIDES_MODULE_1"), GuideType.Ellipse, ToolEllipse.EllipseType.TwoPointsRadius);
                        if (guideElementTool.InputTool != null)
                        {
                            activeView.Document.ToolStack.Push(guideElementTool.InputTool, true);
                        }
                    }
                }
            }
        }
         // Aktion, der der Tasteneingabe EllipseZweiPunkteDurchmesser zugeordnet ist.
                public static void OnGuideEllipseHow2Click(IView activeView, string parentKey)
        {
            if (activeView != null)
            {
                if (activeView.IsGraphicView)
                {
                    if (activeView.Document != null)
                    {
                        // Ellipse guide with ToolEllipse.EllipseType.TwoPointsDiameter; otherwise
                        // identical to the handler above.
                        GuideElementTool guideElementTool = new GuideElementTool(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString("GUIDES_MODULE_1"), GuideType.Ellipse, ToolEllipse.EllipseType.TwoPointsDiameter);
                        if (guideElementTool.InputTool != null)
                        {
                            activeView.Document.ToolStack.Push(guideElementTool.InputTool, true);
                        }
                    }
                }
            }
        }
         // Aktion, der der Tasteneingabe EllipseDreiPunkte zugeordnet ist.
                public static void OnGuideEllipseHow3Click(IView activeView, string parentKey)
        {
            if (activeView != null)
            {
                if (activeView.IsGraphicView)
                {
                    if (activeView.Document != null)
                    {
                        // Passes GuideType.Arc with ToolArc.ArcType.ThreePointsRadius and false,
                        // so it differs from OnGuideCircleHow6Click only in that last argument.
                        GuideElementTool guideElementTool = new GuideElementTool(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString("GUIDES_MODULE_1"), GuideType.Arc, ToolArc.ArcType.ThreePointsRadius, false);
                        if (guideElementTool.InputTool != null)
                        {
                            activeView.Document.ToolStack.Push(guideElementTool.InputTool, true);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Starts a GuideTool3D in EnterMode.AxisX after the usual view and document checks; 3D
        /// handlers make no choice based on parentKey.
        /// </summary>
        public static void OnGuideGuide3DHow1Click(IView activeView, string parentKey)
        {
            if (activeView != null)
            {
                if (activeView.IsGraphicView)
                {
                    if (activeView.Document != null)
                    {
                        // The 3D tool gets the document, the active foil, the GUIDES_HOW_1
                        // resource string and the enter mode that selects how the spatial guide is
                        // defined.
                        GuideTool3D tool = new GuideTool3D(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString("GUIDES_HOW_1"), BGuide3D.EnterMode.AxisX);
                        activeView.Document.ToolStack.Push(tool, true);
                    }
                }
            }
        }

        /// <summary>
        /// Starts a GuideTool3D in EnterMode.AxisY after the usual view and document checks.
        /// </summary>
        public static void OnGuideGuide3DHow2Click(IView activeView, string parentKey)
        {
            if (activeView != null)
            {
                if (activeView.IsGraphicView)
                {
                    if (activeView.Document != null)
                    {
                        GuideTool3D tool = new GuideTool3D(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString("GUIDES_HOW_1"), BGuide3D.EnterMode.AxisY);
                        activeView.Document.ToolStack.Push(tool, true);
                    }
                }
            }
        }

        /// <summary>
        /// Starts a GuideTool3D in EnterMode.AxisZ after the usual view and document checks.
        /// </summary>
        public static void OnGuideGuide3DHow3Click(IView activeView, string parentKey)
        {
            if (activeView != null)
            {
                if (activeView.IsGraphicView)
                {
                    if (activeView.Document != null)
                    {
                        GuideTool3D tool = new GuideTool3D(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString("GUIDES_HOW_1"), BGuide3D.EnterMode.AxisZ);
                        activeView.Document.ToolStack.Push(tool, true);
                    }
                }
            }
        }
        /// <summary>
        /// Starts a GuideTool3D in EnterMode.TwoPoints after the usual view and document checks.
        /// </summary>
        public static void OnGuideGuide3DHow4Click(IView activeView, string parentKey)
        {
            if (activeView != null)
            {
                if (activeView.IsGraphicView)
                {
                    if (activeView.Document != null)
                    {
                        GuideTool3D tool = new GuideTool3D(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString("GUIDES_HOW_1"), BGuide3D.EnterMode.TwoPoints);
                        activeView.Document.ToolStack.Push(tool, true);
                    }
                }
            }
        }
        /// <summary>
        /// Starts a GuideTool3D in EnterMode.TwoPointsEndless after the usual view and document
        /// checks.
        /// </summary>
        public static void OnGuideGuide3DHow5Click(IView activeView, string parentKey)
        {
            if (activeView != null)
            {
                if (activeView.IsGraphicView)
                {
                    if (activeView.Document != null)
                    {
                        GuideTool3D tool = new GuideTool3D(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString("GUIDES_HOW_1"), BGuide3D.EnterMode.TwoPointsEndless);
                        activeView.Document.ToolStack.Push(tool, true);
                    }
                }
            }
        }
        /// <summary>
        /// Starts a GuideTool3D in EnterMode.AutoEdge after the usual view and document checks.
        /// </summary>
        public static void OnGuideGuide3DHow6Click(IView activeView, string parentKey)
        {
            if (activeView != null)
            {
                if (activeView.IsGraphicView)
                {
                    if (activeView.Document != null)
                    {
                        GuideTool3D tool = new GuideTool3D(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString("GUIDES_HOW_1"), BGuide3D.EnterMode.AutoEdge);
                        activeView.Document.ToolStack.Push(tool, true);
                    }
                }
            }
        }
        /// <summary>
        /// Starts a GuideTool3D in EnterMode.ParallelEdgePlane after the usual view and document
        /// checks.
        /// </summary>
        public static void OnGuideGuide3DHow7Click(IView activeView, string parentKey)
        {
            if (activeView != null)
            {
                if (activeView.IsGraphicView)
                {
                    if (activeView.Document != null)
                    {
                        GuideTool3D tool = new GuideTool3D(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString("GUIDES_HOW_1"), BGuide3D.EnterMode.ParallelEdgePlane);
                        activeView.Document.ToolStack.Push(tool, true);
                    }
                }
            }
        }
        /// <summary>
        /// Starts a GuideTool3D in EnterMode.ParallelEdgePlaneDistance after the usual view and
        /// document checks.
        /// </summary>
        public static void OnGuideGuide3DHow8Click(IView activeView, string parentKey)
        {
            if (activeView != null)
            {
                if (activeView.IsGraphicView)
                {
                    if (activeView.Document != null)
                    {
                        GuideTool3D tool = new GuideTool3D(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString("GUIDES_HOW_1"), BGuide3D.EnterMode.ParallelEdgePlaneDistance);
                        activeView.Document.ToolStack.Push(tool, true);
                    }
                }
            }
        }
        /// <summary>
        /// Starts a GuideTool3D in EnterMode.TwoPointsEndlessPlane after the usual view and
        /// document checks.
        /// </summary>
        public static void OnGuideGuide3DHow9Click(IView activeView, string parentKey)
        {
            if (activeView != null)
            {
                if (activeView.IsGraphicView)
                {
                    if (activeView.Document != null)
                    {
                        GuideTool3D tool = new GuideTool3D(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString("GUIDES_HOW_1"), BGuide3D.EnterMode.TwoPointsEndlessPlane);
                        activeView.Document.ToolStack.Push(tool, true);
                    }
                }
            }
        }
        /// <summary>
        /// Starts a GuideTool3D in EnterMode.OrthogonalPlane after the usual view and document
        /// checks.
        /// </summary>
        public static void OnGuideGuide3DHow10Click(IView activeView, string parentKey)
        {
            if (activeView != null)
            {
                if (activeView.IsGraphicView)
                {
                    if (activeView.Document != null)
                    {
                        GuideTool3D tool = new GuideTool3D(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString("GUIDES_HOW_1"), BGuide3D.EnterMode.OrthogonalPlane);
                        activeView.Document.ToolStack.Push(tool, true);
                    }
                }
            }
        }
        /// <summary>
        /// Starts a GuideTool3D in EnterMode.VerticalPlane after the usual view and document
        /// checks.
        /// </summary>
        public static void OnGuideGuide3DHow11Click(IView activeView, string parentKey)
        {
            if (activeView != null)
            {
                if (activeView.IsGraphicView)
                {
                    if (activeView.Document != null)
                    {
                        GuideTool3D tool = new GuideTool3D(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString("GUIDES_HOW_1"), BGuide3D.EnterMode.VerticalPlane);
                        activeView.Document.ToolStack.Push(tool, true);
                    }
                }
            }
        }
        /// <summary>
        /// Starts a GuideTool3D in EnterMode.HorizontalPlane after the usual view and document
        /// checks.
        /// </summary>
        public static void OnGuideGuide3DHow12Click(IView activeView, string parentKey)
        {
            if (activeView != null)
            {
                if (activeView.IsGraphicView)
                {
                    if (activeView.Document != null)
                    {
                        GuideTool3D tool = new GuideTool3D(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString("GUIDES_HOW_1"), BGuide3D.EnterMode.HorizontalPlane);
                        activeView.Document.ToolStack.Push(tool, true);
                    }
                }
            }
        }

        /// <summary>
        /// Right-click on the guides menu opens the dialog of the guide properties registered for
        /// BGuide, without starting a tool.
        /// </summary>
        public static void OnGuidesRightClick(IView activeView, string subToolKey)
        {
            System.Windows.Forms.DialogResult dialogResult;

            // The as cast yields null when no entry is registered or it has another type, and then
            // no dialog is shown. The lookup matches the one in GuideRectTool, which reads its
            // guide settings the same way.
            GuideProperties guideProperties = Application.BaseProps.FindBaseProperties(typeof(BGuide), 0) as GuideProperties;
            if (guideProperties != null)
            {
                dialogResult = guideProperties.ShowDialog();
            }
        }

        /// <summary>
        /// Right-click on a single guide entry opens the same guide properties dialog as
        /// OnGuidesRightClick.
        /// </summary>
        public static void OnGuidesHowRightClick(IView activeView, string howToolKey, string parentKey)
        {
            System.Windows.Forms.DialogResult dialogResult;

            // Same lookup as above: a missing or differently typed entry means no dialog appears.
            GuideProperties guideProperties = Application.BaseProps.FindBaseProperties(typeof(BGuide), 0) as GuideProperties;
            if (guideProperties != null)
            {
                dialogResult = guideProperties.ShowDialog();
            }
        }
    }
}
