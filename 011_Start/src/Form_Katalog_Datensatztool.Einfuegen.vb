' Inserts an empty row into a fixed grid of numbered form rows by pushing the rows after a chosen
' position one place down. Each row is made of a Bezeichnung text box and three numeric up-down
' controls: Dicke, Dichte and Lambda. The button handler reads the target position N from
' Text_Einfuegen_hinter_Nummer_V1 and raises the row count in Text_Anzahl_V1 by one. It then walks
' the rows from 24 down to 2, copying each row into the next and blanking it. Left and Right are
' separate string helpers that clip a substring to the available length.
Namespace Start
Partial Public Class Form_Katalog_Datensatztool
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Per-row controls follow the pattern Text_&lt;field&gt;_V1_&lt;row&gt;, and the insert
    ''' handler reaches each row only through these names. Adding a row therefore means declaring
    ''' its four controls and adding a matching block to the shift cascade.
    ''' </summary>
    Friend WithEvents Text_Lambda_V1_20 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Text_Dichte_V1_20 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Text_Dicke_V1_20 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Text_Dicke_V1_5 As System.Windows.Forms.NumericUpDown
    ''' <summary>
    ''' Bezeichnung controls are plain text boxes and are blanked with an empty string when a row is
    ''' vacated. The Dicke, Dichte and Lambda up-down controls are reset by writing 0 to their Text.
    ''' </summary>
    Friend WithEvents Text_Bezeichnung_V1_5 As System.Windows.Forms.TextBox
    Friend WithEvents Text_Lambda_V1_4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Text_Dichte_V1_4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Text_Dicke_V1_4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Text_Bezeichnung_V1_4 As System.Windows.Forms.TextBox
    Friend WithEvents Text_Lambda_V1_3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Text_Dichte_V1_3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Text_Dicke_V1_3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Text_Bezeichnung_V1_3 As System.Windows.Forms.TextBox
    Friend WithEvents Text_Lambda_V1_2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Text_Dichte_V1_2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Text_Dicke_V1_2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Text_Bezeichnung_V1_2 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Row 25 is the bottom of the grid. It only ever receives data from row 24 and is never moved
    ''' or cleared by the insert handler.
    ''' </summary>
    Friend WithEvents Text_Lambda_V1_25 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Text_Dichte_V1_25 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Text_Dicke_V1_25 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Text_Bezeichnung_V1_25 As System.Windows.Forms.TextBox
    Friend WithEvents Text_Lambda_V1_24 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Text_Dichte_V1_24 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Text_Dicke_V1_24 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Text_Bezeichnung_V1_24 As System.Windows.Forms.TextBox
    Friend WithEvents Text_Lambda_V1_23 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Text_Dichte_V1_23 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Text_Dicke_V1_23 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Text_Bezeichnung_V1_23 As System.Windows.Forms.TextBox
    Friend WithEvents Text_Lambda_V1_22 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Text_Dichte_V1_22 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Text_Dicke_V1_22 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Text_Bezeichnung_V1_22 As System.Windows.Forms.TextBox
    Friend WithEvents Text_Lambda_V1_21 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Text_Dichte_V1_21 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Text_Dicke_V1_21 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Text_Bezeichnung_V1_21 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Returns the first nLen characters of sText, shrinking nLen to the string length so a request
    ''' past the end yields the whole string; for example, Left("abc", 5) gives "abc". A negative
    ''' nLen still reaches Substring and throws ArgumentOutOfRangeException, and a Nothing sText
    ''' throws on .Length. Declared without Overloads, this name and Right shadow the form's
    ''' inherited Left and Right position properties inside this class.
    ''' </summary>
    Function Left(ByVal sText As String, ByVal nLen As Integer) As String
        If nLen > sText.Length Then nLen = sText.Length
        Return sText.Substring(0, nLen)
    End Function
    ''' <summary>
    ''' Returns the last nLen characters by starting the substring at Length - nLen. Clamping nLen
    ''' first keeps that start from going below zero, so Right("abc", 5) starts at 0 and gives
    ''' "abc", while Right("abcde", 2) starts at 3 and gives "de".
    ''' </summary>
    Function Right(ByVal sText As String, ByVal nLen As Integer) As String
        If nLen > sText.Length Then nLen = sText.Length
        Return sText.Substring(sText.Length - nLen)
    End Function

    ''' <summary>
    ''' Makes room for a new row directly after row N, the number typed into
    ''' Text_Einfuegen_hinter_Nummer_V1. Each block below handles one row k from 24 down to 2 and
    ''' runs only when N &lt; k: it copies row k into row k+1 and then blanks row k. Working from
    ''' the bottom up keeps the data intact, since going top-down would copy the same row into every
    ''' following slot. The last block that runs is k = N+1, so that row ends up empty. Example: N =
    ''' 22 runs only the blocks for 24 and 23, moving 24 to 25 and 23 to 24, and leaves 23 blank.
    ''' </summary>
    Private Sub Button_Einfuegen_hinter_Nummer_Click(sender As Object, e As EventArgs) Handles Button_Einfuegen_hinter_Nummer.Click
        ' With one string and one number, VB's + adds numerically, so "7" becomes 8. This happens
        ' before any shifting and regardless of N, so the count grows by one even when N is 24 or
        ' more and nothing moves. Text that is not numeric makes the conversion throw
        ' InvalidCastException.
        Text_Anzahl_V1.Text = Text_Anzahl_V1.Text + 1
        ' The comparison converts the text to a number, so "9" < 24 is a numeric test, not a
        ' string one. The text is read again in each block but does not change during the handler.
        ' Because this first threshold is 24, an N of 24 or above skips every block.
        If Text_Einfuegen_hinter_Nummer_V1.Text < 24 Then
            ' Row 25's previous contents are overwritten here and not kept anywhere.
            Text_Bezeichnung_V1_25.Text = Text_Bezeichnung_V1_24.Text
            ' Row 24 is blanked now but refilled by the next block whenever N < 23, so a blank
            ' survives only in the last row the cascade processes.
            Text_Bezeichnung_V1_24.Text = ""
            Text_Dicke_V1_25.Text = Text_Dicke_V1_24.Text
            ' Numeric controls are carried and reset through their Text, not their Value; the
            ' integer 0 is converted to the string "0".
            Text_Dicke_V1_24.Text = 0
            Text_Dichte_V1_25.Text = Text_Dichte_V1_24.Text
            Text_Dichte_V1_24.Text = 0
            Text_Lambda_V1_25.Text = Text_Lambda_V1_24.Text
            Text_Lambda_V1_24.Text = 0
        End If
        If Text_Einfuegen_hinter_Nummer_V1.Text < 23 Then
            Text_Bezeichnung_V1_24.Text = Text_Bezeichnung_V1_23.Text
            Text_Bezeichnung_V1_23.Text = ""
            Text_Dicke_V1_24.Text = Text_Dicke_V1_23.Text
            Text_Dicke_V1_23.Text = 0
            Text_Dichte_V1_24.Text = Text_Dichte_V1_23.Text
            Text_Dichte_V1_23.Text = 0
            Text_Lambda_V1_24.Text = Text_Lambda_V1_23.Text
            Text_Lambda_V1_23.Text = 0
        End If
        If Text_Einfuegen_hinter_Nummer_V1.Text < 22 Then
            Text_Bezeichnung_V1_23.Text = Text_Bezeichnung_V1_22.Text
            Text_Bezeichnung_V1_22.Text = ""
            Text_Dicke_V1_23.Text = Text_Dicke_V1_22.Text
            Text_Dicke_V1_22.Text = 0
            Text_Dichte_V1_23.Text = Text_Dichte_V1_22.Text
            Text_Dichte_V1_22.Text = 0
            Text_Lambda_V1_23.Text = Text_Lambda_V1_22.Text
            Text_Lambda_V1_22.Text = 0
        End If
        If Text_Einfuegen_hinter_Nummer_V1.Text < 21 Then
            Text_Bezeichnung_V1_22.Text = Text_Bezeichnung_V1_21.Text
            Text_Bezeichnung_V1_21.Text = ""
            Text_Dicke_V1_22.Text = Text_Dicke_V1_21.Text
            Text_Dicke_V1_21.Text = 0
            Text_Dichte_V1_22.Text = Text_Dichte_V1_21.Text
            Text_Dichte_V1_21.Text = 0
            Text_Lambda_V1_22.Text = Text_Lambda_V1_21.Text
            Text_Lambda_V1_21.Text = 0
        End If
        If Text_Einfuegen_hinter_Nummer_V1.Text < 20 Then
            Text_Bezeichnung_V1_21.Text = Text_Bezeichnung_V1_20.Text
            Text_Bezeichnung_V1_20.Text = ""
            Text_Dicke_V1_21.Text = Text_Dicke_V1_20.Text
            Text_Dicke_V1_20.Text = 0
            Text_Dichte_V1_21.Text = Text_Dichte_V1_20.Text
            Text_Dichte_V1_20.Text = 0
            Text_Lambda_V1_21.Text = Text_Lambda_V1_20.Text
            Text_Lambda_V1_20.Text = 0
        End If
        If Text_Einfuegen_hinter_Nummer_V1.Text < 19 Then
            Text_Bezeichnung_V1_20.Text = Text_Bezeichnung_V1_19.Text
            Text_Bezeichnung_V1_19.Text = ""
            Text_Dicke_V1_20.Text = Text_Dicke_V1_19.Text
            Text_Dicke_V1_19.Text = 0
            Text_Dichte_V1_20.Text = Text_Dichte_V1_19.Text
            Text_Dichte_V1_19.Text = 0
            Text_Lambda_V1_20.Text = Text_Lambda_V1_19.Text
            Text_Lambda_V1_19.Text = 0
        End If
        If Text_Einfuegen_hinter_Nummer_V1.Text < 18 Then
            Text_Bezeichnung_V1_19.Text = Text_Bezeichnung_V1_18.Text
            Text_Bezeichnung_V1_18.Text = ""
            Text_Dicke_V1_19.Text = Text_Dicke_V1_18.Text
            Text_Dicke_V1_18.Text = 0
            Text_Dichte_V1_19.Text = Text_Dichte_V1_18.Text
            Text_Dichte_V1_18.Text = 0
            Text_Lambda_V1_19.Text = Text_Lambda_V1_18.Text
            Text_Lambda_V1_18.Text = 0
        End If
        If Text_Einfuegen_hinter_Nummer_V1.Text < 17 Then
            Text_Bezeichnung_V1_18.Text = Text_Bezeichnung_V1_17.Text
            Text_Bezeichnung_V1_17.Text = ""
            Text_Dicke_V1_18.Text = Text_Dicke_V1_17.Text
            Text_Dicke_V1_17.Text = 0
            Text_Dichte_V1_18.Text = Text_Dichte_V1_17.Text
            Text_Dichte_V1_17.Text = 0
            Text_Lambda_V1_18.Text = Text_Lambda_V1_17.Text
            Text_Lambda_V1_17.Text = 0
        End If
        If Text_Einfuegen_hinter_Nummer_V1.Text < 16 Then
            Text_Bezeichnung_V1_17.Text = Text_Bezeichnung_V1_16.Text
            Text_Bezeichnung_V1_16.Text = ""
            Text_Dicke_V1_17.Text = Text_Dicke_V1_16.Text
            Text_Dicke_V1_16.Text = 0
            Text_Dichte_V1_17.Text = Text_Dichte_V1_16.Text
            Text_Dichte_V1_16.Text = 0
            Text_Lambda_V1_17.Text = Text_Lambda_V1_16.Text
            Text_Lambda_V1_16.Text = 0
        End If
        If Text_Einfuegen_hinter_Nummer_V1.Text < 15 Then
            Text_Bezeichnung_V1_16.Text = Text_Bezeichnung_V1_15.Text
            Text_Bezeichnung_V1_15.Text = ""
            Text_Dicke_V1_16.Text = Text_Dicke_V1_15.Text
            Text_Dicke_V1_15.Text = 0
            Text_Dichte_V1_16.Text = Text_Dichte_V1_15.Text
            Text_Dichte_V1_15.Text = 0
            Text_Lambda_V1_16.Text = Text_Lambda_V1_15.Text
            Text_Lambda_V1_15.Text = 0
        End If
        If Text_Einfuegen_hinter_Nummer_V1.Text < 14 Then
            Text_Bezeichnung_V1_15.Text = Text_Bezeichnung_V1_14.Text
            Text_Bezeichnung_V1_14.Text = ""
            Text_Dicke_V1_15.Text = Text_Dicke_V1_14.Text
            Text_Dicke_V1_14.Text = 0
            Text_Dichte_V1_15.Text = Text_Dichte_V1_14.Text
            Text_Dichte_V1_14.Text = 0
            Text_Lambda_V1_15.Text = Text_Lambda_V1_14.Text
            Text_Lambda_V1_14.Text = 0
        End If
        If Text_Einfuegen_hinter_Nummer_V1.Text < 13 Then
            Text_Bezeichnung_V1_14.Text = Text_Bezeichnung_V1_13.Text
            Text_Bezeichnung_V1_13.Text = ""
            Text_Dicke_V1_14.Text = Text_Dicke_V1_13.Text
            Text_Dicke_V1_13.Text = 0
            Text_Dichte_V1_14.Text = Text_Dichte_V1_13.Text
            Text_Dichte_V1_13.Text = 0
            Text_Lambda_V1_14.Text = Text_Lambda_V1_13.Text
            Text_Lambda_V1_13.Text = 0
        End If
        If Text_Einfuegen_hinter_Nummer_V1.Text < 12 Then
            Text_Bezeichnung_V1_13.Text = Text_Bezeichnung_V1_12.Text
            Text_Bezeichnung_V1_12.Text = ""
            Text_Dicke_V1_13.Text = Text_Dicke_V1_12.Text
            Text_Dicke_V1_12.Text = 0
            Text_Dichte_V1_13.Text = Text_Dichte_V1_12.Text
            Text_Dichte_V1_12.Text = 0
            Text_Lambda_V1_13.Text = Text_Lambda_V1_12.Text
            Text_Lambda_V1_12.Text = 0
        End If
        If Text_Einfuegen_hinter_Nummer_V1.Text < 11 Then
            Text_Bezeichnung_V1_12.Text = Text_Bezeichnung_V1_11.Text
            Text_Bezeichnung_V1_11.Text = ""
            Text_Dicke_V1_12.Text = Text_Dicke_V1_11.Text
            Text_Dicke_V1_11.Text = 0
            Text_Dichte_V1_12.Text = Text_Dichte_V1_11.Text
            Text_Dichte_V1_11.Text = 0
            Text_Lambda_V1_12.Text = Text_Lambda_V1_11.Text
            Text_Lambda_V1_11.Text = 0
        End If
        ' Every block has the same shape, so when editing, the threshold k, the source suffix k
        ' and the target suffix k+1 must agree. Otherwise a row is copied to the wrong place or
        ' skipped.
        If Text_Einfuegen_hinter_Nummer_V1.Text < 10 Then
            Text_Bezeichnung_V1_11.Text = Text_Bezeichnung_V1_10.Text
            Text_Bezeichnung_V1_10.Text = ""
            Text_Dicke_V1_11.Text = Text_Dicke_V1_10.Text
            Text_Dicke_V1_10.Text = 0
            Text_Dichte_V1_11.Text = Text_Dichte_V1_10.Text
            Text_Dichte_V1_10.Text = 0
            Text_Lambda_V1_11.Text = Text_Lambda_V1_10.Text
            Text_Lambda_V1_10.Text = 0
        End If
        If Text_Einfuegen_hinter_Nummer_V1.Text < 9 Then
            Text_Bezeichnung_V1_10.Text = Text_Bezeichnung_V1_9.Text
            Text_Bezeichnung_V1_9.Text = ""
            Text_Dicke_V1_10.Text = Text_Dicke_V1_9.Text
            Text_Dicke_V1_9.Text = 0
            Text_Dichte_V1_10.Text = Text_Dichte_V1_9.Text
            Text_Dichte_V1_9.Text = 0
            Text_Lambda_V1_10.Text = Text_Lambda_V1_9.Text
            Text_Lambda_V1_9.Text = 0
        End If
        If Text_Einfuegen_hinter_Nummer_V1.Text < 8 Then
            Text_Bezeichnung_V1_9.Text = Text_Bezeichnung_V1_8.Text
            Text_Bezeichnung_V1_8.Text = ""
            Text_Dicke_V1_9.Text = Text_Dicke_V1_8.Text
            Text_Dicke_V1_8.Text = 0
            Text_Dichte_V1_9.Text = Text_Dichte_V1_8.Text
            Text_Dichte_V1_8.Text = 0
            Text_Lambda_V1_9.Text = Text_Lambda_V1_8.Text
            Text_Lambda_V1_8.Text = 0
        End If
        If Text_Einfuegen_hinter_Nummer_V1.Text < 7 Then
            Text_Bezeichnung_V1_8.Text = Text_Bezeichnung_V1_7.Text
            Text_Bezeichnung_V1_7.Text = ""
            Text_Dicke_V1_8.Text = Text_Dicke_V1_7.Text
            Text_Dicke_V1_7.Text = 0
            Text_Dichte_V1_8.Text = Text_Dichte_V1_7.Text
            Text_Dichte_V1_7.Text = 0
            Text_Lambda_V1_8.Text = Text_Lambda_V1_7.Text
            Text_Lambda_V1_7.Text = 0
        End If
        If Text_Einfuegen_hinter_Nummer_V1.Text < 6 Then
            Text_Bezeichnung_V1_7.Text = Text_Bezeichnung_V1_6.Text
            Text_Bezeichnung_V1_6.Text = ""
            Text_Dicke_V1_7.Text = Text_Dicke_V1_6.Text
            Text_Dicke_V1_6.Text = 0
            Text_Dichte_V1_7.Text = Text_Dichte_V1_6.Text
            Text_Dichte_V1_6.Text = 0
            Text_Lambda_V1_7.Text = Text_Lambda_V1_6.Text
            Text_Lambda_V1_6.Text = 0
        End If
        ' With N = 4 this is the last block that runs: row 5 moves to 6, and row 5 is left blank
        ' for the new entry.
        If Text_Einfuegen_hinter_Nummer_V1.Text < 5 Then
            Text_Bezeichnung_V1_6.Text = Text_Bezeichnung_V1_5.Text
            Text_Bezeichnung_V1_5.Text = ""
            Text_Dicke_V1_6.Text = Text_Dicke_V1_5.Text
            Text_Dicke_V1_5.Text = 0
            Text_Dichte_V1_6.Text = Text_Dichte_V1_5.Text
            Text_Dichte_V1_5.Text = 0
            Text_Lambda_V1_6.Text = Text_Lambda_V1_5.Text
            Text_Lambda_V1_5.Text = 0
        End If
        If Text_Einfuegen_hinter_Nummer_V1.Text < 4 Then
            Text_Bezeichnung_V1_5.Text = Text_Bezeichnung_V1_4.Text
            Text_Bezeichnung_V1_4.Text = ""
            Text_Dicke_V1_5.Text = Text_Dicke_V1_4.Text
            Text_Dicke_V1_4.Text = 0
            Text_Dichte_V1_5.Text = Text_Dichte_V1_4.Text
            Text_Dichte_V1_4.Text = 0
            Text_Lambda_V1_5.Text = Text_Lambda_V1_4.Text
            Text_Lambda_V1_4.Text = 0
        End If
        If Text_Einfuegen_hinter_Nummer_V1.Text < 3 Then
            Text_Bezeichnung_V1_4.Text = Text_Bezeichnung_V1_3.Text
            Text_Bezeichnung_V1_3.Text = ""
            Text_Dicke_V1_4.Text = Text_Dicke_V1_3.Text
            Text_Dicke_V1_3.Text = 0
            Text_Dichte_V1_4.Text = Text_Dichte_V1_3.Text
            Text_Dichte_V1_3.Text = 0
            Text_Lambda_V1_4.Text = Text_Lambda_V1_3.Text
            Text_Lambda_V1_3.Text = 0
        End If
        ' The cascade ends at row 2, so row 1 is never moved. Any N below 2, including 0, gives
        ' the same result as N = 1, with row 2 cleared.
        If Text_Einfuegen_hinter_Nummer_V1.Text < 2 Then
            Text_Bezeichnung_V1_3.Text = Text_Bezeichnung_V1_2.Text
            Text_Bezeichnung_V1_2.Text = ""
            Text_Dicke_V1_3.Text = Text_Dicke_V1_2.Text
            Text_Dicke_V1_2.Text = 0
            Text_Dichte_V1_3.Text = Text_Dichte_V1_2.Text
            Text_Dichte_V1_2.Text = 0
            Text_Lambda_V1_3.Text = Text_Lambda_V1_2.Text
            Text_Lambda_V1_2.Text = 0
        End If
    End Sub
End Class
End Namespace
