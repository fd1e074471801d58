// Stand-in for the native PDF engine that the program's PDF wrapper (CPDF) calls with its instance handle. The
// functions of the print path (new document, document info, import of PDF files, bookmarks, page count, write)
// hand on to PDFsharp; every other engine function is in Engine.Unsupported.cs and reports failure (0).
using System;
using System.Collections.Generic;
using PdfSharp.Pdf;
using PdfSharp.Pdf.IO;

namespace PdfEngine
{
    public static partial class Engine
    {
        private class Instance
        {
            public PdfDocument Doc;
            public PdfDocument Import;
            public string OutputFile;
            public Delegate ErrorProc;
        }

        private static readonly Dictionary<long, Instance> instances = new Dictionary<long, Instance>();
        private static long next;

        private static Instance Get(IntPtr inst)
        {
            instances.TryGetValue(inst.ToInt64(), out var i);
            return i;
        }

        public static IntPtr pdfNewPDF() { var id = ++next; instances[id] = new Instance(); return new IntPtr(id); }

        public static void pdfDeletePDF(IntPtr inst)
        {
            var i = Get(inst);
            if (i == null) return;
            i.Import?.Dispose();
            i.Doc?.Dispose();
            instances.Remove(inst.ToInt64());
        }

        /// <summary>The engine's own licence key: the stand-in accepts none and works unlicensed.</summary>
        public static int pdfSetLicenseKey(IntPtr inst, object key) { return 0; }

        public static int pdfSetOnErrorProc(IntPtr inst, IntPtr data, Delegate proc) { var i = Get(inst); if (i == null) return 0; i.ErrorProc = proc; return 1; }

        public static int pdfCreateNewPDFA(IntPtr inst, object outPDF)
        {
            var i = Get(inst);
            if (i == null) return 0;
            i.Doc?.Dispose();
            i.Doc = new PdfDocument();
            i.OutputFile = outPDF as string;
            return 1;
        }

        public static int pdfCreateNewPDFW(IntPtr inst, object outPDF) { return pdfCreateNewPDFA(inst, outPDF); }

        public static int pdfHaveOpenDoc(IntPtr inst) { return Get(inst)?.Doc != null ? 1 : 0; }

        /// <summary>Sets the title, author, subject, creator or keywords (the wrapper's TDocumentInfo 0..6).</summary>
        public static int pdfSetDocInfoA(IntPtr inst, int dInfo, string value)
        {
            var doc = Get(inst)?.Doc;
            if (doc == null) return 0;
            switch (dInfo)
            {
                case 0: doc.Info.Author = value; break;
                case 1: doc.Info.Creator = value; break;
                case 2: doc.Info.Keywords = value; break;
                case 4: doc.Info.Subject = value; break;
                case 5: doc.Info.Title = value; break;
                default: return 0;
            }
            return 1;
        }

        public static int pdfSetViewerPreferences(IntPtr inst, int value, int addVal)
        {
            var doc = Get(inst)?.Doc;
            if (doc == null) return 0;
            if ((value & 0x40) != 0) doc.ViewerPreferences.DisplayDocTitle = true;
            return 1;
        }

        public static int pdfSetImportFlags(IntPtr inst, int flags) { return Get(inst) != null ? 1 : 0; }

        public static int pdfOpenImportFileA(IntPtr inst, string fileName, int pwdType, string pwd)
        {
            var i = Get(inst);
            if (i == null) return 0;
            try
            {
                i.Import?.Dispose();
                i.Import = PdfReader.Open(fileName, PdfDocumentOpenMode.Import);
                return 1;
            }
            catch (Exception ex)
            {
                i.Import = null;
                Error(i, ex.Message);
                return 0;
            }
        }

        public static int pdfCloseImportFile(IntPtr inst) { var i = Get(inst); if (i == null) return 0; i.Import?.Dispose(); i.Import = null; return 1; }

        public static int pdfGetPageCount(IntPtr inst) { return Get(inst)?.Doc?.PageCount ?? 0; }

        /// <summary>Inserts all pages of the open import file at page DestPage (1-based); returns the page count imported.</summary>
        public static int pdfImportPDFFile(IntPtr inst, int destPage, double scaleX, double scaleY)
        {
            var i = Get(inst);
            if (i?.Doc == null || i.Import == null) return 0;
            int at = Math.Max(0, Math.Min(destPage - 1, i.Doc.PageCount));
            foreach (PdfPage p in i.Import.Pages) i.Doc.InsertPage(at++, p);
            return i.Import.PageCount;
        }

        /// <summary>A top-level bookmark to page DestPage (1-based).</summary>
        public static int pdfAddBookmarkA(IntPtr inst, string title, int parent, int destPage, int open)
        {
            var doc = Get(inst)?.Doc;
            if (doc == null || destPage < 1 || destPage > doc.PageCount) return -1;
            doc.Outlines.Add(title ?? "", doc.Pages[destPage - 1], open != 0);
            return doc.Outlines.Count - 1;
        }

        public static int pdfOpenOutputFileA(IntPtr inst, string outPDF)
        {
            var i = Get(inst);
            if (i == null || string.IsNullOrEmpty(outPDF)) return 0;
            i.OutputFile = outPDF;
            return 1;
        }

        /// <summary>Writes the document to the output file and closes it.</summary>
        public static int pdfCloseFile(IntPtr inst)
        {
            var i = Get(inst);
            if (i?.Doc == null) return 0;
            try
            {
                if (string.IsNullOrEmpty(i.OutputFile)) return 0;
                if (i.Doc.PageCount == 0) i.Doc.AddPage();
                i.Doc.Save(i.OutputFile);
                return 1;
            }
            catch (Exception ex) { Error(i, ex.Message); return 0; }
            finally { i.Doc.Dispose(); i.Doc = null; }
        }

        /// <summary>Writing an encrypted file is not part of the stand-in.</summary>
        public static int pdfCloseFileEx(IntPtr inst, object openPwd, object ownerPwd, object keyLen, object restrict) { return 0; }

        private static void Error(Instance i, string message)
        {
            if (i.ErrorProc == null) return;
            var text = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(message);
            try { i.ErrorProc.DynamicInvoke(IntPtr.Zero, -1, text, 0); }
            finally { System.Runtime.InteropServices.Marshal.FreeHGlobal(text); }
        }
    }
}
