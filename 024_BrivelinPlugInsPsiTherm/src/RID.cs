// stand-in: the resource-name table the plug-in's commands and messages read, in no file; decodes nothing.
namespace Brivelin.PlugIns.PsiTherm
{
    /// <summary>Stand-in name table: each member its own name (the resource key it is looked up by).</summary>
    internal static class RID
    {
        internal const string Es_lagen_keine_Werte_zur_Ausgabe_vor = "Es_lagen_keine_Werte_zur_Ausgabe_vor";
        internal const string ExcelView = "ExcelView";
        internal const string Fehler_bei_der_Detailberechnung = "Fehler_bei_der_Detailberechnung";
        internal const string Keine_Anschlussdetail_vorhanden = "Keine_Anschlussdetail_vorhanden";
        internal const string No_g0_to_calculate_an_U_value = "No_g0_to_calculate_an_U_value";
        internal const string PdfExport = "PdfExport";
        internal const string PdfView = "PdfView";
        internal const string Print = "Print";
        internal const string SaveFEM_P_Filter = "SaveFEM_P_Filter";
        internal const string SaveFEM_U_Filter = "SaveFEM_U_Filter";
        internal const string XLSX_View = "XLSX_View";
    }
}
