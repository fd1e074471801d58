/*
 * Command handlers of the PsiTherm3D plug-in start interactive tools by pushing them on a
 * document's tool stack; each one takes the view it was called from and a command id. The drawing
 * commands (super bars, super slabs, roofs, boundary areas, boundary slabs and U-value areas)
 * build one tool on the view's document and active foil, with a text from ResourceHelper. Each
 * hooks the tool's OnAddGuides event to the shared OnToolAddGuides handler before the push. The
 * trim, cut and solid-difference commands push an operation tool first and then a selection tool
 * built around it, so selection ends up on top. The move, copy and rotate commands take the
 * document and foil from Brivelin.CyCore.Application instead of the view, and call InitToolStack
 * after the push. The heat-flow command hands the view to CalculateHeatFlow.
 */
using System;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Brivelin.PlugIns.PsiTherm3D;
using System.Resources;

using Brivelin.DalraVel;
using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.PrilaZo;

using DortaRo.Common.Tools;
using DortaRo.Elements.BarTools;
using DortaRo.Elements.Edit;
using DortaRo.Elements.MoveAndCopy;
using DortaRo.Elements.BarElements;
using DortaRo;
using DortaRo.Elements;

using Brivelin.CyCore.Cursors;

using Brivelin.CyCore.Collections;


using Brivelin.PlugIns.PsiTherm3D.Elements3D.Tools;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Superelements;
using System.Drawing.Drawing2D;
using Brivelin.PlugIns.PsiTherm3D.Elements3D;
using System.Xml.Serialization;


using Brivelin.CySolid;
using Brivelin.CyGUI;
using System.Drawing.Imaging;
using DortaRo.Common;
using System.Diagnostics;
using Brivelin.CyMath;
using Brivelin.MeltaBex;
using System.Runtime.InteropServices;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.UValue;

namespace Brivelin.PlugIns.PsiTherm3D
{
    public partial class PsiTherm3D : IPlugIn, Brivelin.CyCore.Licensing.ILicenseComponent, Brivelin.CyCore.Licensing.ILicenseComponentDialog
    {
        /// <summary>
        /// Starts the two-point super bar tool, the only drawing command here that hands its tool a
        /// BarBaseProperties object. The set found for SuperBarElement at index 0 is reused if
        /// there is one; otherwise a new set is made for this call.
        /// </summary>
        private void OnSuperBarPlane2P(IView view, Guid commandId)
        {
            try
            {
                // The lookup result is cast with as, so both a missing entry and an entry of
                // another type give null and take the branch below.
                BarBaseProperties properties = Brivelin.CyCore.Application.BaseProps.FindBaseProperties(typeof(SuperBarElement), 0, typeof(BarBaseProperties)) as BarBaseProperties;
                if (properties == null)
                {
                    // The new set is built for the same element type and index 0. This method only
                    // passes it to the tool and does not store it back.
                    properties = new BarBaseProperties(typeof(SuperBarElement), 0, true);
                }
                // Besides the document, foil and resource text, this constructor takes a null
                // argument, the exclusive mode ExclusiveToTopPaneStack and the properties object.
                SuperBarToolPlane2P superBarToolPlane2P = new SuperBarToolPlane2P(view.Document, view.ActiveFoil, ResourceHelper.GetString(11777), null, Brivelin.CyCore.Tools.Tool.ExclusiveMode.ExclusiveToTopPaneStack, properties);
                // Guide requests raised by the tool go to OnToolAddGuides, the handler that each
                // drawing command in this class subscribes.
                superBarToolPlane2P.OnAddGuides += this.OnToolAddGuides;
                // The tool is pushed on top of the stack (the cursor cleared). Every drawing
                // command below starts its tool this way.
                view.Document.ToolStack.Push(superBarToolPlane2P, true);
            }
            catch (Exception ex)
            {
                // Any failure in the lookup, construction or push ends here. Only the exception's
                // stack trace, not its message, goes to Logging.Log, and the exception is not
                // rethrown, so the command just returns.
                Logging.Log(this, ex.StackTrace);
            }

        }

        private void OnEmptyCommand1(IView view, Guid commandId)
        {
          
        }

        private void OnEmptyCommand2(IView view, Guid commandId)
        {
          
        }

        /// <summary>
        /// Starts the rectangle super slab tool. Unlike the super bar command it passes no base
        /// properties, only the document, the active foil and its own resource text.
        /// </summary>
        private void OnSuperSlabRect(IView view, Guid commandId)
        {
            
            try
            {
                // The variable keeps the name used in the super bar command, but it holds a
                // SuperSlabToolRect.
                SuperSlabToolRect superBarToolPlane2P = new SuperSlabToolRect(view.Document, view.ActiveFoil, ResourceHelper.GetString(11816));
                superBarToolPlane2P.OnAddGuides += this.OnToolAddGuides;
                view.Document.ToolStack.Push(superBarToolPlane2P, true);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
            }

        }

        /// <summary>
        /// Same steps as the rectangle slab command, with the on-plane rectangle slab tool and a
        /// different resource text.
        /// </summary>
        private void OnSuperSlabRectOnPlane(IView view, Guid commandId)
        {

            try
            {
                SuperSlabToolRectOnPlane superBarToolPlane2P = new SuperSlabToolRectOnPlane(view.Document, view.ActiveFoil, ResourceHelper.GetString(11853));
                superBarToolPlane2P.OnAddGuides += this.OnToolAddGuides;
                view.Document.ToolStack.Push(superBarToolPlane2P, true);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
            }

        }

        /// <summary>
        /// Polygon variant of the super slab command. Construction, guide hook-up, push and the
        /// logging catch follow the rectangle version.
        /// </summary>
        private void OnSuperSlabPoly(IView view, Guid commandId)
        {
            try
            {
                SuperSlabToolPoly superBarToolPlane2P = new SuperSlabToolPoly(view.Document, view.ActiveFoil, ResourceHelper.GetString(11900));
                superBarToolPlane2P.OnAddGuides += this.OnToolAddGuides;
                view.Document.ToolStack.Push(superBarToolPlane2P, true);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
            }

        }

        /// <summary>
        /// On-plane polygon variant of the super slab command, with its own resource text.
        /// </summary>
        private void OnSuperSlabPolyOnPlane(IView view, Guid commandId)
        {

            try
            {
                SuperSlabToolPolyOnPlane superBarToolPlane2P = new SuperSlabToolPolyOnPlane(view.Document, view.ActiveFoil, ResourceHelper.GetString(11937));
                superBarToolPlane2P.OnAddGuides += this.OnToolAddGuides;
                view.Document.ToolStack.Push(superBarToolPlane2P, true);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
            }

        }

        /// <summary>
        /// Starts the single roof tool. The three roof commands follow the slab pattern: one tool
        /// each, a distinct resource text each, guides hooked, then the push.
        /// </summary>
        private void OnRoofSingle(IView view, Guid commandId)
        {

            try
            {
                RoofToolSingle superBarToolPlane2P = new RoofToolSingle(view.Document, view.ActiveFoil, ResourceHelper.GetString(11984));
                superBarToolPlane2P.OnAddGuides += this.OnToolAddGuides;
                view.Document.ToolStack.Push(superBarToolPlane2P, true);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
            }

        }

        /// <summary>
        /// Same sequence as the single roof command, with the hip rafter roof tool.
        /// </summary>
        private void OnRoofHipRafter(IView view, Guid commandId)
        {

            try
            {
                RoofToolHipRafter superBarToolPlane2P = new RoofToolHipRafter(view.Document, view.ActiveFoil, ResourceHelper.GetString(12033));
                superBarToolPlane2P.OnAddGuides += this.OnToolAddGuides;
                view.Document.ToolStack.Push(superBarToolPlane2P, true);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
            }

        }

        /// <summary>
        /// Same sequence as the single roof command, with the valley rafter roof tool.
        /// </summary>
        private void OnRoofValleyRafter(IView view, Guid commandId)
        {

            try
            {
                RoofToolValleyRafter superBarToolPlane2P = new RoofToolValleyRafter(view.Document, view.ActiveFoil, ResourceHelper.GetString(12088));
                superBarToolPlane2P.OnAddGuides += this.OnToolAddGuides;
                view.Document.ToolStack.Push(superBarToolPlane2P, true);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
            }

        }

        /// <summary>
        /// The boundary area commands cover two shapes (rectangle, polygon) times three
        /// BoundaryType values (inside, outside, free). The six handlers differ only in tool class
        /// and BoundaryType, and all six pass the same resource text.
        /// </summary>
        private void OnBoundaryAreaRectInside(IView view, Guid commandId)
        {
            try
            {


                // The BoundaryType goes in as the third constructor argument, the same position
                // the polygon tool uses. Only this value tells inside, outside and free apart.
                BoundaryAreaToolRectOnPlane superBarToolPlane2P = new BoundaryAreaToolRectOnPlane(view.Document, view.ActiveFoil, BoundaryType.inside, ResourceHelper.GetString(12149));
                superBarToolPlane2P.OnAddGuides += this.OnToolAddGuides;
                view.Document.ToolStack.Push(superBarToolPlane2P, true);

            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
            }

        }

        /// <summary>
        /// Polygon shape with BoundaryType.inside. Otherwise identical to the rectangle inside
        /// command.
        /// </summary>
        private void OnBoundaryAreaPolyInside(IView view, Guid commandId)
        {
            try
            {


                BoundaryAreaToolPolyOnPlane superBarToolPlane2P = new BoundaryAreaToolPolyOnPlane(view.Document, view.ActiveFoil, BoundaryType.inside, ResourceHelper.GetString(12149));
                superBarToolPlane2P.OnAddGuides += this.OnToolAddGuides;
                view.Document.ToolStack.Push(superBarToolPlane2P, true);

            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
            }

        }

        /// <summary>
        /// Rectangle shape with BoundaryType.outside.
        /// </summary>
        private void OnBoundaryAreaRectOutside(IView view, Guid commandId)
        {
            try
            {


                BoundaryAreaToolRectOnPlane superBarToolPlane2P = new BoundaryAreaToolRectOnPlane(view.Document, view.ActiveFoil, BoundaryType.outside, ResourceHelper.GetString(12149));
                superBarToolPlane2P.OnAddGuides += this.OnToolAddGuides;
                view.Document.ToolStack.Push(superBarToolPlane2P, true);

            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
            }

        }

        /// <summary>
        /// Polygon shape with BoundaryType.outside.
        /// </summary>
        private void OnBoundaryAreaPolyOutside(IView view, Guid commandId)
        {
            try
            {


                BoundaryAreaToolPolyOnPlane superBarToolPlane2P = new BoundaryAreaToolPolyOnPlane(view.Document, view.ActiveFoil, BoundaryType.outside, ResourceHelper.GetString(12149));
                superBarToolPlane2P.OnAddGuides += this.OnToolAddGuides;
                view.Document.ToolStack.Push(superBarToolPlane2P, true);

            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
            }

        }

        /// <summary>
        /// Rectangle shape with BoundaryType.free.
        /// </summary>
        private void OnBoundaryAreaRectFree(IView view, Guid commandId)
        {
            try
            {


                BoundaryAreaToolRectOnPlane superBarToolPlane2P = new BoundaryAreaToolRectOnPlane(view.Document, view.ActiveFoil, BoundaryType.free, ResourceHelper.GetString(12149));
                superBarToolPlane2P.OnAddGuides += this.OnToolAddGuides;
                view.Document.ToolStack.Push(superBarToolPlane2P, true);

            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
            }

        }

        /// <summary>
        /// Polygon shape with BoundaryType.free.
        /// </summary>
        private void OnBoundaryAreaPolyFree(IView view, Guid commandId)
        {
            try
            {


                BoundaryAreaToolPolyOnPlane superBarToolPlane2P = new BoundaryAreaToolPolyOnPlane(view.Document, view.ActiveFoil, BoundaryType.free, ResourceHelper.GetString(12149));
                superBarToolPlane2P.OnAddGuides += this.OnToolAddGuides;
                view.Document.ToolStack.Push(superBarToolPlane2P, true);

            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
            }

        }

        /// <summary>
        /// The boundary slab commands repeat the boundary area grid with BoundarySlab tool classes.
        /// All six share one resource text, which differs from the boundary area text.
        /// </summary>
        private void OnBoundarySlabRectInside(IView view, Guid commandId)
        {
            try
            {


                // The inside, outside and free variants below change only this BoundaryType
                // argument and the choice between the Rect and Poly tool classes.
                BoundarySlabToolRectOnPlane superBarToolPlane2P = new BoundarySlabToolRectOnPlane(view.Document, view.ActiveFoil, BoundaryType.inside, ResourceHelper.GetString(12194));
                superBarToolPlane2P.OnAddGuides += this.OnToolAddGuides;
                view.Document.ToolStack.Push(superBarToolPlane2P, true);

            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
            }

        }

        /// <summary>
        /// Polygon boundary slab with BoundaryType.inside.
        /// </summary>
        private void OnBoundarySlabPolyInside(IView view, Guid commandId)
        {
            try
            {


                BoundarySlabToolPolyOnPlane superBarToolPlane2P = new BoundarySlabToolPolyOnPlane(view.Document, view.ActiveFoil, BoundaryType.inside, ResourceHelper.GetString(12194));
                superBarToolPlane2P.OnAddGuides += this.OnToolAddGuides;
                view.Document.ToolStack.Push(superBarToolPlane2P, true);

            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
            }

        }

        /// <summary>
        /// Rectangle boundary slab with BoundaryType.outside.
        /// </summary>
        private void OnBoundarySlabRectOutside(IView view, Guid commandId)
        {
            try
            {


                BoundarySlabToolRectOnPlane superBarToolPlane2P = new BoundarySlabToolRectOnPlane(view.Document, view.ActiveFoil, BoundaryType.outside, ResourceHelper.GetString(12194));
                superBarToolPlane2P.OnAddGuides += this.OnToolAddGuides;
                view.Document.ToolStack.Push(superBarToolPlane2P, true);

            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
            }

        }

        /// <summary>
        /// Polygon boundary slab with BoundaryType.outside.
        /// </summary>
        private void OnBoundarySlabPolyOutside(IView view, Guid commandId)
        {
            try
            {


                BoundarySlabToolPolyOnPlane superBarToolPlane2P = new BoundarySlabToolPolyOnPlane(view.Document, view.ActiveFoil, BoundaryType.outside, ResourceHelper.GetString(12194));
                superBarToolPlane2P.OnAddGuides += this.OnToolAddGuides;
                view.Document.ToolStack.Push(superBarToolPlane2P, true);

            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
            }

        }

        /// <summary>
        /// Rectangle boundary slab with BoundaryType.free.
        /// </summary>
        private void OnBoundarySlabRectFree(IView view, Guid commandId)
        {
            try
            {


                BoundarySlabToolRectOnPlane superBarToolPlane2P = new BoundarySlabToolRectOnPlane(view.Document, view.ActiveFoil, BoundaryType.free, ResourceHelper.GetString(12194));
                superBarToolPlane2P.OnAddGuides += this.OnToolAddGuides;
                view.Document.ToolStack.Push(superBarToolPlane2P, true);

            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
            }

        }

        /// <summary>
        /// Polygon boundary slab with BoundaryType.free.
        /// </summary>
        private void OnBoundarySlabPolyFree(IView view, Guid commandId)
        {
            try
            {
                BoundarySlabToolPolyOnPlane superBarToolPlane2P = new BoundarySlabToolPolyOnPlane(view.Document, view.ActiveFoil, BoundaryType.free, ResourceHelper.GetString(12194));
                superBarToolPlane2P.OnAddGuides += this.OnToolAddGuides;
                view.Document.ToolStack.Push(superBarToolPlane2P, true);

            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
            }

        }

        /// <summary>
        /// Starts the on-plane rectangle U-value area tool. It takes no BoundaryType, and it shares
        /// its resource text with the polygon U-value command.
        /// </summary>
        private void OnUValueAreaRect(IView view, Guid commandId)
        {

            try
            {


                UValueAreaToolRectOnPlane superBarToolPlane2P = new UValueAreaToolRectOnPlane(view.Document, view.ActiveFoil, ResourceHelper.GetString(12243));
                superBarToolPlane2P.OnAddGuides += this.OnToolAddGuides;
                view.Document.ToolStack.Push(superBarToolPlane2P, true);

            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
            }

        }

        /// <summary>
        /// Polygon counterpart of the U-value area command, with the same resource text and the
        /// same steps.
        /// </summary>
        private void OnUValueAreaPoly(IView view, Guid commandId)
        {

            try
            {


                UValueAreaToolPolyOnPlane superBarToolPlane2P = new UValueAreaToolPolyOnPlane(view.Document, view.ActiveFoil, ResourceHelper.GetString(12243));
                superBarToolPlane2P.OnAddGuides += this.OnToolAddGuides;
                view.Document.ToolStack.Push(superBarToolPlane2P, true);

            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
            }

        }

        /// <summary>
        /// Trim mode 1 builds a BarToolTrim with mode argument 1 and pushes it. It then builds a
        /// BarToolSelect that receives the trim tool and pushes that too, so the selection tool
        /// sits above the trim tool when the method returns. No guide handler is hooked here.
        /// </summary>
        private void OnBarTrimMode1(IView view, Guid commandId)
        {
            try
            {
                // One status text is read once and assigned to both tools, and both get the same
                // caption text.
                string x = ResourceHelper.GetString(12284);
                BarToolTrim superBarToolPlane2P = new BarToolTrim(view.Document, view.ActiveFoil, ResourceHelper.GetString(12305), null, Brivelin.CyCore.Tools.Tool.ExclusiveMode.ExclusiveToTopPaneStack, 1);
                superBarToolPlane2P.statusText = x;
                // The trim tool must go on the stack before the selection tool. Pushing them the
                // other way round would leave the trim tool on top.
                view.Document.ToolStack.Push(superBarToolPlane2P, true);
                // The trim tool is the third constructor argument, which links the selection tool
                // to the tool under it.
                BarToolSelect superBarToolPlane2P2 = new BarToolSelect(view.Document, view.ActiveFoil, superBarToolPlane2P, ResourceHelper.GetString(12305), null, null);
                superBarToolPlane2P2.statusText = x;
                view.Document.ToolStack.Push(superBarToolPlane2P2, true);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
            }

        }

        /// <summary>
        /// Same pair of tools as trim mode 1; only the mode argument passed to BarToolTrim is 2.
        /// </summary>
        private void OnBarTrimMode2(IView view, Guid commandId)
        {

            try
            {

                string text = ResourceHelper.GetString(12284);
                // The last constructor argument is the mode value, 2 here and 1 in the mode 1
                // command.
                BarToolTrim old1 = new BarToolTrim(view.Document, view.ActiveFoil, ResourceHelper.GetString(12305), null, Brivelin.CyCore.Tools.Tool.ExclusiveMode.ExclusiveToTopPaneStack, 2);
                old1.statusText = text;
                view.Document.ToolStack.Push(old1, true);
                BarToolSelect old2 = new BarToolSelect(view.Document, view.ActiveFoil, old1, ResourceHelper.GetString(12305), null, null);
                old2.statusText = text;
                view.Document.ToolStack.Push(old2, true);

            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
            }

        }

        /// <summary>
        /// Cut mode 1 follows the trim pattern with element tools. An ElementToolCut with mode 1 is
        /// pushed first, then a CadToolSelectElements that is given the cut tool.
        /// </summary>
        private void OnElementCutMode1(IView view, Guid commandId)
        {
            try
            {


                string text = ResourceHelper.GetString(12328);
                ElementToolCut old1 = new ElementToolCut(view.Document, view.ActiveFoil, ResourceHelper.GetString(12349), null, Brivelin.CyCore.Tools.Tool.ExclusiveMode.ExclusiveToTopPaneStack, 1);
                old1.statusText = text;
                view.Document.ToolStack.Push(old1, true);
                CadToolSelectElements old2 = new CadToolSelectElements(view.Document, view.ActiveFoil, old1, ResourceHelper.GetString(12349), null, null);
                old2.statusText = text;
                view.Document.ToolStack.Push(old2, true);

            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
            }

        }

        /// <summary>
        /// Cut mode 2 builds the same pair with mode 2, but it has no try/catch, so an exception
        /// from construction or a push reaches the caller instead of being logged.
        /// </summary>
        private void OnElementCutMode2(IView view, Guid commandId)
        {

            string text = ResourceHelper.GetString(12328);
            ElementToolCut cutTool = new ElementToolCut(view.Document, view.ActiveFoil, ResourceHelper.GetString(12349), null, Brivelin.CyCore.Tools.Tool.ExclusiveMode.ExclusiveToTopPaneStack, 2);
            cutTool.statusText = text;
            view.Document.ToolStack.Push(cutTool, true);
            CadToolSelectElements selectTool = new CadToolSelectElements(view.Document, view.ActiveFoil, cutTool, ResourceHelper.GetString(12349), null, null);
            selectTool.statusText = text;
            view.Document.ToolStack.Push(selectTool, true);

        }

        /// <summary>
        /// Solid difference uses the same operation-plus-selection pair. Its status text comes from
        /// a different resource text than its caption.
        /// </summary>
        private void OnDiffSolids(IView view, Guid commandId)
        {
            string text = ResourceHelper.GetString(7578);
            EleToolDiffSolids old1 = new EleToolDiffSolids(view.Document, view.ActiveFoil, ResourceHelper.GetString(12378), null, Brivelin.CyCore.Tools.Tool.ExclusiveMode.ExclusiveToTopPaneStack);
            old1.statusText = text;
            // The difference tool already exists when the help message is shown. If
            // ShowHelpMessge(1) returns false, the method returns before any push and the tool
            // stack is left as it was.
            if (!EleToolDiffSolids.ShowHelpMessge(1))
            {
                return;
            }
            // The operation tool is pushed only after the help check passes. The selection tool
            // built around it then goes on top.
            view.Document.ToolStack.Push(old1, true);
            CadToolSelectElements old2 = new CadToolSelectElements(view.Document, view.ActiveFoil, old1, ResourceHelper.GetString(12378), null, null);
            old2.statusText = text;
            view.Document.ToolStack.Push(old2, true);

        }

        /// <summary>
        /// The move, copy and rotate commands do not use the view argument. They take the document
        /// and foil from Brivelin.CyCore.Application, so they act on the application's active
        /// document rather than on view.Document.
        /// </summary>
        private void OnMoveXYZ(IView view, Guid commandId)
        {
            Tool3DMoveXYZ moveTool = new Tool3DMoveXYZ(Brivelin.CyCore.Application.ActiveDocument, Brivelin.CyCore.Application.ActiveFoil, ResourceHelper.GetString(12417), null, Brivelin.CyCore.Tools.Tool.ExclusiveMode.ExclusiveToTopPaneStack);
            moveTool.OnAddGuides += this.OnToolAddGuides;
            // The push comes before InitToolStack, so the tool is already on the stack when it is
            // set up with a second resource text. There is no try/catch, so errors reach the
            // caller.
            Brivelin.CyCore.Application.ActiveDocument.ToolStack.Push(moveTool, true);
            moveTool.InitToolStack(ResourceHelper.GetString(7804));
        }

        /// <summary>
        /// Same sequence as the XYZ move command, with the in-plane move tool and its own pair of
        /// resource texts.
        /// </summary>
        private void OnMoveInPlane(IView view, Guid commandId)
        {
            Tool3DMoveInPlane moveTool = new Tool3DMoveInPlane(Brivelin.CyCore.Application.ActiveDocument, Brivelin.CyCore.Application.ActiveFoil, ResourceHelper.GetString(12452), null, Brivelin.CyCore.Tools.Tool.ExclusiveMode.ExclusiveToTopPaneStack);
            moveTool.OnAddGuides += this.OnToolAddGuides;
            Brivelin.CyCore.Application.ActiveDocument.ToolStack.Push(moveTool, true);
            moveTool.InitToolStack(ResourceHelper.GetString(7908));
        }


        /// <summary>
        /// Rotate follows the move pattern: construct on the active document and foil, hook guides,
        /// push, then InitToolStack with its own text.
        /// </summary>
        private void OnRotatePlane(IView view, Guid commandId)
        {
            Tool3DRotatePlane rotateTool = new Tool3DRotatePlane(Brivelin.CyCore.Application.ActiveDocument, Brivelin.CyCore.Application.ActiveFoil, ResourceHelper.GetString(12489), null, Brivelin.CyCore.Tools.Tool.ExclusiveMode.ExclusiveToTopPaneStack);
            rotateTool.OnAddGuides += this.OnToolAddGuides;
            Brivelin.CyCore.Application.ActiveDocument.ToolStack.Push(rotateTool, true);
            rotateTool.InitToolStack(ResourceHelper.GetString(8014));
        }


        /// <summary>
        /// Copy uses the same sequence as move. Only the tool class and the two resource texts
        /// differ.
        /// </summary>
        private void OnCopyXYZ(IView view, Guid commandId)
        {
            Tool3DCopyXYZ copyTool = new Tool3DCopyXYZ(Brivelin.CyCore.Application.ActiveDocument, Brivelin.CyCore.Application.ActiveFoil, ResourceHelper.GetString(12530), null, Brivelin.CyCore.Tools.Tool.ExclusiveMode.ExclusiveToTopPaneStack);
            copyTool.OnAddGuides += this.OnToolAddGuides;
            Brivelin.CyCore.Application.ActiveDocument.ToolStack.Push(copyTool, true);
            copyTool.InitToolStack(ResourceHelper.GetString(8232));
        }

        /// <summary>
        /// Runs the heat-flow calculation for the calling view, with false as the second argument.
        /// An exception is logged by its stack trace and not rethrown, as in the drawing commands.
        /// </summary>
        private void OnCalculateHeatFlow(IView view, Guid commandId)
        {
            try
            {
                CalculateHeatFlow(view, false);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace);
            }
        }
    }
}
