' Copies the ticked entries of the print-selection list into the shared VB_Version.Ausdruck flags
' and saves them to the INI data file. A timer tick then sets up the preview control for PDF or
' non-PDF output and starts the printout.
Namespace Start
Partial Public Class Form_Drucken
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each list item is matched by its Tag code to one flag, and the flag takes the item's Checked
    ''' value. Unticking an item therefore sets its flag to False. Items with an unknown Tag leave
    ''' every flag unchanged.
    ''' </summary>
    Private Sub ListView_Checked_auswerten()
        Try
            For Each zwischenwert As ListViewItem In Me.ListView_Auswahl.Items
                Select Case zwischenwert.Tag
                    Case "DB"
                        VB_Version.Ausdruck.Deckblatt = zwischenwert.Checked

                    Case "V"
                        VB_Version.Ausdruck.Vorbemerkung = zwischenwert.Checked

                    Case "PD"
                        VB_Version.Ausdruck.Projektdaten = zwischenwert.Checked

                    Case "BR"
                        VB_Version.Ausdruck.Berechnungen = zwischenwert.Checked

                    Case "US"
                        VB_Version.Ausdruck.Uebersicht = zwischenwert.Checked

                    Case "WB"
                        VB_Version.Ausdruck.Waermebruecken = zwischenwert.Checked

                    Case "KFW"
                        VB_Version.Ausdruck.KFW_Formblatt = zwischenwert.Checked

                    Case "DN"
                        VB_Version.Ausdruck.Normen = zwischenwert.Checked

                    Case "BT"
                        VB_Version.Ausdruck.Bericht = zwischenwert.Checked

                    Case "VA"
                        VB_Version.Ausdruck.Varianten = zwischenwert.Checked

                End Select
            Next

            '### 18.11.2015 speichern
            Dim inidatei As New Modul_INI(VB_Version.Datendatei)
            ' All ten flags are written, including any flag that had no matching item. That flag
            ' keeps and saves its earlier value. The INI key "KFW" is different from the field
            ' name KFW_Formblatt.
            inidatei.Write("Ausdruck", "Deckblatt", VB_Version.Ausdruck.Deckblatt)
            inidatei.Write("Ausdruck", "Vorbemerkung", VB_Version.Ausdruck.Vorbemerkung)
            inidatei.Write("Ausdruck", "Projektdaten", VB_Version.Ausdruck.Projektdaten)
            inidatei.Write("Ausdruck", "Berechnungen", VB_Version.Ausdruck.Berechnungen)
            inidatei.Write("Ausdruck", "Uebersicht", VB_Version.Ausdruck.Uebersicht)
            inidatei.Write("Ausdruck", "Varianten", VB_Version.Ausdruck.Varianten)
            inidatei.Write("Ausdruck", "Waermebruecken", VB_Version.Ausdruck.Waermebruecken)
            inidatei.Write("Ausdruck", "KFW", VB_Version.Ausdruck.KFW_Formblatt)
            inidatei.Write("Ausdruck", "Normen", VB_Version.Ausdruck.Normen)
            inidatei.Write("Ausdruck", "Bericht", VB_Version.Ausdruck.Bericht)
            '### ENDE 18.11.2015 speichern
        Catch ex As Exception
            ' If an error occurs partway through, the flags already set stay changed and the
            ' remaining INI writes are skipped.
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Timer3_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer3.Tick
        Try
            ' The timer is stopped first, so one start of the timer leads to only one printout.
            Timer3.Stop()
            ' For PDF output, which is the False case, the preview hides its thumbnails and
            ' toolbar.
            If VB_Version.Ausgabe_nicht_als_PDF = False Then
                Me.PreviewControl.ShowThumbnails = False
                Me.PreviewControl.ShowToolbar = False
            Else
                Me.PreviewControl.ShowThumbnails = True
                Me.PreviewControl.ShowToolbar = True
            End If
            Ausdruck_starten()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
End Class
End Namespace
