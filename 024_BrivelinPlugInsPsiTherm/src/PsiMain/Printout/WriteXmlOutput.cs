using System;
using System.Collections.Generic;
using System.Linq;
using System.Drawing;
using System.Xml;
using System.IO;

using Brivelin.CyCore;
using Brivelin.PrilaZo;
using Brivelin.CyCore.Collections;
using Brivelin.PlugIns.PsiTherm;
using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.PlugIns.PsiTherm.Printout;


namespace PsiMain.Printout
{
    /// <summary>
    /// Builds one XML report of all thermal bridge details in a drawing, plus a binary resource
    /// file with every picture the report refers to. The XML document is created once per instance,
    /// and each call to TransferToXmlFile replaces the PsiDetail elements under the same root.
    /// </summary>
    class WriteXmlOutput
    {

        /// <summary>
        /// Pairs the name written into the XML with the bitmap it refers to, so the resource file
        /// can store each image under exactly the name the report uses.
        /// </summary>
        class WEReport_Picture
        {
            public string Name = "";
            public Bitmap Picture;

            /// <summary>
            /// Stores both values as given; neither argument is checked here.
            /// </summary>
            public WEReport_Picture(string _sPictureName, Bitmap _Picture)
            {
                this.Name = _sPictureName;
                this.Picture = _Picture;
            }

        }


        /// <summary>
        /// Drawing whose object list GetAllPsiDetails walks on every export.
        /// </summary>
        Document Doc_Main;
        /// <summary>
        /// Owner of every node in the report. All elements and attributes are created through it,
        /// because XmlNode.AppendChild rejects nodes that were created by another XmlDocument.
        /// </summary>
        XmlDocument XmlDoc;
        /// <summary>
        /// Root element. Its first child is always the Header from the constructor, and
        /// TransferToXmlFile relies on that when it strips the PsiDetail elements of an earlier
        /// run.
        /// </summary>
        XmlElement XmlProtocol;
        /// <summary>
        /// Pictures queued during one TransferToXmlFile run, in the order their names were written
        /// to the XML; the list is cleared at the start of each run.
        /// </summary>
        List<WEReport_Picture> reportPictures = new List<WEReport_Picture>();

        /// <summary>
        /// The document tree is set up once here and then reused. The declaration and the root with
        /// its Header stay, and later exports replace only the root's later children.
        /// </summary>
        public WriteXmlOutput(Document Doc)
        {
            Doc_Main = Doc;


            XmlDoc = new XmlDocument();

            //(1) Erstelle eine XmlDeclaration (version, encoding, standalone)

            XmlNode xmldecl;

            // Schreibe XML-Kennung an den Anfang des Dokumentes: xml version='1.0' encoding='UTF-8'
            xmldecl = XmlDoc.CreateXmlDeclaration("1.0", "UTF-8", null);

            // Übernehme die Zeile am Anfang des Dokuments
            XmlDoc.AppendChild(xmldecl);


            //(2) Erstelle das Root-Element

            XmlProtocol = XmlDoc.CreateElement("XmlProtocol");

            // The Header carries only the product name as an attribute. It is appended before
            // anything else, so it remains the root's first child.
            XmlElement xmlelem10 = XmlDoc.CreateElement("Header");
            xmlelem10.SetAttribute("ApplicationName", Brivelin.PlugIns.PsiTherm.Helper.LabelsClass.GetProductName);

            XmlNode rootNode = XmlProtocol.AppendChild(xmlelem10);
            // The root is attached after the declaration, so the saved file starts with the
            // declaration followed by the single root element.
            XmlNode rootNode1 = XmlDoc.AppendChild(XmlProtocol);

        }


        // Liest alle aktuellen  2D - PSI - Details
        public bool TransferToXmlFile(string sFileName)
        {
            // Any exception not caught further in, such as one from GetAllPsiDetails or
            // XmlDoc.Save, ends here: it is logged and the method returns false.
            try
            {
                // Reinitialisieren der Bilderliste
                reportPictures.Clear();
                // Removes children from the end until only the Header is left, so a second export
                // on the same instance does not repeat the details of the first one.
                while (XmlProtocol.ChildNodes.Count > 1)
                {
                    XmlProtocol.RemoveChild(XmlProtocol.LastChild);
                }

                // Gibt es eine Extension im Dateinamen? Dann diese entfernen
                string fileName = Path.GetFileName(sFileName);
                // The directory is handed on to the picture helpers; the picture names themselves
                // are built from the base name without it.
                string directory = Path.GetDirectoryName(sFileName);
                string extension = Path.GetExtension(fileName);

                // LastIndexOf finds the extension at the end of the name: "report.xml" gives
                // ".xml" at index 6 and the base name "report". A name like ".xml", whose
                // extension starts at index 0, is left unchanged. A name without an extension
                // gives an empty extension, which the second test rejects.
                int index = fileName.LastIndexOf(extension);
                if (index > 0 && extension.Length > 0)
                {
                    fileName = fileName.Remove(index);
                }

                // Alle Psi Details einlesen
                BaseObjectCollList PsiDetails = GetAllPsiDetails();
                // Numbers print items across the whole report, not per detail: two details with
                // three items each give Nr 1 to 6. The same number goes on as ReportIndex into
                // every picture name, so names from different items differ in that number.
                int restartNumberForClipboard = 0;

                // Alle gefundenen Psi-Details durchfahren
                foreach (PsiDetailElement psiDetail in PsiDetails)
                {
                    // The PsiDetail element is appended to the root only after all its items are
                    // built. An exception anywhere in one detail therefore leaves that whole
                    // detail out of the XML, and the loop moves on to the next one.
                    try
                    {
                        XmlNode xmlelem20 = XmlDoc.CreateElement("PsiDetail"); // Vordefiinition

                        CreateAttribute(xmlelem20, "DetailName", psiDetail.Foil.NameExtended + ""); // Vordefiinition

                        // Calculation settings are written as their enum or bool names via
                        // ToString, e.g. "True" or "False" for the multi-temperature flag.
                        XmlNode xn51 = CreateTextXmlNode(xmlelem20, "TypeOfCalculation", psiDetail.PsiProps.CalcType.ToString()); // Vordefiinition
                        XmlNode xn52 = CreateTextXmlNode(xmlelem20, "MultiTemperatureCalculation", psiDetail.PsiProps.CalcWithMultiTemp.ToString()); // Vordefiinition
                        XmlNode xn53 = CreateTextXmlNode(xmlelem20, "ModuleCalcType", psiDetail.PsiProps.ModuleCalcType.ToString()); // Vordefiinition

                        // The print items come from the export controller. A detail without items
                        // still produces a PsiDetail element holding just its name and settings.
                        foreach (PsiThermItem psiExport in Brivelin.PlugIns.PsiTherm.Forms.FuExport.PsiExportController.CreatePrintItemsForDetail(psiDetail))
                        {

                            // Incremented before use, so the first item gets Nr 1.
                            restartNumberForClipboard++;

                            var xmlelem30 = XmlDoc.CreateElement("PsiThermItem"); // Vordefiinition

                            CreateAttribute(xmlelem30, "Nr", restartNumberForClipboard.ToString());

                            // The child order inside the item is set by the order of appends in
                            // TransferDataForPsiThermElementOfXml, not by when the item is
                            // attached here.
                            TransferDataForPsiThermElementOfXml(fileName, directory, restartNumberForClipboard, psiDetail, psiExport, xmlelem30);

                            XmlNode rootNode3 = xmlelem20.AppendChild(xmlelem30);

                        }

                        XmlNode rootNode2 = XmlProtocol.AppendChild(xmlelem20);

                    }
                    catch
                    {
                        // The counter is not reset, so numbers already used by a failed detail are
                        // not given out again.
                        continue;
                    }

                }

                // Die XML-Datei wird mit dem vorgegebenen Dateinamen gespeichert.
                XmlDoc.Save(sFileName);


                // Bilder in Ressourcendatei schreiben
                string ressourceFile = sFileName + ".imgRes";
                // Errors while writing the resource file are caught and ignored, so the method
                // still returns true once the XML itself has been saved.
                try
                {


                    // FileMode.Create replaces an existing resource file of that name, so a rerun
                    // never adds to older images.
                    using (System.IO.FileStream fs = new System.IO.FileStream(ressourceFile, System.IO.FileMode.Create, System.IO.FileAccess.Write))
                    {


                        // File layout: a 32-bit image count, then for each image its name as a
                        // BinaryWriter string (length prefix followed by UTF-8 bytes), a 32-bit
                        // byte count and the PNG bytes. A reader has to follow the same order.
                        System.IO.BinaryWriter writer = new System.IO.BinaryWriter(fs);

                        // Anzahl Bilder schreiben
                        int anzImages = reportPictures.Count;
                        // Writing the count first tells a reader how many name-size-data records
                        // follow. With no pictures, the file holds just this count of zero.
                        writer.Write(anzImages);

                        // Für jedes Bild wird der Name und das Bild an sich geschrieben
                        foreach (WEReport_Picture img in reportPictures)
                        {
                            // Name schreiben
                            writer.Write(img.Name);

                            // Ein temporärer Stream wird verwendet um die .net-Methode Save zu verwenden
                            using (MemoryStream stream = new MemoryStream())
                            {

                                // Werte aus dem Speicher laden
                                img.Picture.Save(stream, System.Drawing.Imaging.ImageFormat.Png);

                                // Größe des Datensatz schreiben
                                int sizeOfByteArray = stream.ToArray().Length;
                                // The size comes before the data, so a reader can take exactly
                                // that many bytes for this image before the next name starts.
                                writer.Write(sizeOfByteArray);

                                // Eintrag Bilder in den Ressourcenstream schreiben
                                writer.Write(stream.ToArray());

                            }
                        }

                        // Flush pushes any buffered bytes to the file before the writer and stream
                        // are closed.
                        writer.Flush();
                        writer.Close();
                        fs.Close();
                    }
                }
                catch
                { }

                // True means the XML was saved; it says nothing about the resource file.
                return true;
            }
            catch (Exception ex)
            {
                // Fehlerbehandlung beim Schreiben des Listings
                Logging.Log(null, ex.StackTrace, LoggingType.Error);

                // The caller learns of the failure only through false; the log entry holds the
                // stack trace, not the exception message.
                return false;
            }

      
        }


        /// <summary>
        /// Builds one PsiThermItem subtree in a fixed order: positions, pictures, U-values,
        /// modules, materials, the 2D conductance section, results, area and boundary input,
        /// U-value input and protocol lines. sFileName is the base report name and ReportFileName
        /// the directory. ReportIndex is the running item number used in picture names.
        /// </summary>
        private void TransferDataForPsiThermElementOfXml(string sFileName, string ReportFileName, int ReportIndex, PsiDetailElement psiDetail, PsiThermItem psiExport, XmlNode xmlelem30)
        {

            // The four remarks become Comment1 to Comment4. A null or empty remark gives an empty
            // element, because CreateTextXmlNode writes text only when there is some.
            XmlNode xmlelem31 = XmlDoc.CreateElement("Positions");
            XmlNode xn311 = CreateTextXmlNode(xmlelem31, "Nr", psiExport.PositionNum);
            XmlNode xn312 = CreateTextXmlNode(xmlelem31, "Name", psiExport.PositionName);
            XmlNode xn313 = CreateTextXmlNode(xmlelem31, "Comment1", psiExport.Remark1);
            XmlNode xn314 = CreateTextXmlNode(xmlelem31, "Comment2", psiExport.Remark2);
            XmlNode xn315 = CreateTextXmlNode(xmlelem31, "Comment3", psiExport.Remark3);
            XmlNode xn316 = CreateTextXmlNode(xmlelem31, "Comment4", psiExport.Remark4);
            xmlelem30.AppendChild(xmlelem31);

            XmlNode xmlelem32 = XmlDoc.CreateElement("Pictures");

            // Each call writes an element named after the first argument that holds a generated
            // image name, and queues the bitmap for the resource file. Item 3 of report "report"
            // gets "report-DBoundary-3".
            SaveReportItemPictureToXML("Boundary", psiExport.PictureBoundary, sFileName, ReportFileName, ReportIndex, xmlelem32);
            SaveReportItemPictureToXML("Gradient", psiExport.PictureGradient, sFileName, ReportFileName, ReportIndex, xmlelem32);
            SaveReportItemPictureToXML("FlaecheMitMaterial", psiExport.PictureHatched, sFileName, ReportFileName, ReportIndex, xmlelem32);
            SaveReportItemPictureToXML("HeatFlow", psiExport.PictureHeatFlow, sFileName, ReportFileName, ReportIndex, xmlelem32);
            SaveReportItemPictureToXML("Isotherm", psiExport.PictureIsotherm, sFileName, ReportFileName, ReportIndex, xmlelem32);
            SaveReportItemPictureToXML("Temperaturetable", psiExport.PictureTemTable, sFileName, ReportFileName, ReportIndex, xmlelem32);
            xmlelem30.AppendChild(xmlelem32);


            // The container and its entries share the element name "UValue", so a reader has to
            // tell them apart by depth.
            XmlNode xmlelem33 = XmlDoc.CreateElement("UValue"); // Vordefiinition
            foreach (var uvalueExport in psiExport.UValueList)
            {

                XmlNode xmlelem34 = XmlDoc.CreateElement("UValue");
                // Appending "" converts each value to text and turns a null into an empty string,
                // which CreateTextXmlNode then writes as an empty element.
                XmlNode xn341 = CreateTextXmlNode(xmlelem34, "fx", uvalueExport.Fx + "");
                XmlNode xn342 = CreateTextXmlNode(xmlelem34, "fxLongName", uvalueExport.FxLongName + "");
                XmlNode xn343 = CreateTextXmlNode(xmlelem34, "fxName", uvalueExport.FxName + "");
                XmlNode xn344 = CreateTextXmlNode(xmlelem34, "Name", uvalueExport.Name + "");
                XmlNode xn345 = CreateTextXmlNode(xmlelem34, "ShortName", uvalueExport.ShortName + "");
                XmlNode xn346 = CreateTextXmlNode(xmlelem34, "UValueLength", uvalueExport.ValueLength + "");
                XmlNode xn347 = CreateTextXmlNode(xmlelem34, "UValueValue", uvalueExport.ValueU + "");
                xmlelem33.AppendChild(xmlelem34);

            }
            XmlNode rootNode = xmlelem30.AppendChild(xmlelem33);


            // Each module becomes one ModuleEntry; Attachment holds the IsAttachment flag as text,
            // e.g. "True".
            XmlNode xmlelem41 = XmlDoc.CreateElement("Moduls"); // Vordefiinition
            foreach (ModuleItem moduleExport in psiExport.ModuleList)
            {
                var xmlelem42 = XmlDoc.CreateElement("ModuleEntry"); // Vordefiinition
                var at21 = CreateTextXmlNode(xmlelem42, "Nr", moduleExport.Nr + "");
                var at22 = CreateTextXmlNode(xmlelem42, "Description", moduleExport.Description + "");
                var at23 = CreateTextXmlNode(xmlelem42, "Attachment", moduleExport.IsAttachment + "");
                var at24 = CreateTextXmlNode(xmlelem42, "LengthModul", moduleExport.L_mod + "");
                var at26 = CreateTextXmlNode(xmlelem42, "LengthTotal", moduleExport.L_x + "");
                var at27 = CreateTextXmlNode(xmlelem42, "Length2DModul", moduleExport.L2D_mod + "");
                var at28 = CreateTextXmlNode(xmlelem42, "Name", moduleExport.Name + "");
                var at29 = CreateTextXmlNode(xmlelem42, "Type", moduleExport.TypeName + "");
                var rootNode2 = xmlelem41.AppendChild(xmlelem42);
            }

            XmlNode rootNode1 = xmlelem30.AppendChild(xmlelem41);


            // Each material gets a 1-based number as an attribute and a picture named from that
            // number.
            XmlNode xmlelem43 = XmlDoc.CreateElement("Material"); // Vordefinition
            foreach (MaterialItem materialExport in psiExport.MaterialList)
            {

                // IndexOf gives the item's position, so the second material in the list gets
                // number 2.
                int nr = psiExport.MaterialList.IndexOf(materialExport) + 1;

                var xmlelem44 = XmlDoc.CreateElement("MaterialEntry"); // Vordefinition
                CreateAttribute(xmlelem44, "Nr", nr + "");
                var at26 = CreateTextXmlNode(xmlelem44, "Brush", materialExport.GetBrush() + "");
                var at27 = CreateTextXmlNode(xmlelem44, "Lambda", materialExport.Lambda + "");
                var at28 = CreateTextXmlNode(xmlelem44, "LambdaY", materialExport.LambdaY + "");
                var at29 = CreateTextXmlNode(xmlelem44, "Name", materialExport.Name + "");
                // Bild zu Material
                string sPictureName = string.Format("{0}-D{1}-Pm{2}", sFileName, ReportIndex, nr);
                // Item 3, material 2 of report "report" gives "report-D3-Pm2". The 4-argument
                // overload is used because this name follows its own pattern.
                SaveReportItemPictureToXML("PictureMaterial", materialExport.PictureMaterial,
                    sPictureName, xmlelem44);

                var rootNode2 = xmlelem43.AppendChild(xmlelem44);
            }
            XmlNode rootNode4 = xmlelem30.AppendChild(xmlelem43);


            // L2DCalculation always contains an L2DMatrix element, created here and left empty.
            // The header, lines and Psi_Calc are added beside it, not inside it.
            XmlNode xmlelem501 = XmlDoc.CreateElement("L2DCalculation"); // Vordefiinition
            XmlNode xmlelem502 = XmlDoc.CreateElement("L2DMatrix"); // Vordefiinition
            xmlelem501.AppendChild(xmlelem502);


            L2DMatrixItem l2dMatrixData = psiExport.L2dCalculation.L2dMatrix;
            // Everything in this block, including the Psi_Calc list, is written only when the
            // matrix has lines. With no lines, L2DCalculation holds just the empty L2DMatrix.
            if (l2dMatrixData.L2dMatrixLineList.Count > 0)
            {

                // Überschriftenzeile mit 8 Kategorien - A, B, C, D, E, F, G, H
                string _sPictureNameMatrix1 = string.Format(@"{0}-L2DMatrixHeader-D{1}", sFileName, ReportIndex);
                // The room definition picture is stored as "report-L2DMatrixHeader-D3" for item 3
                // and placed directly in L2DCalculation.
                SaveReportItemPictureToXML("PictureGradientColor", psiExport.L2dCalculation.PictureRoomDefiniton, _sPictureNameMatrix1, xmlelem501);


                var xmlelem51 = XmlDoc.CreateElement("L2DMatrixHeader");
                XmlNode bb511 = CreateTextXmlNode(xmlelem51, "Name", l2dMatrixData.L2dMatrixHeader.Name);
                XmlNode bb512 = CreateTextXmlNode(xmlelem51, "Value1", l2dMatrixData.L2dMatrixHeader.Value1);
                XmlNode bb513 = CreateTextXmlNode(xmlelem51, "Value2", l2dMatrixData.L2dMatrixHeader.Value2);
                XmlNode bb514 = CreateTextXmlNode(xmlelem51, "Value3", l2dMatrixData.L2dMatrixHeader.Value3);
                XmlNode bb515 = CreateTextXmlNode(xmlelem51, "Value4", l2dMatrixData.L2dMatrixHeader.Value4);
                XmlNode bb516 = CreateTextXmlNode(xmlelem51, "Value5", l2dMatrixData.L2dMatrixHeader.Value5);
                XmlNode bb517 = CreateTextXmlNode(xmlelem51, "Value6", l2dMatrixData.L2dMatrixHeader.Value6);
                XmlNode bb518 = CreateTextXmlNode(xmlelem51, "Value7", l2dMatrixData.L2dMatrixHeader.Value7);
                XmlNode bb519 = CreateTextXmlNode(xmlelem51, "Value8", l2dMatrixData.L2dMatrixHeader.Value8);

                XmlNode root5 = xmlelem501.AppendChild(xmlelem51);


                string _sPictureNameMatrix2 = string.Format(@"{0}-L2DMatrixHeader-LinesD{1}", sFileName, ReportIndex);
                // The header's own gradient picture goes inside the header element, e.g.
                // "report-L2DMatrixHeader-LinesD3".
                SaveReportItemPictureToXML("PictureGradientColor", l2dMatrixData.L2dMatrixHeader.PictureGradientColor,
                                           _sPictureNameMatrix2, xmlelem51);

                // Zeilen mit den Beschreibungen der einzelnen Matrix-Segmente
                XmlNode xmlelemLinesOfL2DMatrix = XmlDoc.CreateElement("L2DMatrixLines");
                foreach (L2DMatrixLine l2DMatrixLine in l2dMatrixData.L2dMatrixLineList)
                {

                    // This 1-based position is the same as for materials, but here it feeds only
                    // the picture name; lines get no Nr attribute.
                    int nr = l2dMatrixData.L2dMatrixLineList.IndexOf(l2DMatrixLine) + 1;


                    var xmlelem52 = XmlDoc.CreateElement("L2DMatrixLine");
                    XmlNode bb521 = CreateTextXmlNode(xmlelem52, "Name", l2DMatrixLine.Name);
                    XmlNode bb522 = CreateTextXmlNode(xmlelem52, "Value1", l2DMatrixLine.Value1);
                    XmlNode bb523 = CreateTextXmlNode(xmlelem52, "Value2", l2DMatrixLine.Value2);
                    XmlNode bb524 = CreateTextXmlNode(xmlelem52, "Value3", l2DMatrixLine.Value3);
                    XmlNode bb525 = CreateTextXmlNode(xmlelem52, "Value4", l2DMatrixLine.Value4);
                    XmlNode bb526 = CreateTextXmlNode(xmlelem52, "Value5", l2DMatrixLine.Value5);
                    XmlNode bb527 = CreateTextXmlNode(xmlelem52, "Value6", l2DMatrixLine.Value6);
                    XmlNode bb528 = CreateTextXmlNode(xmlelem52, "Value7", l2DMatrixLine.Value7);
                    XmlNode bb529 = CreateTextXmlNode(xmlelem52, "Value8", l2DMatrixLine.Value8);

                    string _sPictureName = string.Format(@"{0}-L2DMatrixRow{1}-D{2}", sFileName, ReportIndex, nr);
                    SaveReportItemPictureToXML("PictureGradientColor", l2DMatrixLine.PictureGradientColor, _sPictureName, xmlelem52);

                    XmlNode root52 = xmlelemLinesOfL2DMatrix.AppendChild(xmlelem52);

                }
                XmlNode root53 = xmlelem501.AppendChild(xmlelemLinesOfL2DMatrix);



                // As with UValue, the container and each of its entries are both named "Psi_Calc".
                XmlNode xmlelem54 = XmlDoc.CreateElement("Psi_Calc");
                foreach (L2DPsiCalcLine l2DPsiCalc in psiExport.L2dCalculation.L2dPsiCalcList)
                {

                    var xmlelem55 = XmlDoc.CreateElement("Psi_Calc");
                    XmlNode bb541 = CreateTextXmlNode(xmlelem55, "Name", l2DPsiCalc.Name + "");
                    XmlNode bb542 = CreateTextXmlNode(xmlelem55, "Nummer", l2DPsiCalc.Number + "");
                    XmlNode bb543 = CreateTextXmlNode(xmlelem55, "PsiValue", l2DPsiCalc.PsiValue + "");
                    XmlNode bb544 = CreateTextXmlNode(xmlelem55, "Sum_l2D", l2DPsiCalc.Suml2D + "");
                    XmlNode bb545 = CreateTextXmlNode(xmlelem55, "Sum_Q", l2DPsiCalc.SumQ + "");
                    XmlNode bb546 = CreateTextXmlNode(xmlelem55, "Sum_UValue", l2DPsiCalc.SumUValue + "");


                    // Each Psi_Calc entry holds two nested lists: the room-to-room rows here, then
                    // the U-value rows.
                    var xmlelem551 = XmlDoc.CreateElement("L2DRoomToRoom");

                    var psilist = l2DPsiCalc.L2dRoomToRoomList;

                    foreach (L2DRoomToRoomLine ll2DRoomToRoom in psilist)
                    {
                        var xmlelem552 = XmlDoc.CreateElement("L2DRoomToRoom");
                        XmlNode bb551 = CreateTextXmlNode(xmlelem552, "DeltaT", ll2DRoomToRoom.DeltaT + "");
                        XmlNode bb552 = CreateTextXmlNode(xmlelem552, "Factor", ll2DRoomToRoom.Factor + "");
                        XmlNode bb553 = CreateTextXmlNode(xmlelem552, "L2DValue", ll2DRoomToRoom.L2dValue + "");
                        XmlNode bb554 = CreateTextXmlNode(xmlelem552, "L2DValueMultFactor", ll2DRoomToRoom.L2dValueMultFactor + "");
                        XmlNode bb555 = CreateTextXmlNode(xmlelem552, "Name", ll2DRoomToRoom.Name + "");
                        XmlNode bb556 = CreateTextXmlNode(xmlelem552, "Q", ll2DRoomToRoom.Q + "");


                        XmlNode sss = xmlelem551.AppendChild(xmlelem552);

                    }
                    XmlNode roo8t = xmlelem55.AppendChild(xmlelem551);




                    var xmlelem56 = XmlDoc.CreateElement("L2DUValues");


                    var psilist1 = l2DPsiCalc.L2dUValueList;

                    foreach (L2DUValueLine ll2DUValue in psilist1)
                    {
                        var xmlelem57 = XmlDoc.CreateElement("L2DUValue");
                        XmlNode bb561 = CreateTextXmlNode(xmlelem57, "Factor", ll2DUValue.Factor + "");
                        XmlNode bb562 = CreateTextXmlNode(xmlelem57, "L2dResult", ll2DUValue.L2dResult + "");
                        XmlNode bb564 = CreateTextXmlNode(xmlelem57, "Lenght", ll2DUValue.Lenght + "");
                        XmlNode bb565 = CreateTextXmlNode(xmlelem57, "Name", ll2DUValue.Name + "");
                        XmlNode bb566 = CreateTextXmlNode(xmlelem57, "UValue", ll2DUValue.UValue + "");


                        XmlNode somet = xmlelem56.AppendChild(xmlelem57);

                    }
                    XmlNode So3met = xmlelem55.AppendChild(xmlelem56);

                    XmlNode Someet = xmlelem54.AppendChild(xmlelem55);

                }
                XmlNode m3et = xmlelem501.AppendChild(xmlelem54);

            }

            // L2DCalculation is appended for every item, whether or not the matrix section was
            // filled.
            XmlNode rootNode501 = xmlelem30.AppendChild(xmlelem501);

            #region Ausgabe der Ergebnisse der jeweiligen Berechnung.

            // Aktullen PSI Wert laden
            XmlNode xmlelem48 = XmlDoc.CreateElement("ResultsFValues");
            // ResultsFValues is always appended but filled only for an f-value calculation; other
            // calculation types leave it empty.
            if (psiDetail.PsiProps.CalcType == ePsiThermTypeOfCalculation.fValue)
            {
                var resultListFValue = psiExport.ResultsFValueCalculation;
                TransferResultFValidationCalculation(resultListFValue, xmlelem48);
            }

            XmlNode root51 = xmlelem30.AppendChild(xmlelem48);

            XmlNode xmlelem49 = XmlDoc.CreateElement("ResultsPsiValue");
            // Psi results are written only for a single-temperature psi calculation. With multiple
            // temperatures or an f-value calculation, the element keeps just the ValueLength
            // below.
            if ((psiDetail.PsiProps.CalcType == ePsiThermTypeOfCalculation.psiValue) && (psiDetail.PsiProps.CalcWithMultiTemp == false))
            {
                var resultListPsiValue = psiExport.ResultsPsiValueCalculation;
                TransferResultPsiCalculation(resultListPsiValue, psiExport, xmlelem49);
            }
            // ValueLength is added after any result children, so it is always the last child of
            // ResultsPsiValue.
            var bb71 = CreateTextXmlNode(xmlelem49, "ValueLength", psiExport.ValuePsiLenght + "");
            XmlNode root571 = xmlelem30.AppendChild(xmlelem49);

            XmlNode xmlelem50 = XmlDoc.CreateElement("Geometries");
            // Each area gets a 1-based Nr, its material data, a picture and the list of its corner
            // coordinates.
            foreach (var item in psiExport.InputData_AreaList)
            {
                int nr = psiExport.InputData_AreaList.IndexOf(item) + 1;

                var xmlelem60 = XmlDoc.CreateElement("Area"); // Vordefiinition
                CreateAttribute(xmlelem60, "Nr", nr + "");
                // Brush is the brush's ToString text; a numeric colour follows only when the brush
                // is a SolidBrush.
                var at22 = CreateTextXmlNode(xmlelem60, "Brush", item.GetBrush() + "");
                var bmpBrush = item.GetBrush() as System.Drawing.SolidBrush;
                if (bmpBrush != null)
                {
                    // ToArgb packs alpha, red, green and blue into one signed 32-bit integer, so
                    // opaque colours come out negative: opaque white is -1.
                    var at23 = CreateTextXmlNode(xmlelem60, "BrushArgb", string.Format("{0}", bmpBrush.Color.ToArgb()));
                }
                var at24 = CreateTextXmlNode(xmlelem60, "Lambda", item.Lambda + "");
                var at25 = CreateTextXmlNode(xmlelem60, "LambdaY", item.LambdaY + "");
                var at26 = CreateTextXmlNode(xmlelem60, "Name", item.Name + "");
                var at27 = CreateTextXmlNode(xmlelem60, "ShortName", item.ShortName + "");

                // Bild zu Material
                string sPictureName = string.Format("{0}-D{1}-Pa{2}", sFileName, ReportIndex, nr);
                // Item 3, area 1 gives "report-D3-Pa1"; the "Pa" part keeps area pictures apart
                // from the material pictures named with "Pm".
                SaveReportItemPictureToXML("PictureMaterial", item.PictureMaterial,
                    sPictureName, xmlelem60);


                // The area is attached before its Geometry child is added; the child still appears
                // in the output because it is added to the same element object.
                xmlelem50.AppendChild(xmlelem60);

                XmlNode xmlelem61 = XmlDoc.CreateElement("Geometry"); // Vordefiinition
                foreach (var geo in item.InputData_AreaGeometryList)
                {
                    var xmlelem62 = XmlDoc.CreateElement("Coordinate"); // Vordefiinition
                    var at64 = CreateTextXmlNode(xmlelem62, "Name", geo.Name + "");
                    var at65 = CreateTextXmlNode(xmlelem62, "Number", geo.Number + "");
                    var at66 = CreateTextXmlNode(xmlelem62, "X", geo.XCoord + "");
                    var at67 = CreateTextXmlNode(xmlelem62, "Y", geo.YCoord + "");

                    var rootNode63 = xmlelem61.AppendChild(xmlelem62);
                }

                var rootNode30 = xmlelem60.AppendChild(xmlelem61);
            }
            XmlNode rootNode33 = xmlelem30.AppendChild(xmlelem50);


            // Boundary entries reuse the element names "Area", "Geometry" and "Coordinate" from
            // the Geometries section, but under a different parent.
            XmlNode xmlelem70 = XmlDoc.CreateElement("GeometriesOfBoundaries");
            foreach (var item in psiExport.InputData_BoundaryList)
            {

                int nr = psiExport.InputData_BoundaryList.IndexOf(item) + 1;

                var xmlelem71 = XmlDoc.CreateElement("Area"); // Vordefiinition
                CreateAttribute(xmlelem71, "Nr", nr + "");

                XmlNode xmlelem91 = XmlDoc.CreateElement("Geometry"); // Vordefiinition
                foreach (var geo in item.InputData_BoundaryGeometryList)
                {
                    var xmlelem92 = XmlDoc.CreateElement("Coordinate");
                    var at93 = CreateTextXmlNode(xmlelem92, "Name", geo.Name + "");
                    var at94 = CreateTextXmlNode(xmlelem92, "Number", geo.Number + "");
                    var at95 = CreateTextXmlNode(xmlelem92, "X", geo.XCoord + "");
                    var at96 = CreateTextXmlNode(xmlelem92, "Y", geo.YCoord + "");

                    var rootNode87 = xmlelem91.AppendChild(xmlelem92);
                }
                var rootNode86 = xmlelem71.AppendChild(xmlelem91);

                var at82 = CreateTextXmlNode(xmlelem71, "IsAdiabat", item.IsAdiabat + "");
                var at83 = CreateTextXmlNode(xmlelem71, "IsInside", item.IsInside + "");
                // Named Brush, but it holds the boundary colour as a ToArgb integer rather than a
                // brush text.
                var at84 = CreateTextXmlNode(xmlelem71, "Brush", item.BoundaryColor.ToArgb() + "");
                var at85 = CreateTextXmlNode(xmlelem71, "Length", item.Length + "");
                var at87 = CreateTextXmlNode(xmlelem71, "Name", item.Name + "");
                var at88 = CreateTextXmlNode(xmlelem71, "Rs", item.Rs + "");
                var at80 = CreateTextXmlNode(xmlelem71, "RsOnlyForPsi", item.RsOnlyForPsi + "");
                var at81 = CreateTextXmlNode(xmlelem71, "RsOnlyForFRSI", item.RsOnlyForFRSI + "");
                var at89 = CreateTextXmlNode(xmlelem71, "ShortName", item.ShortName + "");
                var at90 = CreateTextXmlNode(xmlelem71, "Temperature", item.Temperature + "");
                var at79 = CreateTextXmlNode(xmlelem71, "TemperatureOnlyForPsi", item.TemperatureOnlyForPsi + "");
                var at78 = CreateTextXmlNode(xmlelem71, "TemperatureOnlyForFRSI", item.TemperatureOnlyForFRSI + "");
                var at211 = CreateTextXmlNode(xmlelem71, "Nummer", item.Number + "");
                var at88211 = CreateTextXmlNode(xmlelem71, "Typ", item.Typ + "");
                // For a multi-temperature psi calculation, the single heat flow value is replaced
                // by the text "Multi"; every other case writes the boundary's own value.
                if (psiDetail.PsiProps.CalcType == ePsiThermTypeOfCalculation.psiValue && psiDetail.PsiProps.CalcWithMultiTemp)
                {
                    var qqqq = CreateTextXmlNode(xmlelem71, "HeatFlow", "Multi");
                }
                else
                {
                    var qqq2 = CreateTextXmlNode(xmlelem71, "HeatFlow", item.HeatFlow + "");
                }


                var rootNode76 = xmlelem70.AppendChild(xmlelem71);
            }
            XmlNode rootNode88 = xmlelem30.AppendChild(xmlelem70);

            // UValues repeats the U-value fields of the earlier UValue section, adding a Nr
            // attribute and a Geometry list of Coordinate2 entries.
            XmlNode xmlelem8 = XmlDoc.CreateElement("UValues"); // Vordefiinition
            foreach (var item in psiExport.InputData_UValueList)
            {
                int nr = psiExport.InputData_UValueList.IndexOf(item) + 1;

                var uu99 = XmlDoc.CreateElement("UValue"); // Vordefiinition
                CreateAttribute(uu99, "Nr", nr + "");
                var xmlelem88 = XmlDoc.CreateElement("Geometry"); // Vordefiinition


                foreach (var geoUValue in item.InputData_UValueGeometryList)
                {
                    // Coordinate2 entries hold a direction and a position, instead of the name,
                    // number and X/Y of the area Coordinate entries.
                    var uuuu1 = XmlDoc.CreateElement("Coordinate2"); // Vordefiinition
                    var bbbb1 = CreateTextXmlNode(uuuu1, "Direction", geoUValue.Direction + "");
                    var bbbb2 = CreateTextXmlNode(uuuu1, "XPos", geoUValue.XPos + "");
                    var bbbb3 = CreateTextXmlNode(uuuu1, "YPos", geoUValue.YPos + "");
                    var rootNode91 = xmlelem88.AppendChild(uuuu1);
                }
                var rootNode911 = uu99.AppendChild(xmlelem88);

                var rootNode911a = CreateTextXmlNode(uu99, "fx", item.Fx + "");
                var rootNode911b = CreateTextXmlNode(uu99, "fxLongName", item.FxLongName + "");
                var rootNode911c = CreateTextXmlNode(uu99, "fxName", item.FxName + "");
                var rootNode911d = CreateTextXmlNode(uu99, "Name", item.Name + "");
                var rootNode911e = CreateTextXmlNode(uu99, "ShortName", item.ShortName + "");
                var rootNode911f = CreateTextXmlNode(uu99, "UValueLength", item.ValueLength + "");
                var rootNode911g = CreateTextXmlNode(uu99, "UValueValue", item.ValueU + "");
                var rootNode94 = xmlelem8.AppendChild(uu99);
            }
            XmlNode rootNode105 = xmlelem30.AppendChild(xmlelem8);


            // One Text element per protocol line, in list order.
            XmlNode xmlelem95 = XmlDoc.CreateElement("ProcListRows"); // Vordefiinition
            foreach (ProtocolText line in psiExport.ProtocolTextList)
            {
                var xmlelem96 = CreateTextXmlNode(xmlelem95, "Text", line.Line + "");
            }
            XmlNode rootNode104 = xmlelem30.AppendChild(xmlelem95);

            #endregion

        }

        /// <summary>
        /// Fills ResultsPsiValue with the scalar results, then the boundary list, then the
        /// calculation table; the caller adds ValueLength afterwards.
        /// </summary>
        private void TransferResultPsiCalculation(ResultPsiValuesClass resultListPsiValue, PsiThermItem psiExport, XmlNode xmlelem49)
        {
            // The % cannot stand in an XML name, so CreateTextXmlNode writes this element as
            // "Convergenz_in__x0025_".
            var c111 = CreateTextXmlNode(xmlelem49, "Convergenz_in_%", resultListPsiValue.ConvergenzInPerCent + "");
            var c112 = CreateTextXmlNode(xmlelem49, "MaxDeltaTemp", resultListPsiValue.MaxDeltaTemperature + "");
            var c113 = CreateTextXmlNode(xmlelem49, "TextKindOfHeatflows", resultListPsiValue.TextKindOfHeatflows + "");
            var c114 = CreateTextXmlNode(xmlelem49, "TotalHeatFlowBase", resultListPsiValue.TotalHeatFlowBase + "");
            var c115 = CreateTextXmlNode(xmlelem49, "TotalHeatFlowConvergence", resultListPsiValue.TotalHeatFlowConvergence + "");
            var c116 = CreateTextXmlNode(xmlelem49, "Value_f_L2D", resultListPsiValue.Value_f_L2D + "");
            var c117 = CreateTextXmlNode(xmlelem49, "Value_L2D", resultListPsiValue.Value_L2D + "");
            var c125 = CreateTextXmlNode(xmlelem49, "Value_Psi", resultListPsiValue.Value_Psi + "");
            var c126 = CreateTextXmlNode(xmlelem49, "Value_Psi_rechn_ers", resultListPsiValue.Value_Psi_rechn_ers + "");
            var c127 = CreateTextXmlNode(xmlelem49, "Value_Psi_ref_det", resultListPsiValue.Value_Psi_ref_det + "");
            var c128 = CreateTextXmlNode(xmlelem49, "Value_Psi_ref_Ers", resultListPsiValue.Value_Psi_ref_Ers + "");
            TransferBoundaryList(xmlelem49, "BoundaryListPsiValues", resultListPsiValue.BoundaryListPsiValues);

            TransferPsiValueCalcTable(xmlelem49, "PsiValueCalcTable", psiExport);
        }

        /// <summary>
        /// Fills ResultsFValues in the same way: scalar results followed by the boundary list. The
        /// parameter is the ResultsFValues element, even though its name matches the caller's
        /// Geometries variable.
        /// </summary>
        private void TransferResultFValidationCalculation(ResultFValuesClass resultListFValue, XmlNode xmlelem50)
        {
            var c1 = CreateTextXmlNode(xmlelem50, "Convergenz_in_%", resultListFValue.ConvergenzInPerCent + "");
            var c2 = CreateTextXmlNode(xmlelem50, "CriticalTemperature", resultListFValue.CriticalTemperature + "");
            var c3 = CreateTextXmlNode(xmlelem50, "MinTemperatureInside", resultListFValue.MinTemperatureInside + "");
            var c4 = CreateTextXmlNode(xmlelem50, "MinTemperatureOutside", resultListFValue.MinTemperatureOutside + "");
            var c5 = CreateTextXmlNode(xmlelem50, "OutsideTemperature", resultListFValue.OutsideTemperature + "");
            var c6 = CreateTextXmlNode(xmlelem50, "RoomTemperature", resultListFValue.RoomTemperature + "");
            var c7 = CreateTextXmlNode(xmlelem50, "TextKindOfHeatflows", resultListFValue.TextKindOfHeatflows + "");
            var c8 = CreateTextXmlNode(xmlelem50, "TotalHeatFlowBase", resultListFValue.TotalHeatFlowBase + "");
            var c9 = CreateTextXmlNode(xmlelem50, "TotalHeatFlowConvergence", resultListFValue.TotalHeatFlowConvergence + "");
            var c10 = CreateTextXmlNode(xmlelem50, "Value_f_Rsi", resultListFValue.Value_f_Rsi + "");
            var c11 = CreateTextXmlNode(xmlelem50, "Value_min_f_Rsi", resultListFValue.Value_min_f_Rsi + "");
            var c12 = CreateTextXmlNode(xmlelem50, "Value_Tab1", resultListFValue.Value_Tab1 + "");
            var c13 = CreateTextXmlNode(xmlelem50, "Str_Tab1Corr", resultListFValue.Str_Tab1Corr + "");
            var c14 = CreateTextXmlNode(xmlelem50, "Str_Tab1Mate", resultListFValue.Str_Tab1Mate + "");
            var c15 = CreateTextXmlNode(xmlelem50, "Str_Tab1Place", resultListFValue.Str_Tab1Place + "");
            TransferBoundaryList(xmlelem50, "BoundaryListFValues", resultListFValue.BoundaryListFValues);
        }

        /// <summary>
        /// Writes one Row per boundary under a new element named by dataColl, then attaches it to
        /// the given parent. An empty list still gives the empty container.
        /// </summary>
        private void TransferBoundaryList(XmlNode xmlelem, string dataColl, Brivelin.PrilaZo.Collections.BaseList<BoundaryItem> boundaryList)
        {
            var newNode1 = XmlDoc.CreateElement(dataColl); // Vordefiinition

            foreach (BoundaryItem boundaryItem in boundaryList)
            {

                var oneNode1 = XmlDoc.CreateElement("Row"); // Vordefiinition

                var heatFlow = CreateTextXmlNode(oneNode1, "HeatFlow_q", boundaryItem.HeatFlow_q.ToString());
                var isAdiabat = CreateTextXmlNode(oneNode1, "IsAdiabat", boundaryItem.IsAdiabat.ToString());
                var length = CreateTextXmlNode(oneNode1, "Length", boundaryItem.Length.ToString());
                var number = CreateTextXmlNode(oneNode1, "Nummer", boundaryItem.Number.ToString());
                var rs = CreateTextXmlNode(oneNode1, "Rs", boundaryItem.Rs.ToString());
                var temperature = CreateTextXmlNode(oneNode1, "Temperature", boundaryItem.Temperature.ToString());
                // Typ is passed unchanged; a null or empty Typ gives an empty element.
                var typ = CreateTextXmlNode(oneNode1, "Typ", boundaryItem.Typ);

                var rootNodeY2 = newNode1.AppendChild(oneNode1);
            }

            xmlelem.AppendChild(newNode1);
        }

        /// <summary>
        /// Same pattern for the psi calculation table: one Row with Nr, Formula, ShortName and
        /// Value per table row of the print item.
        /// </summary>
        private void TransferPsiValueCalcTable(XmlNode xmlelem, string dataColl, PsiThermItem psiDetail)
        {
            var newNode1 = XmlDoc.CreateElement(dataColl); // Vordefiinition

            foreach (PsiValueCalcRow eqItem in psiDetail.PsiValueCalcTable)
            {

                var oneNode1 = XmlDoc.CreateElement("Row"); // Vordefiinition

                var nr = CreateTextXmlNode(oneNode1, "Nr", eqItem.Nr + "");
                var Formula = CreateTextXmlNode(oneNode1, "Formula", eqItem.Formula);
                var Short_name = CreateTextXmlNode(oneNode1, "ShortName", eqItem.ShortName);
                var Value = CreateTextXmlNode(oneNode1, "Value", eqItem.Value + "");

                var rootNodeY2 = newNode1.AppendChild(oneNode1);
            }

            XmlNode rootNodeY3 = xmlelem.AppendChild(newNode1);
        }


        /// <summary>
        /// Builds the standard picture name "&lt;base&gt;-D&lt;element&gt;-&lt;index&gt;" and hands
        /// off to the 4-argument overload; the directory argument is not part of the name.
        /// </summary>
        private void SaveReportItemPictureToXML(/*Xml Element*/string sXmlElementName,
                                /*Bild das hinzugefügt werden soll*/ Bitmap pictureObj,
                                /*Basis Name Report*/String ReportFileName, /*Verzeichnis Report*/String ReportDirectory, /*Index im Report*/int ReportIndex,
                                /*Xml Element in den gespeichert werden soll*/XmlNode parentXmlElem)
        {

            // Base "report", element "Isotherm" and item 5 give "report-DIsotherm-5".
            string ImageName = string.Format(@"{0}-D{1}-{2}", ReportFileName, sXmlElementName, ReportIndex);
            SaveReportItemPictureToXML(sXmlElementName, pictureObj, ImageName, parentXmlElem);

        }

        /// <summary>
        /// The only place pictures are queued. The XML element holds the name, and the same name
        /// goes with the bitmap into reportPictures, so a reader can match each reference to its
        /// image in the resource file.
        /// </summary>
        private void SaveReportItemPictureToXML(string sXmlElementName, Bitmap pictureObj, string sImageName, XmlNode parentXmlElem)
        {
            // Xml Element mit der Referenz auf das Bild erstellen
            XmlNode pictureRefX = CreateTextXmlNode(parentXmlElem, sXmlElementName, sImageName + ""); // Vordefinition

            // Eintrag der Bilder in die Bilder-Liste - So ist sichergestellt, dass diese an Report übergeben werden können
            reportPictures.Add(new WEReport_Picture(sImageName, pictureObj));

        }



        /// <summary>
        /// Always creates and appends the element, so the report structure is the same whether or
        /// not a value is present; returns the new element.
        /// </summary>
        private XmlNode CreateTextXmlNode(XmlNode parentXmlElem, string elemName, string value)
        {
            // A name no XML element may carry ("Convergenz_in_%") is written in XML's own escaped
            // form (XmlConvert.DecodeName gives it back); unescaped it failed every detail.
            XmlNode oneNode = XmlDoc.CreateElement(XmlConvert.EncodeLocalName(elemName)); // Vordefinition
            XmlNode rootNode1 = parentXmlElem.AppendChild(oneNode);
            // A null or empty value gives an empty element such as <Comment1 />, with no text
            // node.
            if (value != null)
            {
                if (value.Length > 0)
                {
                    var rootNode2 = XmlDoc.CreateTextNode(value);
                    var rootNode3 = oneNode.AppendChild(rootNode2);
                }
            }
            return oneNode;
        }

        /// <summary>
        /// Attribute names are used as given, without the escaping CreateTextXmlNode applies, so
        /// only valid XML names such as "Nr" or "DetailName" can be passed without XmlDoc throwing.
        /// </summary>
        private void CreateAttribute(XmlNode xmlelem20, string p, string p_2)
        {
            XmlAttribute at11 = XmlDoc.CreateAttribute(p);
            at11.Value = p_2;
            var b11 = xmlelem20.Attributes.Append(at11);
        }

        /// <summary>
        /// Looks only at the objects in the document group's list. Each 2D view contributes its psi
        /// detail if Find returns one, and the list keeps the enumeration order, which becomes the
        /// order of PsiDetail elements in the report.
        /// </summary>
        private BaseObjectCollList GetAllPsiDetails()
        {
            BaseObjectCollList PsiDetails = new BaseObjectCollList();

            IIBaseObjectEnumerator iterator = Doc_Main.DocumentGroup.BaseObjectList.GetEnumerator();

            while (iterator.MoveNext())
            {
                // Objects of other types are skipped, and a view without a psi detail adds
                // nothing.
                if (iterator.Current is BView2D)
                {

                    var bView2D = (BView2D)iterator.Current;

                    // Find searches the view's own object list; only its single result is used, so
                    // at most one detail per view enters the report.
                    var psiDetail = PsiDetailElement.Find(bView2D.BaseObjectList);
                    if (psiDetail != null)
                    {
                        PsiDetails.Add(psiDetail);
                    }
                }
            }

            return PsiDetails;
        }
    }
}
