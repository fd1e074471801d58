using Brivelin.PlugIns.PsiTherm.Printout;

namespace A
{
  /// <summary>
  /// The printout's picture kinds under the names the export and the detail settings use; each is
  /// the PictureSetting.BitmapType of the same meaning (the export's cases follow that enum's
  /// cases one by one).
  /// </summary>
  internal enum PrintoutPicture
  {
    Layout = PictureSetting.BitmapType.Layout,
    Measure = PictureSetting.BitmapType.Measure,
    ThermalMesh = PictureSetting.BitmapType.ThermalMesh,
    PsiResults = PictureSetting.BitmapType.PsiResults,
    HeatFlow = PictureSetting.BitmapType.HeatFlow,
    Results = PictureSetting.BitmapType.Results,
    None = PictureSetting.BitmapType.None
  }
}
