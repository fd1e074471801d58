namespace Brivelin.PlugIns.PsiTherm
{
  /// <summary>The drawing modes of PsiDetailProperties.SetDrawingElementsModus the detail names: 0 shows the calculation region alone (with its mesh).</summary>
  public enum ePsiThermDrawElementModus
  {
    FEM_Mesh = 0,
    // names of another version the L2D pages use: 1 the detail box with the super elements drawn
    // schematically, 3 the model with its fill elements
    OnePictureForAllSuperElements = 1,
    L2DMatrixCalculation = 1,
    RoomAreaAndAllSupplements = 3,
  }

  /// <summary>
  /// The sub-types the plug-in's draw tools attach to: the zones' and inside boundaries' default
  /// (0), the outside and the free boundaries (their BoundaryType, the sub-type their properties
  /// are kept under).
  /// </summary>
  public enum DRAWING_MODE
  {
    DEFAULTMODE = 0,
    DEFAULTMODE_EXTERN = (int)BoundaryType.outside,
    DEFAULTMODE_FREE = (int)BoundaryType.free,
  }

  /// <summary>The length GetDescription of a module symbol cuts its text to: the whole text.</summary>
  public enum SymbolText
  {
    fullWithUnits = int.MaxValue,
  }

  public enum BoundaryType
  {
    inside = 0,
    outside = 1,
    free = 2,
    adiabat = 3,
    earth = 4,
    insideFree = 5,
    outsideFree = 6,
    // names of another version the legend and boundary page read, added at the end
    freeFloor = 7,
    freeCeiling = 8,
    earthUnsteadywise = 9
  }

  public enum eCalculationType
  {
    error = 0,
    psiValue = 1,
    fRSI = 3,
  }

  public enum eMeshDensity
  {
    veryTenuous = 0,
    tenuous = 1,
    middle = 2,
    gross = 3,
  }

  public enum ePsiEventArgsDescription
  {
    eNothing = 0,
    eClick = 1,
    eClicked = 2,
    eClickedAndClearMesh = 3,
    eCleckedCreateFEMFile = 4,
    eClickedChangeIsoThermDistance = 5,
    eClickedPrintOut = 6,
    eClickedChangeHeatFlowArrows = 7,
  }

  public enum ePsiThermModus
  {
    psiTherm = 0,
    psiTherm_Module = 1,
    // name of another version the detail's calculation reads
    simple = 2,
  }

  public enum eTypeOfClimateData
  {
    automatic = 0,
    din4108 = 1,
    freeDefination = 2,
  }
}

namespace Brivelin.PlugIns.PsiTherm
{
  /// <summary>The sub-types the boundary default styles are registered under: the boundary tools' drawing modes.</summary>
  public enum BoundaryKind
  {
    BOUNDARY_INSIDE = DRAWING_MODE.DEFAULTMODE,
    BOUNDARY_OUTSIDE = DRAWING_MODE.DEFAULTMODE_EXTERN,
    BOUNDARY_FREE = DRAWING_MODE.DEFAULTMODE_FREE,
  }

  /// <summary>The sub-type the plug-in's default properties are registered and looked up under.</summary>
  internal static class ePropertiesModification
  {
    internal const int Show = 0;
  }
}

namespace Brivelin.PlugIns.PsiTherm
{
  /// <summary>The licensed features of the plug-in (PsiTherm.LicensedFeatures): one bit each.</summary>
  public enum eLicenseFeature : ulong
  {
    feature1 = 1,
  }
}
