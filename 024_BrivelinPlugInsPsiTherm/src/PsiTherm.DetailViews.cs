/*
 * Builds and copies PsiTherm detail views in a 2D drawing document. The Start handlers put a mode
 * and a module calculation type into a StartMode and pass it to StartDrawing. CreatePsiDetail
 * applies any pending currentStartMode to the one PsiDetailElement it inserts, then clears it. A
 * new view goes through CreatePsiDetailView, which creates a graphics view manager and a view,
 * then calls CreatePsiDetail. Copying goes from CopyViewAsPsiDetail to CopyView, which either
 * clones the source detail and its objects through FinishCopyView or builds a fresh detail.
 * InsertStandardElements attaches the net, color, iso and heat-flow layers, plus a module layer
 * when the mode and ah allow it.
 */
using System;
using System.Windows.Forms;

// used namespaces
using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Guides;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.PlugIn;
using Brivelin.PrilaZo;
using Brivelin.CyCore.Licensing;
using Brivelin.DalraVel;

using Brivelin.PlugIns.PsiTherm.Elements;

namespace Brivelin.PlugIns.PsiTherm
{
    /// <summary>
    /// Main class for PsiTherm 
    /// </summary>
    public partial class PsiTherm : Brivelin.DalraVel.IPlugIn, Brivelin.CyCore.Licensing.ILicenseComponent, Brivelin.CyCore.Licensing.ILicenseComponentDialog,
        IPsiTherm
  {

    
    #region -- private members - singleton

    /// <summary>
    /// Returns a 64-bit mask with only bit 14 set (value 16384) when ah is zero or greater,
    /// otherwise 0. InsertStandardElements uses the same ah test to decide whether a module layer
    /// may be added.
    /// </summary>
    internal static ulong ModuleFeatureFlags
    {
      get
      {
        UInt64 flags = 0;
        if (ah >= 0)
          flags = (UInt64)1 << 14;
        return flags;
      }
    }

    #endregion

    #region -- IPsiTherm member

    /// <summary>
    /// Plain psi calculation without a module: the StartMode carries psiTherm with calculation type
    /// none and goes to StartDrawing with the event args.
    /// </summary>
    private void StartPsiTherm(Brivelin.CyCore.PlugIn.ProjectStartCategorieEventArgs e)
    {
      PsiTherm.StartMode detail = new PsiTherm.StartMode();
      detail.Modus = ePsiThermModus.psiTherm;
      detail.ModuleCalcTyp = ePsiThermModuleCalcType.none;
      this.StartDrawing(e, detail);
    }

    /// <summary>
    /// Same as StartPsiTherm except for two values: module mode, with the reference calculation
    /// type.
    /// </summary>
    private void StartModuleReference(Brivelin.CyCore.PlugIn.ProjectStartCategorieEventArgs e)
    {
      PsiTherm.StartMode detail = new PsiTherm.StartMode();
      detail.Modus = ePsiThermModus.psiTherm_Module;
      detail.ModuleCalcTyp = ePsiThermModuleCalcType.reference;
      this.StartDrawing(e, detail);
    }

    /// <summary>
    /// Module mode with the real_geometry calculation type; otherwise identical to the other two
    /// start handlers.
    /// </summary>
    private void StartModuleRealGeometry(Brivelin.CyCore.PlugIn.ProjectStartCategorieEventArgs e)
    {
      PsiTherm.StartMode detail = new PsiTherm.StartMode();
      detail.Modus = ePsiThermModus.psiTherm_Module;
      detail.ModuleCalcTyp = ePsiThermModuleCalcType.real_geometry;
      this.StartDrawing(e, detail);
    }

    /// <summary>
    /// psi simple 
    /// </summary>
    /// <param name="doc"></param>
    /// <param name="foil"></param>
    /// <param name="scale"></param>
    /// <param name="view"></param>
    /// <param name="viewMap"></param>
    private void CreatePsiDetailView(Brivelin.CyCore.Document doc, Brivelin.CyCore.BFoil foil, double scale, out Brivelin.CyCore.IView view, out Brivelin.CyCore.ViewMapGeo viewMap)
    {
      // Scale is set on the manager before the view exists. CreatePsiDetail later copies vm.Scale
      // into the foil's ViewProps, so this value becomes the detail's stored scale.
      Brivelin.CyCore.ViewManGraphics viewMan = new Brivelin.CyCore.ViewManGraphics(doc, null);
      viewMan.Scale = scale;
      view = Brivelin.CyCore.Application.CreateView(doc, viewMan, foil, false);
      viewMap = view.ViewMap as Brivelin.CyCore.ViewMapGeo;
      // If the created view has no geometric view map (for example a 3D map), the out view is
      // still set but viewMap is null and no detail is created. Callers must check viewMap before
      // using it.
      if (viewMap == null)
        return;

      // The view's own foil becomes the active foil. The detail is searched for on this same foil
      // further down.
      viewMap.ActiveFoil = viewMap.ViewFoil;

      //#6600 Plugin PsiTherm -> Setting ViewManGraphics.ViewManKey
      viewMan.ViewManKey = VIEMAN_PSIDETAIL_GUID;

      // CreatePsiDetail writes the name and scale into this foil, so it is expected to be a
      // BView2D.
      Brivelin.CyCore.BView2D viewFoil = viewMap.ViewFoil as Brivelin.CyCore.BView2D;

      //create detailelement 
      PsiTherm.CreatePsiDetail(ResourceHelper.GetString("str_Psi-DetailDefault6967"), view, viewMap, viewMan, viewFoil, true);

      // The lookup, view naming and toolbar activation are best effort. Any exception here is
      // swallowed, so the created view still reaches the caller through the out parameters.
      try
      {
        // Find scans the view foil for the detail element that CreatePsiDetail has just inserted.
        Brivelin.PlugIns.PsiTherm.Elements.PsiDetailElement detail = Brivelin.PlugIns.PsiTherm.Elements.PsiDetailElement.Find(viewMap.ViewFoil);

        if (detail != null)
        {
          // The detail's properties take the view through SetViewName once the view is fully set
          // up.
          detail.PsiProps.SetViewName(view);

          // The plugin's category tool object is fetched by category ID. Only if one exists are
          // its toolbars activated in the main window.
          object toolObject = Brivelin.CyCore.Application.MDIParent.CategoryGetToolObject(categoryToolsData.CategoryID);
          if (toolObject != null)
            Brivelin.CyCore.Application.MDIParent.MainToolbarsManager_ActivatePluginTools(toolObject);
        }
      }
      catch { }
    }

    /// <summary>
    /// copy and scale view on PsiTherm functionality 
    /// </summary>
    /// <param name="viewFrom"></param>
    /// <param name="newName"></param>
    /// <param name="calcPsi"></param>
    /// <returns></returns>
    private static Brivelin.CyCore.IView CopyView(Brivelin.CyCore.IView viewFrom, string newName, bool calcPsi)
    {
      // A null view or document returns null without logging anything.
      if (viewFrom == null || viewFrom.Document == null)
        return null;

      // 3D views are never copied; only geometric 2D maps continue.
      if (viewFrom.ViewMap is Brivelin.CyCore.ViewMap3D)
        return null;

      try
      {
        Brivelin.CyCore.IView newView = null;
        Brivelin.CyCore.IView sourceView = viewFrom;
        Brivelin.CyCore.ViewMapGeo newViewMap = null;
        // The new manager is bound to the source document and stays disabled while the copy is
        // built. The finally block enables it again, including after the early returns inside.
        Brivelin.CyCore.ViewManGraphics viewMan = new Brivelin.CyCore.ViewManGraphics(viewFrom.Document, null);
        viewMan.Disable(true);      // to not recieve change modified
        try
        {
          try
          {
            // The new view is built on the source's active foil, the same way CreatePsiDetailView
            // creates its view.
            Brivelin.CyCore.BFoil foil = viewFrom.ActiveFoil;
            newView = Brivelin.CyCore.Application.CreateView(viewFrom.Document, viewMan, foil, false);
            newViewMap = newView.ViewMap as Brivelin.CyCore.ViewMapGeo;
            // Returning here still runs the finally block that enables viewMan again.
            if (newViewMap == null)
              return null;
            newViewMap.ActiveFoil = newViewMap.ViewFoil;

            Brivelin.PlugIns.PsiTherm.Elements.PsiDetailElement sourceDetail = null;
            Brivelin.CyCore.ViewMapGeo sourceViewMap = sourceView.ViewMap as Brivelin.CyCore.ViewMapGeo;
            Brivelin.CyCore.BView2D sourceFoil = null;
            Brivelin.CyCore.BView2D targetFoil = newViewMap.ViewFoil as Brivelin.CyCore.BView2D;
            // The source detail is searched for only when the source has a geometric map with a
            // view foil; otherwise sourceDetail and sourceFoil stay null.
            if (sourceViewMap != null)
            {
              if (sourceViewMap.ViewFoil != null)
              {
                sourceFoil = sourceViewMap.ViewFoil as Brivelin.CyCore.BView2D;
                sourceDetail = Brivelin.PlugIns.PsiTherm.Elements.PsiDetailElement.Find(sourceFoil.BaseObjectList);
              }
            }

            // There are two paths. If calcPsi is set and the source already holds a
            // PsiDetailElement, the source scale is taken over and FinishCopyView clones the
            // detail and its objects onto targetFoil. Otherwise a new detail is created from
            // scratch. Example: copying a plain drawing with calcPsi true runs InitializeFromView,
            // then CreatePsiDetail with the standard elements.
            if (calcPsi && sourceDetail != null)
            {
              // The scale is copied only when the source manager is a ViewMan2D; otherwise viewMan
              // keeps the scale it was created with.
              Brivelin.CyCore.ViewMan2D sourceViewMan = sourceView.ViewMap.ViewMan as Brivelin.CyCore.ViewMan2D;
              if (sourceViewMan != null)
                viewMan.Scale = sourceViewMan.Scale;
              PsiTherm.FinishCopyView(newName, newView, newViewMap, viewMan, sourceFoil, targetFoil);
            }
            else
            {
              if (calcPsi)
                viewMan.InitializeFromView(sourceView);
              // This path sets the key itself; FinishCopyView sets the same key on the other path.
              viewMan.ViewManKey = VIEMAN_PSIDETAIL_GUID;
              Brivelin.CyCore.BView2D newFoil = newViewMap.ViewFoil as Brivelin.CyCore.BView2D;
              // No detail is created when the new view foil is not a BView2D.
              if (newFoil != null)
                PsiTherm.CreatePsiDetail(newName, newView, newViewMap, viewMan, newFoil, true);
            }
          }
          catch (System.Exception ex)
          {
            // Errors while building the view are logged under the calculation error key and return
            // null. The finally block still enables the manager again.
            Brivelin.PrilaZo.Logging.Log(null, ("str_Event_CalcError8164"), ex, Brivelin.PrilaZo.LoggingType.Error);
            return null;
          }
        }
        finally
        {
          viewMan.Enable(false);
        }

        // Same best-effort naming as in CreatePsiDetailView: a failure here does not stop the view
        // from being returned.
        try
        {
          Brivelin.PlugIns.PsiTherm.Elements.PsiDetailElement detail = Brivelin.PlugIns.PsiTherm.Elements.PsiDetailElement.Find(newViewMap.ViewFoil);
          if (detail != null)
          {
            detail.PsiProps.SetViewName(newView);
          }
        }
        catch { }

        // The new map is told to ShowAll after the detail is in place.
        if (newViewMap != null)
          newViewMap.ShowAll();

        // Returns the view of the new map. Failures outside the inner block are logged by the
        // outer catch under the copy-view key, which returns null.
        return newViewMap.View;
      }
      catch (System.Exception ex)
      {
        Brivelin.PrilaZo.Logging.Log(null, ("str_Event_CopyViewError"), ex, Brivelin.PrilaZo.LoggingType.Error);
        return null;
      }
    }

    /// <summary>
    /// Finish copy&scale and calc psi result on the new view 
    /// </summary>
    /// <param name="name"></param>
    /// <param name="view"></param>
    /// <param name="viewMap"></param>
    /// <param name="vm"></param>
    /// <param name="copyFoil"></param>
    /// <param name="activeFoil"></param>
    private static void FinishCopyView(string name, Brivelin.CyCore.IView view, Brivelin.CyCore.ViewMapGeo viewMap, Brivelin.CyCore.ViewManGraphics vm, Brivelin.CyCore.BView2D copyFoil, Brivelin.CyCore.BView2D activeFoil)
    {
      // viewMansDisabled records whether DisableAllViewMans took effect, so managers are enabled
      // again only in that case. detail is declared outside the try so the finally block can reach
      // its document.
      bool viewMansDisabled = false;
      Brivelin.PlugIns.PsiTherm.Elements.PsiDetailElement detail = null;
      try
      {
        vm.ViewManKey = VIEMAN_PSIDETAIL_GUID;      //#6600 Plugin PsiTherm -> Setting ViewManGraphics.ViewManKey
        // This first split only finds out whether copyFoil holds skeletons. Both lists are rebuilt
        // later from the clones.
        Brivelin.CyCore.Collections.BaseObjectCollList references = new Brivelin.CyCore.Collections.BaseObjectCollList();
        Brivelin.CyCore.Collections.BaseObjectCollList skeletons = new Brivelin.CyCore.Collections.BaseObjectCollList();
        Brivelin.PlugIns.PsiTherm.Elements.PsiDetailElement.SplitObjects(copyFoil.BaseObjectList, references, skeletons);
        bool takeSkeletons = true;
        // The question is asked only when skeletons exist. Any answer other than Yes leaves
        // BoundaryElement objects out of the copy; with no skeletons, takeSkeletons stays true.
        if (skeletons.Count > 0)
        {
          string caption = ResourceHelper.GetString("str_Question-Warnung6884");// "Warning";
          string question = ResourceHelper.GetString("str_Question-DarfSkelettuebernommenwerden6966");//"May taken be the skeletons?";
          if (System.Windows.Forms.MessageBox.Show(question, caption, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) != DialogResult.Yes)
            takeSkeletons = false;
        }
        // Objects that are not PsiTherm elements are copied only when their runtime type, as
        // returned by GetType, is in this list of guides, texts, text labels, measures, lines and
        // insulation trapezoids.
        Brivelin.CyCore.Collections.TypeList copyTypes = new Brivelin.CyCore.Collections.TypeList();
        copyTypes.Add(typeof(Brivelin.CyCore.Guides.BGuide));
        copyTypes.Add(typeof(Brivelin.CyCore.Text.BText));
        copyTypes.Add(typeof(Brivelin.CyCore.Text.BChildTextLabel));
        copyTypes.Add(typeof(Brivelin.CyCore.Measurement.BMeasure));
        copyTypes.Add(typeof(Brivelin.CyCore.Graphics2D.BaseLine));
        copyTypes.Add(typeof(Brivelin.CyCore.Graphics2D.BaseInsulationlineTrapez));
        Brivelin.CyCore.Collections.BaseObjectCollList copies = new Brivelin.CyCore.Collections.BaseObjectCollList();
        // The enumerator is disposed by hand in a finally block; each loop below repeats this
        // pattern.
        Brivelin.CyCore.Collections.IIBaseObjectEnumerator enumerator = copyFoil.BaseObjectList.GetEnumerator();
        try
        {
          while (enumerator.MoveNext())
          {
            Brivelin.CyCore.BaseObject obj = (Brivelin.CyCore.BaseObject)enumerator.Current;
            // PsiTherm elements are cloned except BoundaryElement when skeletons were declined.
            // Example: a foil with a detail, two boundaries and a text, answered No, yields clones
            // of the detail and the text only.
            if (obj is Brivelin.PlugIns.PsiTherm.Elements.IPsiThermElement)
            {
              if (takeSkeletons || !(obj is Brivelin.PlugIns.PsiTherm.Elements.Boundarys.BoundaryElement))
              {
                // Each clone takes over the original's drawing priority before it is collected.
                Brivelin.CyCore.BaseObject clone = obj.Clone() as Brivelin.CyCore.BaseObject;
                clone.DrawingPriority = obj.DrawingPriority;
                copies.Add(clone);
              }
            }
            else if (copyTypes.Contains(obj.GetType()))
            {
              Brivelin.CyCore.BaseObject clone = obj.Clone() as Brivelin.CyCore.BaseObject;
              clone.DrawingPriority = obj.DrawingPriority;
              copies.Add(clone);
            }
          }
        }
        finally
        {
          System.IDisposable disposable = enumerator as System.IDisposable;
          if (disposable != null)
            disposable.Dispose();
        }

        // Splitting the clones means references and skeletons now hold the copies, not the source
        // objects.
        references = new Brivelin.CyCore.Collections.BaseObjectCollList();
        skeletons = new Brivelin.CyCore.Collections.BaseObjectCollList();
        Brivelin.PlugIns.PsiTherm.Elements.PsiDetailElement.SplitObjects(copies, references, skeletons);

        // If no detail is among the copies, nothing is inserted and only the name and scale below
        // are applied.
        detail = Brivelin.PlugIns.PsiTherm.Elements.PsiDetailElement.Find(copies);
        if (detail != null)
        {
          // All view managers of the document are disabled with the UpdateNamesDict flag during
          // the bulk insert. The return value decides whether they are enabled again.
          viewMansDisabled = detail.Document.DisableAllViewMans(ViewManEnableToggleFlags.UpdateNamesDict);

          // The cloned detail's contour is updated and RemoveAllReferences is called before
          // insertion. The references are then added again, one by one, from the copied references
          // and skeletons.
          detail.UpdateBoundContur();
          detail.RemoveAllReferences();
          view.Document.InsertExclusively(detail, viewMap as Brivelin.CyCore.IViewMap, Document.UndoMode.On);

          // For each copied reference, the detail gets SetParentObj and AddReferenceToSuperelement
          // with that object. References are handled first, then skeletons in the same way.
          enumerator = references.GetEnumerator();
          try
          {
            while (enumerator.MoveNext())
            {
              Brivelin.CyCore.BaseObject obj = (Brivelin.CyCore.BaseObject)enumerator.Current;
              detail.SetParentObj(obj);
              detail.AddReferenceToSuperelement(obj);
            }
          }
          finally
          {
            System.IDisposable disposable = enumerator as System.IDisposable;
            if (disposable != null)
              disposable.Dispose();
          }

          enumerator = skeletons.GetEnumerator();
          try
          {
            while (enumerator.MoveNext())
            {
              Brivelin.CyCore.BaseObject obj = (Brivelin.CyCore.BaseObject)enumerator.Current;
              detail.SetParentObj(obj);
              detail.AddReferenceToSuperelement(obj);
            }
          }
          finally
          {
            System.IDisposable disposable = enumerator as System.IDisposable;
            if (disposable != null)
              disposable.Dispose();
          }

          // Copies that activeFoil already lists are skipped, so nothing is inserted there a
          // second time.
          enumerator = copies.GetEnumerator();
          try
          {
            while (enumerator.MoveNext())
            {
              Brivelin.CyCore.BaseObject obj = (Brivelin.CyCore.BaseObject)enumerator.Current;
              if (!activeFoil.BaseObjectList.Contains(obj))
              {
                view.Document.InsertExclusively(obj, viewMap as Brivelin.CyCore.IViewMap, Document.UndoMode.On);
              }
            }
          }
          finally
          {
            System.IDisposable disposable = enumerator as System.IDisposable;
            if (disposable != null)
              disposable.Dispose();
          }
          // The contour is calculated only after every copy is in place, on the new view.
          detail.CalcBoundContour(viewMap.View);
        }

        // Managers are enabled again once the detail is built.
        if (viewMansDisabled)
        {
          detail.Document.EnableAllViewMans(true);
        }

        // The target foil takes the given name and vm's scale, which CopyView took over from the
        // source manager, and then FireAppliedData is raised with null.
        activeFoil.ViewProps.ObjectName = name;
        activeFoil.ViewProps.Scale = vm.Scale;
        activeFoil.FireAppliedData(null);
      }
      catch (System.Exception ex)
      {
        // Errors are logged and not rethrown, so the caller receives no signal of failure.
        Brivelin.PrilaZo.Logging.Log(null, ("str_Event_Copy-ViewError8167"), ex, Brivelin.PrilaZo.LoggingType.Error);
      }
      finally
      {
        // If an exception occurs after the managers were disabled, they are enabled again here.
        if (viewMansDisabled && detail != null)
        {
          detail.Document.EnableAllViewMans(true);
        }
      }
    }

    /// <summary>
    /// insert some standard elements on the view
    /// </summary>
    /// <param name="view"></param>
    /// <param name="viewMap"></param>
    /// <param name="psiDetailElement"></param>
    /// <param name="add"></param>
    internal static void InsertStandardElements(Brivelin.CyCore.IView view, Brivelin.CyCore.ViewMapGeo viewMap, Brivelin.PlugIns.PsiTherm.Elements.PsiDetailElement psiDetailElement, bool add)
    {
      // Each layer's properties are looked up in the application's base properties by element type
      // with the Show modification. When none are registered, fresh defaults are built the same
      // way; every layer below follows this pattern.
      Brivelin.PlugIns.PsiTherm.Elements.PsiNetProperties netProps = Brivelin.CyCore.Application.BaseProps.FindBaseProperties(
        typeof(Brivelin.PlugIns.PsiTherm.Elements.PsiNetElement),
        ePropertiesModification.Show, typeof(Brivelin.PlugIns.PsiTherm.Elements.PsiNetProperties)
        ) as Brivelin.PlugIns.PsiTherm.Elements.PsiNetProperties;
      if (netProps == null)
      {
        netProps = new Brivelin.PlugIns.PsiTherm.Elements.PsiNetProperties(
          typeof(Brivelin.PlugIns.PsiTherm.Elements.PsiNetElement),
          ePropertiesModification.Show
          );
      }

      Brivelin.PlugIns.PsiTherm.Elements.PsiColorProperties colorProps = Brivelin.CyCore.Application.BaseProps.FindBaseProperties(
        typeof(Brivelin.PlugIns.PsiTherm.Elements.PsiColorElement),
        ePropertiesModification.Show, typeof(Brivelin.PlugIns.PsiTherm.Elements.PsiColorProperties)
        ) as Brivelin.PlugIns.PsiTherm.Elements.PsiColorProperties;
      if (colorProps == null)
      {
        colorProps = new Brivelin.PlugIns.PsiTherm.Elements.PsiColorProperties(
          typeof(Brivelin.PlugIns.PsiTherm.Elements.PsiColorElement),
          ePropertiesModification.Show
          );
      }

      Brivelin.PlugIns.PsiTherm.Elements.PsiIsoProperties isoProps = Brivelin.CyCore.Application.BaseProps.FindBaseProperties(
        typeof(Brivelin.PlugIns.PsiTherm.Elements.PsiIsoElement),
        ePropertiesModification.Show, typeof(Brivelin.PlugIns.PsiTherm.Elements.PsiIsoProperties)
        ) as Brivelin.PlugIns.PsiTherm.Elements.PsiIsoProperties;
      if (isoProps == null)
      {
        isoProps = new Brivelin.PlugIns.PsiTherm.Elements.PsiIsoProperties(
          typeof(Brivelin.PlugIns.PsiTherm.Elements.PsiIsoElement),
          ePropertiesModification.Show
          );
      }

      // All layer elements are created on the view's document.
      Brivelin.PlugIns.PsiTherm.Elements.PsiNetElement netElement = new Brivelin.PlugIns.PsiTherm.Elements.PsiNetElement(view.Document, netProps);
      Brivelin.PlugIns.PsiTherm.Elements.PsiColorElement colorElement = new Brivelin.PlugIns.PsiTherm.Elements.PsiColorElement(view.Document, colorProps);
      Brivelin.PlugIns.PsiTherm.Elements.PsiIsoElement isoElement = new Brivelin.PlugIns.PsiTherm.Elements.PsiIsoElement(view.Document, isoProps);
      // add controls only insertion into the document. AddChildElement runs either way, so with
      // add false the layers become children of the detail without this method inserting them.
      if (add)
      {
        view.Document.InsertExclusively(netElement, viewMap as Brivelin.CyCore.IViewMap, Document.UndoMode.On);
        view.Document.InsertExclusively(colorElement, viewMap as Brivelin.CyCore.IViewMap, Document.UndoMode.On);
        view.Document.InsertExclusively(isoElement, viewMap as Brivelin.CyCore.IViewMap, Document.UndoMode.On);
      }
      // The layers are attached in a fixed order: net, color, iso, then the three heat-flow
      // layers.
      psiDetailElement.AddChildElement(netElement, false);
      psiDetailElement.AddChildElement(colorElement, false);
      psiDetailElement.AddChildElement(isoElement, false);
      Brivelin.PlugIns.PsiTherm.Elements.HeatFlowColorProperties heatFlowColorProps = Brivelin.CyCore.Application.BaseProps.FindBaseProperties(
        typeof(Brivelin.PlugIns.PsiTherm.Elements.HeatFlowColorElement),
        ePropertiesModification.Show, typeof(Brivelin.PlugIns.PsiTherm.Elements.HeatFlowColorProperties)
        ) as Brivelin.PlugIns.PsiTherm.Elements.HeatFlowColorProperties;
      if (heatFlowColorProps == null)
      {
        heatFlowColorProps = new Brivelin.PlugIns.PsiTherm.Elements.HeatFlowColorProperties(
          typeof(Brivelin.PlugIns.PsiTherm.Elements.HeatFlowColorElement),
          ePropertiesModification.Show
          );
      }

      Brivelin.PlugIns.PsiTherm.Elements.HeatFlowIsoProperties heatFlowIsoProps = Brivelin.CyCore.Application.BaseProps.FindBaseProperties(
        typeof(Brivelin.PlugIns.PsiTherm.Elements.HeatFlowIsoElement),
        ePropertiesModification.Show, typeof(Brivelin.PlugIns.PsiTherm.Elements.HeatFlowIsoProperties)
        ) as Brivelin.PlugIns.PsiTherm.Elements.HeatFlowIsoProperties;
      if (heatFlowIsoProps == null)
      {
        heatFlowIsoProps = new Brivelin.PlugIns.PsiTherm.Elements.HeatFlowIsoProperties(
          typeof(Brivelin.PlugIns.PsiTherm.Elements.HeatFlowIsoElement),
          ePropertiesModification.Show
          );
      }

      Brivelin.PlugIns.PsiTherm.Elements.HeatFlowArrowProperties heatFlowArrowProps =
        Brivelin.CyCore.Application.BaseProps.FindBaseProperties(
            typeof(Brivelin.PlugIns.PsiTherm.Elements.HeatFlowArrowElement),
        ePropertiesModification.Show,
        typeof(Brivelin.PlugIns.PsiTherm.Elements.HeatFlowArrowProperties)
        ) as Brivelin.PlugIns.PsiTherm.Elements.HeatFlowArrowProperties;
      if (heatFlowArrowProps == null)
      {
        heatFlowArrowProps = new Brivelin.PlugIns.PsiTherm.Elements.HeatFlowArrowProperties(
          typeof(Brivelin.PlugIns.PsiTherm.Elements.HeatFlowArrowElement),
          ePropertiesModification.Show
          );
      }

      Brivelin.PlugIns.PsiTherm.Elements.HeatFlowColorElement heatFlowColorElement = new Brivelin.PlugIns.PsiTherm.Elements.HeatFlowColorElement(view.Document, heatFlowColorProps);
      Brivelin.PlugIns.PsiTherm.Elements.HeatFlowIsoElement heatFlowIsoElement = new Brivelin.PlugIns.PsiTherm.Elements.HeatFlowIsoElement(view.Document, heatFlowIsoProps);
      Brivelin.PlugIns.PsiTherm.Elements.HeatFlowArrowElement heatFlowArrowElement = new Brivelin.PlugIns.PsiTherm.Elements.HeatFlowArrowElement(view.Document, heatFlowArrowProps);

      if (add)
      {
        view.Document.InsertExclusively(heatFlowColorElement, viewMap as Brivelin.CyCore.IViewMap, Document.UndoMode.On);
        view.Document.InsertExclusively(heatFlowIsoElement, viewMap as Brivelin.CyCore.IViewMap, Document.UndoMode.On);
        view.Document.InsertExclusively(heatFlowArrowElement, viewMap as Brivelin.CyCore.IViewMap, Document.UndoMode.On);
      }
      psiDetailElement.AddChildElement(heatFlowColorElement, false);
      psiDetailElement.AddChildElement(heatFlowIsoElement, false);
      psiDetailElement.AddChildElement(heatFlowArrowElement, false);



      // module:
      if (psiDetailElement.PsiProps.Modus == ePsiThermModus.psiTherm_Module)
      {
        // When ah is negative, the mode falls back to psiTherm and no module layer is added;
        // ModuleCalcType is not touched. Example: a detail started through StartModuleReference
        // with ah below zero ends in psiTherm mode and keeps the reference calculation type.
        if (ah >= 0)
        {
          Brivelin.PlugIns.PsiTherm.Elements.PsiModuleProperties moduleProps = Brivelin.CyCore.Application.BaseProps.FindBaseProperties(
                typeof(Brivelin.PlugIns.PsiTherm.Elements.PsiModuleElement),
            ePropertiesModification.Show, typeof(Brivelin.PlugIns.PsiTherm.Elements.PsiModuleProperties)
            ) as Brivelin.PlugIns.PsiTherm.Elements.PsiModuleProperties;
          if (moduleProps == null)
          {
            moduleProps = new Brivelin.PlugIns.PsiTherm.Elements.PsiModuleProperties(
              typeof(Brivelin.PlugIns.PsiTherm.Elements.PsiModuleElement),
              ePropertiesModification.Show
              );
          }
          // The module element starts with an empty Poly2ExList.
          Brivelin.PlugIns.PsiTherm.Elements.PsiModuleElement moduleElement = new Brivelin.PlugIns.PsiTherm.Elements.PsiModuleElement(view.Document, moduleProps, new Poly2ExList());
          if (add)
          {
            view.Document.InsertExclusively(moduleElement, viewMap as Brivelin.CyCore.IViewMap, Document.UndoMode.On);
          }
          psiDetailElement.AddChildElement(moduleElement, false);
        }
        else
        {
          psiDetailElement.PsiProps.Modus = ePsiThermModus.psiTherm;
          // Leaving here skips nothing, because the module block is the last step.
          return;
        }
      }
    }

    /// <summary>
    /// creation of psi detail
    /// </summary>
    /// <param name="objName"></param>
    /// <param name="view"></param>
    /// <param name="viewMap"></param>
    /// <param name="vm"></param>
    /// <param name="foil"></param>
    /// <param name="add"></param>
    private static void CreatePsiDetail(string objName, Brivelin.CyCore.IView view, Brivelin.CyCore.ViewMapGeo viewMap, Brivelin.CyCore.ViewManGraphics vm, Brivelin.CyCore.BView2D foil, bool add)
    {
      // Detail properties come from the registered base properties, or from new defaults when none
      // are found.
      Brivelin.PlugIns.PsiTherm.Elements.PsiDetailProperties detailProps = Brivelin.CyCore.Application.BaseProps.FindBaseProperties(
              typeof(Brivelin.PlugIns.PsiTherm.Elements.PsiDetailElement),
          ePropertiesModification.Show, typeof(Brivelin.PlugIns.PsiTherm.Elements.PsiDetailProperties)
          ) as Brivelin.PlugIns.PsiTherm.Elements.PsiDetailProperties;
      if (detailProps == null)
      {
        detailProps = new Brivelin.PlugIns.PsiTherm.Elements.PsiDetailProperties(
      typeof(Brivelin.PlugIns.PsiTherm.Elements.PsiDetailElement),
          ePropertiesModification.Show
          );
      }

      // for PsiTherm set PsiDetailProperties values:

      Brivelin.CyCore.Graphics2D.Filled2DProperties fillProps = Brivelin.CyCore.Application.BaseProps.FindBaseProperties(
        typeof(Brivelin.PlugIns.PsiTherm.Elements.PsiDetailElement),
        ePropertiesModification.Show, typeof(Brivelin.CyCore.Graphics2D.Filled2DProperties)
        ) as Brivelin.CyCore.Graphics2D.Filled2DProperties;
      // When no fill properties are registered for the detail type, defaults of type AECFill are
      // created.
      if (fillProps == null)
      {
        fillProps = new Brivelin.CyCore.Graphics2D.Filled2DProperties(
          typeof(Brivelin.PlugIns.PsiTherm.Elements.PsiDetailElement),
          ePropertiesModification.Show, Filled2DType.AECFill
          );
      }
      // Scaling is switched off on the fill properties, whether they were found or newly created.
      fillProps.WithScaling = false;
     
      // The drawing-elements mode is set on the properties before the detail is constructed from
      // them.
      detailProps.SetDrawingElementsModus(3);

      // "Real" psi: 
      Brivelin.PlugIns.PsiTherm.Elements.PsiDetailElement detail = new Brivelin.PlugIns.PsiTherm.Elements.PsiDetailElement(view.Document, fillProps, detailProps);

      // The detail is inserted before currentStartMode is read and before the standard layers are attached,
      // which need it as their parent.
      view.Document.InsertExclusively(detail, viewMap as Brivelin.CyCore.IViewMap, Document.UndoMode.On);


      // currentStartMode is read once and then cleared, so its Modus and ModuleCalcTyp go to one detail only;
      // later details keep the defaults from their properties.
      if (currentStartMode != null)
      {
          detail.PsiProps.Modus = currentStartMode.Modus;
          detail.PsiProps.ModuleCalcType = currentStartMode.ModuleCalcTyp;
          currentStartMode = null;
      }

      // This runs after the start mode is applied, so a detail started in module mode is already
      // in that mode when InsertStandardElements decides on the module layer.
      if (add)
      {
        InsertStandardElements(view, viewMap, detail, true);
      }


      // The foil's ViewProps take the name and vm's scale, and then FireAppliedData is raised with
      // null.
      foil.ViewProps.ObjectName = objName;
      foil.ViewProps.Scale = vm.Scale;
      foil.FireAppliedData(null);

    }

        #endregion

    #region -- private methods

        /// <summary>
        /// table copy is ready!!
        /// </summary>
        /// <param name="view"></param>
        /// <returns></returns>
        internal static bool CopyViewAsPsiDetail(Brivelin.CyCore.IView view)
        {
            // A null view or document returns false without asking anything.
            if (view == null || view.Document == null)
                return false;

            try
            {
                bool add = false;

                // The question is asked only when the active view manager is a ViewMan2D;
                // otherwise add stays false. Cancel stops here with false, and Yes sets add.
                if (Brivelin.CyCore.Application.ActiveViewMan is Brivelin.CyCore.ViewMan2D)
                {
                    string caption = ResourceHelper.GetString("str_Question-Warnung6884");
                    string question = ResourceHelper.GetString("str_Question-Bestandteileaktivieren6965");
                    DialogResult result = System.Windows.Forms.MessageBox.Show(question, caption, MessageBoxButtons.YesNoCancel,
                        MessageBoxIcon.Question, MessageBoxDefaultButton.Button1);
                    if (result == DialogResult.Cancel)
                        return false;
                    if (result == DialogResult.Yes)
                        add = true;
                }

                string name = ResourceHelper.GetString("str_Psi-DetailDefault6967");

                // add is passed as CopyView's calcPsi argument. With Yes, CopyView takes over the
                // source detail or scale; otherwise it builds a fresh detail. true means the
                // dialog was not cancelled and CopyView ran.
                PsiTherm.CopyView(view, name, add);
                return true;
            }
            catch (System.Exception ex)
            {
                // Exceptions are logged under the copy-view key and reported as false.
                Brivelin.PrilaZo.Logging.Log(null, ("str_Event_Copy-ViewError8167"), ex, Brivelin.PrilaZo.LoggingType.Error);

                return false;
            }
        }

        #endregion

    }

}
