using Brivelin.PlugIns.PsiTherm.Printout;

namespace A
{
  /// <summary>
  /// The printout's picture kinds under the names the export and the detail settings use; each is
  /// the PictureSetting.BitmapType of the same meaning (the export's cases follow that enum's
  /// cases one by one).
  /// </summary>
  internal enum CE
  {
    L = PictureSetting.BitmapType.Layout,
    M = PictureSetting.BitmapType.Measure,
    P = PictureSetting.BitmapType.ThermalMesh,
    T = PictureSetting.BitmapType.PsiResults,
    W = PictureSetting.BitmapType.HeatFlow,
    H = PictureSetting.BitmapType.Results,
    U = PictureSetting.BitmapType.None
  }
}
