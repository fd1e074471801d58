/*
 * Implements a two-point tool that sets a 3D viewpoint. The first click gives the standpoint and
 * the second gives the viewing direction. A settings dialog then opens, and the resulting
 * BViewPoint is applied to one or several 3D view maps. ToolPOVData holds the dialog values, loads
 * and stores the numeric defaults through a configuration category, and supplies its own dialog
 * page. ToolPOV fills it with the current view map and with the document's 3D view maps before
 * showing it. ToolConstraintChooseObject, kept alongside, tracks which object lies under the
 * cursor for ToolChooseObject.
 */
using System;
using System.Text;

using Brivelin.PrilaZo;


using Brivelin.CyGUI.Base;

using Brivelin.CyCore;

using Brivelin.CyCore.Graphics2D;

using Brivelin.CyCore.Graphics3D;

using Brivelin.CyMath;

using Brivelin.CyCore.Cursors;

namespace Brivelin.CyCore.Tools
{
  /// <summary>
  /// Klasse f?r das Kennzeichnen eines Standpunktes f?r den Point-Of-View und seiner sichtbaren Ausrichtung.
  /// </summary>
  public class ToolPOV:ToolTwoPoints
  {
    public ToolPOV(Document doc, BFoil foil, string undoText, Brivelin.CyCore.Cursors.Cursor cursor, Tool.ExclusiveMode exclusiveMode)
      : base(doc, foil, undoText, cursor, exclusiveMode)
    {
      // Only when no cursor is passed in does the tool install a crosswire POV cursor in its
      // place.
      if (cursor == null)
      {
        this.cursor = new CursorPOV(this, CursorStandard.CursorType.CrossWire);
      }
    }

    protected override Tool.Result TransferPoint(Brivelin.CyMath.Vector3 point)
    {
      Tool.Result procResult = base.TransferPoint(point);
      
      // Count reaches 2 once both the standpoint and the direction point have been taken; until
      // then the tool asks for more input by returning GoOn.
      if (Count >= 2)
      {
        //POV-Data
        ToolPOVData dlgData = new ToolPOVData();

        //einlesen der letzten Einstellungen
        CyDialogDefaultsEventArgs defaultsArgs = new CyDialogDefaultsEventArgs();
        // The category is looked up by the name derived for this dialog data type, so the last
        // stored height, angle, field of view and ortho flag are preloaded. A missing option only
        // makes ReadDefaults return false and keeps the constructor default.
        defaultsArgs.ConfigCategory = GlobalConfig.Categories[GlobalConfig.GetCategoryName(Brivelin.PrilaZo.Configuration.CyConfigCategoryType.DefaultDialogData, dlgData)];
        bool bRet = dlgData.ReadDefaults(defaultsArgs);

        // The as-cast leaves TargetViewMap null when the current view map is not 3D, and a null
        // here later selects the branch that opens a new 3D view.
        dlgData.TargetViewMap = currentViewMap as ViewMap3D; //einzige sinnvolle Vorgabe ist die eigene View (bis auf Home); alle anderen ViewMaps M?SSEN ausprobiert werden

        // Every view with a ViewMap3D is offered in the dialog. The same list later tells a newly
        // opened view apart from the views that already existed.
        Brivelin.CyCore.Collections.IIViewEnumerator viewEnum = this.document.Views.GetEnumerator();
        try
        {
          while (viewEnum.MoveNext())
          {
            IView view = viewEnum.Current;
            if (null != view && null != view.ViewMap && (null != view.ViewMap as ViewMap3D))
            {
              dlgData.ViewMaps.Add(view.ViewMap);
            }
          }
        }
        finally
        {
          // The enumerator type is not known to be disposable, so disposal goes through a runtime
          // cast.
          IDisposable disp = viewEnum as IDisposable;
          if (null != disp) { disp.Dispose(); }
        }

        System.Windows.Forms.DialogResult dlgRes = dlgData.ShowDialog();

        if (System.Windows.Forms.DialogResult.OK == dlgRes)
        {
          // ptTarget becomes the eye position: the first point raised by Height. For example, a
          // start of (0,0,0) with Height 1.75 gives (0,0,1.75).
          Brivelin.CyMath.Vector3 ptTarget = new Vector3(startPoint);
          ptTarget.z += dlgData.Height;
          Brivelin.CyMath.Vector3 ptCursor = new Vector3(point);//POV-target im target-point machen, wenn Angle zu null gemacht wird!
          // The look-at point is levelled to eye height, so with Angle zero the line of sight is
          // horizontal. A second point of (10,0,5) becomes (10,0,1.75).
          ptCursor.z = ptTarget.z;
          // Angles within 1e-05 of zero skip the tilt entirely.
          if (!Brivelin.CyMath.Util.NearZero(dlgData.Angle, 1e-05))
          {
            //ausrichten auf Z-Ebene
            Brivelin.CyMath.Vector3 vDir = ptCursor - ptTarget;
            double length = vDir.Normalize();
            // Crossing the horizontal direction with unitZ gives a horizontal axis perpendicular
            // to it; direction (1,0,0) yields (0,-1,0). Rotating about that axis by Angle tilts
            // the line of sight in its vertical plane. Multiplying by the saved length keeps the
            // look-at point at its original distance from the eye.
            Brivelin.CyMath.Vector3 vAxis = Vector3.CrossProduct(vDir, Brivelin.CyMath.Vector3.unitZ);
            vDir.Rotate(Brivelin.CyMath.Vector3.zeroVector, vAxis, dlgData.Angle);
            ptCursor = ptTarget + vDir * length;
          }
          // The viewpoint is built without a document, and its up vector is fixed to unitZ.
          BViewPoint pov = new BViewPoint((Document)null);
          pov.Position = ptTarget;
          pov.Target = ptCursor;
          pov.Up = Brivelin.CyMath.Vector3.unitZ;
          pov.Ortho = dlgData.Ortho;
          pov.FieldOfView = dlgData.FieldOfView;

          if (null == dlgData.TargetViewMap)
          {

            // With no target view map, a new 3D view is opened to receive the viewpoint.
            Application.DocManager.New3DView();

            //auf die neue View anwenden
            Brivelin.CyCore.Collections.IIViewEnumerator views = this.document.Views.GetEnumerator();
            try
            {
              while (views.MoveNext())
              {
                IView view = views.Current;
                // The new view is recognised as the first 3D view map that is not in the list
                // gathered before the dialog. The break ensures that only this one view is
                // changed.
                if (null != view && null != view.ViewMap && null != view.ViewMap as ViewMap3D && -1 == dlgData.ViewMaps.IndexOf(view.ViewMap))
                {
                  (view.ViewMap as ViewMap3D).SetViewpoint(pov);
                  break;
                }
              }
            }
            finally
            {
              IDisposable disp = views as IDisposable;
              if (null != disp) { disp.Dispose(); }
            }

          }
          else if (null != dlgData.TargetViewMap)
          {
            // With an empty list, nothing is applied even though a target view map is set.
            if (dlgData.ViewMaps.Count > 0)
            {
              // UpdateAll sends the same viewpoint to every collected 3D view map; otherwise only
              // TargetViewMap receives it.
              if (dlgData.UpdateAll)
              {
                Brivelin.CyCore.Collections.IIViewMapEnumerator viewMaps = dlgData.ViewMaps.GetEnumerator();
                try
                {
                  while (viewMaps.MoveNext())
                  {
                    (viewMaps.Current as ViewMap3D).SetViewpoint(pov);
                  }
                }
                finally
                {
                  IDisposable disp = viewMaps as IDisposable;
                  if (null != disp) { disp.Dispose(); }
                }

              }
              else
              {
                (dlgData.TargetViewMap as ViewMap3D).SetViewpoint(pov);
              }
            }

          }

        }

        // Done is returned after the second point whether the dialog was confirmed or cancelled,
        // which ends this run of the tool.
        return Tool.Result.Done;
      }

      return Tool.Result.GoOn;
    }

    public override void SetStatusbarText()
    {
      // Before the first click the standpoint prompt is shown; after it, the second prompt text is
      // shown.
      if (0 == Count)
      {
        Application.StatusbarText = ResourceHelper.GetString("StatusText.Tool.POV");
      }
      else
      {
        Application.StatusbarText = ResourceHelper.GetString("StatusText.Tool.POV.Angle");
      }
    }

  }

  /// <summary>
  /// CyDialogData f?r ToolPOV.
  /// </summary>
  public class ToolPOVData : CyDialogData, ICyDialogPageProvider, ICyDialogDefaultsProvider
  {
    double m_Height;

    double m_Angle;

    /// <summary>
    /// These are the 3D view maps offered by the dialog, filled by ToolPOV. The copy paths clone
    /// this list rather than sharing it.
    /// </summary>
    Brivelin.CyCore.Collections.ViewMapCollList m_ViewMapCollList;

    bool m_Ortho;
    double m_FieldOfView;
    /// <summary>
    /// This is the view map that receives the viewpoint; null makes ToolPOV open a new 3D view
    /// instead.
    /// </summary>
    IViewMap m_TargetViewMap;

    bool m_UpdateAll;

    #region Properties

    /// <summary>
    /// H?hendifferenz zwischen POV-Standpunkt und darunter liegendem Punkt.
    /// </summary>
    public double Height
    {
      get { return m_Height; }
      set { m_Height = value; }
    }

    /// <summary>
    /// Neigungswinkel der Blickrichtung des POV gegen die Horizontale.
    /// </summary>
    public double Angle
    {
      get { return m_Angle; }
      set { m_Angle = value; }
    }

    /// <summary>
    /// Sichtwinkel bzw. Gr??e des Bildausschnittes des POV.
    /// </summary>
    public double FieldOfView
    {
      get { return m_FieldOfView; }
      set { m_FieldOfView = value; }
    }

    /// <summary>
    /// Wenn true ist die Sicht im POV einfach orthogonal auf die Projektionsebene.
    /// </summary>
    public bool Ortho
    {
      get { return m_Ortho; }
      set { m_Ortho = value; }
    }

    public Brivelin.CyCore.Collections.ViewMapCollList ViewMaps
    {
      get { return m_ViewMapCollList; }
      set { m_ViewMapCollList = value; }
    }

    public IViewMap TargetViewMap
    {
      get { return m_TargetViewMap; }
      set { m_TargetViewMap = value; }
    }

    public bool UpdateAll
    {
      get { return m_UpdateAll; }
      set { m_UpdateAll = value; }
    }
    #endregion

    #region Constructors

    /// <summary>
    /// ToolPOVData default constructor.
    /// </summary>
    public ToolPOVData()
      : base()
    {
      // These defaults apply until ReadDefaults finds stored values: a height of 1.75, a level
      // view, a 45-degree field of view kept in radians, and perspective projection.
      m_Height = 1.75;
      m_Angle = 0.0;

      m_Ortho = false;
      m_FieldOfView = Util.DegreesToRadians(45.0);
      m_ViewMapCollList = new Brivelin.CyCore.Collections.ViewMapCollList();
      m_TargetViewMap = null;

      m_UpdateAll = false;
    }

    /// <summary>
    /// Copy constructor.
    /// </summary>
    /// <param name="source">Source.</param>
    public ToolPOVData(ToolPOVData source)
      : base(source)
    {
      if (null == source) { throw new BaseArgumentNullException("source"); }
      m_Height = source.m_Height;
      m_Angle = source.m_Angle;
      m_Ortho = source.m_Ortho;
      m_FieldOfView = source.m_FieldOfView;
      // The view map list is cloned so each copy owns its list, while the TargetViewMap reference
      // is shared with the source.
      m_ViewMapCollList = (Brivelin.CyCore.Collections.ViewMapCollList)source.m_ViewMapCollList.Clone();
      m_TargetViewMap = source.m_TargetViewMap;

      m_UpdateAll = source.m_UpdateAll;
    }
    #endregion

    #region CyDialogData implementation

    /// <summary>
    /// Create a new CyDialogData object by copying self.
    /// </summary>
    /// <returns>CyDialogData.</returns>
    public override object Clone()
    {
      ToolPOVData clone = new ToolPOVData(this);
      return clone;
    }

    public override void CopyValuesTo(CyDialogData destination)
    {
      if (null == destination) { throw new BaseArgumentNullException("destination"); }
      // Copying onto the same instance is skipped. A destination of another CyDialogData type
      // receives nothing.
      if (destination == this) { return; }
      ToolPOVData destinationData = destination as ToolPOVData;
      if (null != destinationData)
      {
        destinationData.m_Height = this.m_Height;
        destinationData.m_Angle = this.m_Angle;
        destinationData.m_Ortho = this.m_Ortho;
        destinationData.m_FieldOfView = this.m_FieldOfView;
        destinationData.m_ViewMapCollList = (Brivelin.CyCore.Collections.ViewMapCollList)this.m_ViewMapCollList.Clone();
        destinationData.m_TargetViewMap = this.m_TargetViewMap;

        destinationData.m_UpdateAll = this.m_UpdateAll;

      }
    }

    #endregion

    #region ICyDialogPageProvider Implementation

    /// <summary>
    /// Supplies additional dialog pages.
    /// </summary>
    /// <param name="args">Reference to a CyDialogPageArgs object in which the added dialog pages information gets stored.</param>
    /// <returns>If this function succeeds, the return value is <c>true</c>, otherwise <c>false</c>.</returns>
    public bool AddDialogPages(CyDialogPageArgs args)
    {
      // A null args yields false and adds no page.
      if (null == args) { return false; }
      ToolPOVDataPage page = new ToolPOVDataPage();
      page.SetDataReference(this);
      page.ListImage = ResourceHelper.LoadBitmap("ToolPOV.Page16.ico");
      page.TreeImage = ResourceHelper.LoadBitmap("ToolPOV.Page32.ico");
      // The page is nested under the parent node when one is given; otherwise it goes to the top
      // level of the page container.
      if (null != args.ParentPageNode)
      {
        Brivelin.CyGUI.Base.CyPageNode pnNode = args.ParentPageNode.PageNodes.Add(page);
      }
      else
      {
        Brivelin.CyGUI.Base.CyPageNode pnNode = args.PageContainer.PageNodes.Add(page);
      }
      return true;
    }

    #endregion

    #region ICyDialogDefaultsProvider Implementation

    /// <summary>
    /// Reads default settings.
    /// </summary>
    /// <param name="eventArgs">Reference to a CyDialogDefaultsEventArgs object.</param>
    /// <returns>If this function succeeds, the return value is <c>true</c>, otherwise <c>false</c>.</returns>
    public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
    {
      // Only height, angle, field of view and ortho are persisted; the view map list, the target
      // and UpdateAll are not. Reading continues after a missing option, so the result is true
      // only when the category and all four options exist.
      bool bRet = true;
      Brivelin.PrilaZo.Configuration.CyConfigCategory category = eventArgs.ConfigCategory;
      if (null != category)
      {
        Brivelin.PrilaZo.Configuration.CyConfigOption option;
        // An option that is present but holds a null value falls back to the constructor's
        // default.
        option = category.Options["Height"];
        if (null == option) { bRet = false; }
        else { m_Height = null != option.Value ? (double)option.Value : 1.75; }

        option = category.Options["Angle"];
        if (null == option) { bRet = false; }
        else { m_Angle = null != option.Value ? (double)option.Value : 0.0; }

        option = category.Options["FieldOfView"];
        if (null == option) { bRet = false; }
        else { m_FieldOfView = null != option.Value ? (double)option.Value : Brivelin.CyMath.Util.DegreesToRadians(45.0); }

        option = category.Options["Ortho"];
        if (null == option) { bRet = false; }
        else { m_Ortho = null != option.Value ? (bool)option.Value : false; }
      }
      else { bRet = false; }
      return bRet;
    }

    /// <summary>
    /// Writes default settings.
    /// </summary>
    /// <param name="eventArgs">Reference to a CyDialogDefaultsEventArgs object.</param>
    /// <returns>If this function succeeds, the return value is <c>true</c>, otherwise <c>false</c>.</returns>
    public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
    {
      bool bRet = true;
      Brivelin.PrilaZo.Configuration.CyConfigCategory category = eventArgs.ConfigCategory;
      if (null != category)
      {
        Brivelin.PrilaZo.Configuration.CyConfigOption option;

        // An option is overwritten only when it already holds a value; an option whose value is
        // null is left untouched.
        option = category.Options["Height", true];
        if (null != option)
        {
          if (null != option.Value) { option.Value = m_Height; }
        }
        option = category.Options["Angle", true];
        if (null != option && null != option.Value) { option.Value = m_Angle; }
        option = category.Options["FieldOfView", true];
        if (null != option)
        {
          if (null != option.Value) { option.Value = m_FieldOfView; }
        }
        option = category.Options["Ortho", true];
        if (null != option && null != option.Value) { option.Value = m_Ortho; }

        // The return value reflects whether the configuration stored the changes.
        bRet = category.Configuration.PersistChanges();
      }
      else { bRet = false; }
      return bRet;
    }

    #endregion
  }

  /// <summary>
  /// Constraint object for ToolChooseObject.
  /// </summary>
  public class ToolConstraintChooseObject : ToolConstraint
  {
    public ToolConstraintChooseObject()
      : base()
    {
    }
    /// <summary>
    /// The point itself is never altered; the method only refreshes the tool's CurrentObject from
    /// what lies under the point in a ViewMapGeo. It returns true only when that object changed,
    /// for example from none to a shape, and returns false for other tool or view map types.
    /// </summary>
    public override bool ConstrainPoint(Tool tool, ref Brivelin.CyMath.Vector3 point)
    {
      ToolChooseObject toolChooseObj = tool as ToolChooseObject;

      if ((null != point) && (null != toolChooseObj))
      {
        ViewMapGeo viewMapGeo = toolChooseObj.CurrentViewMap as ViewMapGeo;
        if (null != viewMapGeo)
        {
          BaseObject objectUnderCursor = toolChooseObj.CurrentObject;
          BaseObject newObjectUnderCursor = viewMapGeo.ObjectUnderCursor(point, toolChooseObj.DetectionArgs) as BaseObject;
          toolChooseObj.CurrentObject = newObjectUnderCursor;
          return objectUnderCursor != newObjectUnderCursor;
        }
      }
      return false;
    }

  }

}
