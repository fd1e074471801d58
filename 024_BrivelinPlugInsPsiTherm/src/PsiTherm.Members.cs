using System;

using Brivelin.CyCore;
using Brivelin.PlugIns.PsiTherm.Elements;

namespace Brivelin.PlugIns.PsiTherm
{
    /// <summary>
    /// The plug-in members the elements, pages and forms call under names no part of the class
    /// holds. The function levels of the main control and the pages are the licensed edition (ag):
    /// 0 locks nothing, below 4 or 5 the function is refused; the module file type is the one
    /// Initialize registers.
    /// </summary>
    public partial class PsiTherm
    {
        internal static int CalcAec { get { return ag; } }
        internal static int PrintAec { get { return ag; } }
        internal static int AECPEID { get { return ag; } }
        internal static int AllowedModulesInt { get { return ag; } }
        /// <summary>The debug level of the calculation dialog; 0, none set.</summary>
        internal static int DebugLevel;
        /// <summary>The IOManager registry id of the module file type.</summary>
        internal static int PsiThermPlugInName { get { return psiTherm != null ? psiTherm.m_iOIdModuleSymbol : 0; } }

        internal static void ChangeDrawingProperties(PsiEventArgs args)
        {
            OnClicked(args);
        }

        internal static void ChangeCalculateProperties(PsiEventArgs args)
        {
            OnCommand(args);
        }

        /// <summary>The main control shows the detail's values again after an element is inserted.</summary>
        internal static void UpdateOpenWorkbenches()
        {
            if (mainControl != null)
                mainControl.UpdateDialogData(false);
        }

        internal static void PsiModelModified()
        {
            UpdateOpenWorkbenches();
        }

        internal static void OnResetPointList()
        {
            UpdateOpenWorkbenches();
        }

        internal static void LoadModuleFile(IView activeView, string filePath, ePsiThermModuleCalcType moduleCalcType)
        {
            Import_pressed(activeView, filePath, moduleCalcType);
        }

        /// <summary>Calculates the main control's detail once more.</summary>
        internal static void DebugAdditionalRun(object sender, EventArgs e)
        {
            if (psiTherm != null && mainControl != null && mainControl.TheViewRef != null)
                psiTherm.Calculate(mainControl.TheViewRef, false, false);
        }
    }
}
