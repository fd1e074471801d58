' Opens List & Label report templates in the designer and runs them for printing, file output and
' PDF export, all through the form's single shared ListLabel component. Menu handlers build a
' template path from VB_Version.VorlagenPfad and pass it to Design_Vorlage or
' Design_PsiTherm_Vorlage. Every Design, Print and Export method follows the same order: fetch a
' data list, bind it, set AutoMasterMode to AsVariables, set LicensingInfo, add any variables, and
' then run inside a Try that shows errors as an information box. Because the component is shared,
' each method rebinds its own data before running, so one run's binding does not carry over to the
' next.
Imports combit.Reporting

Namespace Start
Partial Public Class Form_Drucken
    Inherits System.Windows.Forms.Form

#Region "Listen-Befehle Design"
#Region "Befehle PsiTherm"
    ''' <summary>
    ''' Each handler in this region sets the form-level Design flag to True and then opens one
    ''' PsiTherm .lst template in the designer. Nothing in these methods resets the flag afterwards.
    ''' </summary>
    Private Sub Menu_Vorlage_PsiTherm_Click(sender As System.Object, e As System.EventArgs) Handles Menu_Vorlage_PsiTherm_Psi.Click
        Design = True
        ' The path is built by plain concatenation, so VorlagenPfad must not end in a separator.
        ' For example, "C:\Vorlagen" becomes "C:\Vorlagen\PsiTherm_Psi.lst".
        Design_PsiTherm_Vorlage(VB_Version.VorlagenPfad & "\PsiTherm_Psi.lst")
    End Sub

    Private Sub Menu_Vorlage_PsiTherm_Psi_2_Click(sender As System.Object, e As System.EventArgs) Handles Menu_Vorlage_PsiTherm_Psi_2.Click
        Design = True
        Design_PsiTherm_Vorlage(VB_Version.VorlagenPfad & "\PsiTherm_Psi_2.lst")
    End Sub

    Private Sub Menu_Vorlage_PsiTherm_Psi_3_Click(sender As System.Object, e As System.EventArgs) Handles Menu_Vorlage_PsiTherm_Psi_3.Click
        Design = True
        Design_PsiTherm_Vorlage(VB_Version.VorlagenPfad & "\PsiTherm_Psi_3.lst")
    End Sub

    Private Sub Menu_Vorlage_PsiTherm_f_Click(sender As System.Object, e As System.EventArgs) Handles Menu_Vorlage_PsiTherm_f.Click
        Design = True
        Design_PsiTherm_Vorlage(VB_Version.VorlagenPfad & "\PsiTherm_f.lst")
    End Sub

    Private Sub Menu_Vorlage_PsiTherm_f_2_Click(sender As System.Object, e As System.EventArgs) Handles Menu_Vorlage_PsiTherm_f_2.Click
        Design = True
        Design_PsiTherm_Vorlage(VB_Version.VorlagenPfad & "\PsiTherm_f_2.lst")
    End Sub

    Private Sub Menu_Vorlage_PsiTherm_f_3_Click(sender As System.Object, e As System.EventArgs) Handles Menu_Vorlage_PsiTherm_f_3.Click
        Design = True
        Design_PsiTherm_Vorlage(VB_Version.VorlagenPfad & "\PsiTherm_f_3.lst")
    End Sub

    Private Sub Menu_Vorlage_PsiTherm_L2D_Click(sender As System.Object, e As System.EventArgs) Handles Menu_Vorlage_PsiTherm_L2D.Click
        Design = True
        Design_PsiTherm_Vorlage(VB_Version.VorlagenPfad & "\PsiTherm_L2DPsi.lst")
    End Sub

    Private Sub Menu_Vorlage_PsiTherm_Katalog_Click(sender As System.Object, e As System.EventArgs) Handles Menu_Vorlage_PsiTherm_Katalog.Click
        Design = True
        Design_PsiTherm_Vorlage(VB_Version.VorlagenPfad & "\PsiTherm_Katalog.lst")
    End Sub

    Private Sub Menu_Vorlage_PsiTherm_GWN_Anh_A_Click(sender As System.Object, e As System.EventArgs) Handles Menu_Vorlage_PsiTherm_GWN_Anh_A.Click
        Design = True
        Design_PsiTherm_Vorlage(VB_Version.VorlagenPfad & "\PsiTherm_GWN_Anh_A.lst")
    End Sub

    Private Sub Menu_Vorlage_PsiTherm_GWN_Anh_C_Click(sender As System.Object, e As System.EventArgs) Handles Menu_Vorlage_PsiTherm_GWN_Anh_C.Click
        Design = True
        Design_PsiTherm_Vorlage(VB_Version.VorlagenPfad & "\PsiTherm_GWN_Anh_C.lst")
    End Sub
#End Region
#Region "Befehle Universal"

    ''' <summary>
    ''' This template is not PsiTherm-specific, but it still goes through Design_PsiTherm_Vorlage,
    ''' so the designer sees PsiThermItem fields and the PDF variable.
    ''' </summary>
    Private Sub Menu_Vorlage_PDF_Click(sender As System.Object, e As System.EventArgs) Handles Menu_Vorlage_PDF.Click
        Design = True
        Design_PsiTherm_Vorlage(VB_Version.VorlagenPfad & "\Vorlage_PDF.lst")
    End Sub
#End Region

#Region "Befehle Vorschriften"
    ''' <summary>
    ''' The standards template and the three KfW forms below use Design_Vorlage, which binds the
    ''' general Class_Druck list instead of PsiTherm data.
    ''' </summary>
    Private Sub Menu_Vorlage_Normen_Click(sender As System.Object, e As System.EventArgs) Handles Menu_Vorlage_Normen.Click
        Design = True
        Design_Vorlage(VB_Version.VorlagenPfad & "\Vorlage_Normen.lst")
    End Sub
#End Region
#Region "Befehle KFW"
    Private Sub Menue_KFW_Formblatt_A_Click(sender As System.Object, e As System.EventArgs) Handles Menue_KFW_Formblatt_A.Click
        Design = True
        Design_Vorlage(VB_Version.VorlagenPfad & "\Vorlage_KFW_Formblatt_A.lst")
    End Sub

    Private Sub Menue_KFW_Formblatt_B_Click(sender As System.Object, e As System.EventArgs) Handles Menue_KFW_Formblatt_B.Click
        Design = True
        Design_Vorlage(VB_Version.VorlagenPfad & "\Vorlage_KFW_Formblatt_B.lst")
    End Sub

    Private Sub Menue_KFW_Formblatt_C_Click(sender As System.Object, e As System.EventArgs) Handles Menue_KFW_Formblatt_C.Click
        Design = True
        Design_Vorlage(VB_Version.VorlagenPfad & "\Vorlage_KFW_Formblatt_C.lst")
    End Sub
#End Region

#Region "Befehle Variable"
    ''' <summary>
    ''' Binds the form field Druck_Vorlage_List as it stands at call time; this method fetches no
    ''' data itself. The binding and AutoMasterMode lines run before the Try, so exceptions there
    ''' reach the caller instead of the message box.
    ''' </summary>
    Private Sub Print_Vorlage(Vorlagedatei As String, Ausgabedatei As String)
        ListLabel.SetDataBinding(Druck_Vorlage_List, String.Empty)
        ListLabel.AutoMasterMode = LlAutoMasterMode.AsVariables

        Try
            ListLabel.LicensingInfo = LicensingInfo()
            ' Clears export options left on the shared component by an earlier run, so only the
            ' option set next applies to this print.
            ListLabel.ExportOptions.Clear()
            ' Passes Ausgabedatei as a string option identified by the numeric code 46, cast to
            ' LlOptionString. The print mode 513 used below is also a number cast to LlPrintMode.
            ListLabel.Core.LlSetOptionString(CType(46, LlOptionString), Ausgabedatei)

            ' LlBoxType.None runs the print without a progress or wait dialog.
            ListLabel.Print(LlProject.List, Vorlagedatei, False, CType(513, LlPrintMode), LlBoxType.None, "", False, "")
        Catch ex As System.Exception
            MessageBox.Show("Information: " & ex.Message, "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Prints the PsiTherm data for one component, chosen by Bauteilnummer. That same number
    ''' selects both the data list and the VB_Waermebruecke entry whose GUID names the PDF variable.
    ''' </summary>
    Private Sub Print_PsiTherm_Vorlage(Vorlagedatei As String, Ausgabedatei As String, Bauteilnummer As Integer)
        Dim Drucken As List(Of PsiThermItem)

        Drucken = GetGeneric_Druck_PsiTherm(Bauteilnummer)
        ListLabel.SetDataBinding(Drucken, String.Empty)
        ListLabel.AutoMasterMode = LlAutoMasterMode.AsVariables

        Try
            ListLabel.LicensingInfo = LicensingInfo()
            ' The variable is registered before Print so the template can use it. For example,
            ' with TempPfad "C:\Tmp" and GUID "abc" its value is "C:\Tmp\abc_PDF.PDF".
            ListLabel.Variables.Add("PDF", VB_Version.TempPfad & "\" & VB_Waermebruecke(Bauteilnummer).GUID & "_PDF.PDF")

            ListLabel.ExportOptions.Clear()
            ListLabel.Core.LlSetOptionString(CType(46, LlOptionString), Ausgabedatei)

            ListLabel.Print(LlProject.List, Vorlagedatei, False, CType(513, LlPrintMode), LlBoxType.None, "", False, "")
        Catch ex As System.Exception
            MessageBox.Show("Information: " & ex.Message, "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Runs exactly the same steps as Print_PsiTherm_Vorlage; only the template file the caller
    ''' passes in differs.
    ''' </summary>
    Private Sub Print_PsiTherm_Katalog_Vorlage(Vorlagedatei As String, Ausgabedatei As String, Bauteilnummer As Integer)
        Dim Drucken As List(Of PsiThermItem)

        Drucken = GetGeneric_Druck_PsiTherm(Bauteilnummer)
        ListLabel.SetDataBinding(Drucken, String.Empty)
        ListLabel.AutoMasterMode = LlAutoMasterMode.AsVariables

        Try
            ListLabel.LicensingInfo = LicensingInfo()
            ListLabel.Variables.Add("PDF", VB_Version.TempPfad & "\" & VB_Waermebruecke(Bauteilnummer).GUID & "_PDF.PDF")

            ListLabel.ExportOptions.Clear()
            ListLabel.Core.LlSetOptionString(CType(46, LlOptionString), Ausgabedatei)

            ListLabel.Print(LlProject.List, Vorlagedatei, False, CType(513, LlPrintMode), LlBoxType.None, "", False, "")
        Catch ex As System.Exception
            MessageBox.Show("Information: " & ex.Message, "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Prints the table-of-contents list, using the same print option and mode as the other Print
    ''' methods but with no PDF variable.
    ''' </summary>
    Private Sub Print_Inhaltsverzeichnis(Vorlagedatei As String, Ausgabedatei As String)
        Dim Drucken As List(Of Class_Druck_Inhaltsverzeichnis)

        Drucken = GetGeneric_Druck_Inhaltsverzeichnis()
        ListLabel.SetDataBinding(Drucken, String.Empty)
        ListLabel.AutoMasterMode = LlAutoMasterMode.AsVariables

        Try
            ListLabel.LicensingInfo = LicensingInfo()

            ListLabel.ExportOptions.Clear()
            ListLabel.Core.LlSetOptionString(CType(46, LlOptionString), Ausgabedatei)

            ListLabel.Print(LlProject.List, Vorlagedatei, False, CType(513, LlPrintMode), LlBoxType.None, "", False, "")
        Catch ex As System.Exception
            MessageBox.Show("Information: " & ex.Message, "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
#End Region
#End Region

#Region "Listen-Befehle Druck"
    ''' <summary>
    ''' Opens the template in the designer, bound to the general Class_Druck list, so the designer
    ''' shows that list's fields and sample data.
    ''' </summary>
    Private Sub Design_Vorlage(Vorlagedatei As String)
        Dim Drucken As List(Of Class_Druck)

        Drucken = GetGeneric_Druck()
        ListLabel.SetDataBinding(Drucken, String.Empty)
        ListLabel.AutoMasterMode = LlAutoMasterMode.AsVariables

        Try
            ListLabel.LicensingInfo = LicensingInfo()
            ListLabel.Design(0, LlProject.List, Vorlagedatei, False)
        Catch ex As System.Exception
            MessageBox.Show("Information: " & ex.Message, "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Used for every PsiTherm template and for Vorlage_PDF.lst.
    ''' </summary>
    Private Sub Design_PsiTherm_Vorlage(Vorlagedatei As String)
        Dim Drucken As List(Of PsiThermItem)

        ' Component number 1 is fixed here, so the designer always shows data from component 1
        ' whichever template is opened.
        Drucken = GetGeneric_Druck_PsiTherm(1)
        ListLabel.SetDataBinding(Drucken, String.Empty)
        ListLabel.AutoMasterMode = LlAutoMasterMode.AsVariables

        Try
            ListLabel.LicensingInfo = LicensingInfo()

            ' Adds the PDF variable before Design so it appears in the designer's variable list.
            ' It is built exactly as in the print and export methods.
            ListLabel.Variables.Add("PDF", VB_Version.TempPfad & "\" & VB_Waermebruecke(1).GUID & "_PDF.PDF")

            ListLabel.Design(0, LlProject.List, Vorlagedatei, False)
        Catch ex As System.Exception
            MessageBox.Show("Information: " & ex.Message, "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a table-of-contents template in the designer, bound to the same list that
    ''' Print_Inhaltsverzeichnis and Export_PDF_Inhaltsverzeichnis use.
    ''' </summary>
    Private Sub Design_Inhaltsverzeichnis(Vorlagedatei As String)
        Dim Drucken As List(Of Class_Druck_Inhaltsverzeichnis)

        Drucken = GetGeneric_Druck_Inhaltsverzeichnis()
        ListLabel.SetDataBinding(Drucken, String.Empty)
        ListLabel.AutoMasterMode = LlAutoMasterMode.AsVariables

        Try
            ListLabel.LicensingInfo = LicensingInfo()
            ListLabel.Design(0, LlProject.List, Vorlagedatei, False)

        Catch ex As System.Exception
            MessageBox.Show("Information: " & ex.Message, "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Exports Druck_Vorlage_List directly to a PDF file through ExportConfiguration, with no
    ''' print-option setup. Ausgabedatei is the target file and Vorlagedatei the project file.
    ''' </summary>
    Private Sub Export_PDF_Vorlage(Vorlagedatei As String, Ausgabedatei As String)
        ListLabel.SetDataBinding(Druck_Vorlage_List, String.Empty)
        ListLabel.AutoMasterMode = LlAutoMasterMode.AsVariables

        Try
            ' Druck initialisieren
            ListLabel.LicensingInfo = LicensingInfo()
            ' The ExportConfiguration receives the PDF target, the output path and the project
            ' path.
            Dim objConfig As New ExportConfiguration(LlExportTarget.Pdf, Ausgabedatei, Vorlagedatei)
            ListLabel.Export(objConfig)

        Catch ex As System.Exception
            MessageBox.Show("Information: " & ex.Message, "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Same data and PDF variable as Print_PsiTherm_Vorlage, but written through the export API
    ''' instead of Print with an option code.
    ''' </summary>
    Private Sub Export_PDF_PsiTherm_Vorlage(Vorlagedatei As String, Ausgabedatei As String, Bauteilnummer As Integer)
        Dim Drucken As List(Of PsiThermItem)

        Drucken = GetGeneric_Druck_PsiTherm(Bauteilnummer)
        ListLabel.SetDataBinding(Drucken, String.Empty)
        ListLabel.AutoMasterMode = LlAutoMasterMode.AsVariables

        Try
            ' Druck initialisieren
            ListLabel.LicensingInfo = LicensingInfo()
            ListLabel.Variables.Add("PDF", VB_Version.TempPfad & "\" & VB_Waermebruecke(Bauteilnummer).GUID & "_PDF.PDF")
            Dim objConfig As New ExportConfiguration(LlExportTarget.Pdf, Ausgabedatei, Vorlagedatei)
            ListLabel.Export(objConfig)

        Catch ex As System.Exception
            MessageBox.Show("Information: " & ex.Message, "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Identical to Export_PDF_PsiTherm_Vorlage apart from the template the caller supplies.
    ''' </summary>
    Private Sub Export_PDF_PsiTherm_Katalog_Vorlage(Vorlagedatei As String, Ausgabedatei As String, Bauteilnummer As Integer)
        Dim Drucken As List(Of PsiThermItem)

        Drucken = GetGeneric_Druck_PsiTherm(Bauteilnummer)
        ListLabel.SetDataBinding(Drucken, String.Empty)
        ListLabel.AutoMasterMode = LlAutoMasterMode.AsVariables

        Try
            ' Druck initialisieren
            ListLabel.LicensingInfo = LicensingInfo()
            ListLabel.Variables.Add("PDF", VB_Version.TempPfad & "\" & VB_Waermebruecke(Bauteilnummer).GUID & "_PDF.PDF")
            Dim objConfig As New ExportConfiguration(LlExportTarget.Pdf, Ausgabedatei, Vorlagedatei)
            ListLabel.Export(objConfig)

        Catch ex As System.Exception
            MessageBox.Show("Information: " & ex.Message, "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Exports the table-of-contents list to PDF and adds no variables.
    ''' </summary>
    Private Sub Export_PDF_Inhaltsverzeichnis(Vorlagedatei As String, Ausgabedatei As String)
        Dim Drucken As List(Of Class_Druck_Inhaltsverzeichnis)

        Drucken = GetGeneric_Druck_Inhaltsverzeichnis()
        ListLabel.SetDataBinding(Drucken, String.Empty)
        ListLabel.AutoMasterMode = LlAutoMasterMode.AsVariables

        Try
            ' Druck initialisieren
            ListLabel.LicensingInfo = LicensingInfo()
            Dim objConfig As New ExportConfiguration(LlExportTarget.Pdf, Ausgabedatei, Vorlagedatei)
            ListLabel.Export(objConfig)

        Catch ex As System.Exception
            MessageBox.Show("Information: " & ex.Message, "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Offers an interactive export of the general Class_Druck list. The Exports string is passed
    ''' unchanged as the ExportsAllowed option, which limits the export formats the user can choose.
    ''' </summary>
    Private Sub Export_Vorlage(Vorlagedatei As String, Dateiname As String, Exports As String)
        Dim Drucken As List(Of Class_Druck)

        Drucken = GetGeneric_Druck()
        ListLabel.SetDataBinding(Drucken, String.Empty)
        ListLabel.AutoMasterMode = LlAutoMasterMode.AsVariables
        Try
            ' Druck initialisieren
            ListLabel.LicensingInfo = LicensingInfo()

            ' This must be set before Print, because it limits the export targets offered during
            ' that run.
            ListLabel.Core.LlSetOptionString(LlOptionString.ExportsAllowed, Exports)

            ' Runs in export mode with a standard wait box, owned by this form's window handle and
            ' titled "Seitenexport".
            ListLabel.Print(0, LlProject.List, Vorlagedatei, False, LlPrintMode.Export, LlBoxType.StandardWait, Handle, "Seitenexport", True, "")
        Catch ex As System.Exception
            MessageBox.Show("Information: " & ex.Message, "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub


#End Region

#Region "Listen-Befehle Variable"
    ' Liefert die Seitenzahl einer temporärven Listenausgabe für Formatierungen
    Public Function Print_Seitenzahl(Ausgabedatei As String) As Integer
        ' Loading Ausgabedatei into PreviewControl makes PageCount return that file's page count,
        ' such as a file written earlier by one of the Print methods.
        Try
            PreviewControl.FileName = Ausgabedatei
            Return PreviewControl.PageCount
        Catch ex As System.Exception
            ' This handler shows the message and stack trace but has no Return, so on failure the
            ' function gives Integer's default value, 0.
            MsgBox(ex.Message & ex.StackTrace)
        End Try
    End Function
#End Region
End Class
End Namespace
