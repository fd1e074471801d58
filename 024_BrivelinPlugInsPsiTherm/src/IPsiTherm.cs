/*
 * Contract for the plug-in's entry points: saving the document, creating or getting a view's
 * detail, calculating with optional results, and opening the catalog page.
 */
using Brivelin.CyCore;

namespace Brivelin.PlugIns.PsiTherm
{
  public interface IPsiTherm
  {
    void SaveDocument(bool saveAs);
    IPsiDetailElement CreatePsiThermView(IView activeView, double scale);
    IPsiDetailElement GetCurrentDetail(IView activeView);
    bool Calculate(IView activeView, bool showResults);
    void ActivateCatalogPage();
  }
}
