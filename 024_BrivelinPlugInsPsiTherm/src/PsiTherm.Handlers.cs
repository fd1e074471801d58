using System;
using System.IO;

using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.PrilaZo;
using Brivelin.PlugIns.PsiTherm.Elements;

namespace Brivelin.PlugIns.PsiTherm
{
    /// <summary>
    /// The members Initialize (PsiTherm.Initialize) names that no other part holds: its start step (the licence data read), the check
    /// of the boundary table's path, and the tool and menu handlers, each passed on to the part that
    /// does the job (the detail from the active drawing, a new detail view, the section library, the
    /// U-value section tool, the detail's drawing options panel for the render tools).
    /// </summary>
    public partial class PsiTherm
    {
        /// <summary>Reads the plug-in's licence data once at the start (the check the licence
        /// properties otherwise run on their first read).</summary>
        private void Init()
        {
            L();
        }

        /// <summary>Logs the path of the boundary table Boundary4108Table.LoadFromXML opens.</summary>
        private void CheckDirectoriesAndPath()
        {
            string dir = Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath);
            string culture = System.Windows.Forms.Application.CurrentCulture.Name;
            if (culture != "de-DE")
                dir = Path.Combine(dir, culture);
            string fileName = Path.Combine(dir, "PsiTherm.Boundaries.xml");
            Logging.Log(this, fileName, File.Exists(fileName) ? LoggingType.Information : LoggingType.Warning);
        }

        private void plugInMenuEntry_Click(IView activeView)
        {
            CopyViewAsPsiDetail(activeView);
        }

        private void plugInMenuEntry_Click(IView activeView, Guid parentToolID)
        {
            CopyViewAsPsiDetail(activeView);
        }

        private void plugInMenuEntryMirrored_Click(IView activeView)
        {
            CreatePsiThermView(activeView, 20);
        }

        private void plugInMenuEntryMirrored_Click(IView activeView, Guid parentToolID)
        {
            CreatePsiThermView(activeView, 20);
        }

        /// <summary>Opens the module library (the module files' folder) through the main control.</summary>
        private void plugInMenuEntrySectionLibrary_Click(IView activeView)
        {
            if (mainControl == null)
                CreateMainControl();
            mainControl.SelectModuleFile(ePsiThermModuleCalcType.reference);
        }

        private void plugInMenuEntrySectionLibrary_Click(IView activeView, Guid parentToolID)
        {
            plugInMenuEntrySectionLibrary_Click(activeView);
        }

        private static void toolDrawUValueSectionRect2D_Click(IView activeView, Guid parentToolID)
        {
            try
            {
                if (activeView != null && activeView.IsGraphicView && activeView.Document != null)
                {
                    Tool newTool = new A.ToolUValueSection(activeView.Document, activeView.ActiveFoil, ResourceHelper.GetString(C3D.CS.CH(2886)));
                    activeView.Document.ToolStack.Push(newTool, true);
                }
            }
            catch (Exception e) { Logging.Log(null, e.StackTrace, LoggingType.Error); }
        }

        private static void RenderFEMMesh(IView activeView, Guid parentToolID) { UpdateMainControl(); }
        private static void RenderTemperatureMap(IView activeView, Guid parentToolID) { UpdateMainControl(); }
        private static void RenderHeat(IView activeView, Guid parentToolID) { UpdateMainControl(); }
        private static void renderHorizAverageValue(IView activeView, Guid parentToolID) { UpdateMainControl(); }
        private static void SaveRenderValues(IView activeView, Guid parentToolID) { UpdateMainControl(); }
    }
}
