' Fills a fixed catalogue of 25 aerated-concrete wall entries into the form's numbered input rows
' when the Monolitisch button is clicked. Each row gets four values in the same order: designation
' text, thickness, density and lambda. The entries are grouped by lambda, and each lambda step has
' its own fixed density. Values go into the controls' Text properties and are converted to strings
' implicitly.
Namespace Start
Partial Public Class Form_Katalog_Datensatztool
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These are the row 1 controls; each later row uses the same four names with its row number as
    ''' the suffix.
    ''' </summary>
    Friend WithEvents Text_Lambda_V1_1 As NumericUpDown
    Friend WithEvents Text_Dichte_V1_1 As NumericUpDown
    Friend WithEvents Text_Dicke_V1_1 As NumericUpDown
    Friend WithEvents Text_Bezeichnung_V1_1 As TextBox

    ''' <summary>
    ''' Overwrites rows 1 to 25 unconditionally, so any values typed into those rows are lost; no
    ''' other state is read or checked.
    ''' </summary>
    Private Sub Button_Monolitisch_Click(sender As Object, e As EventArgs) Handles Button_Monolitisch.Click
        ' The count matches the rows filled below: five each for lambda 0.07 and 0.08, then three
        ' each for the five higher lambda steps, giving 5+5+3*5 = 25.
        Text_Anzahl_V1.Text = 25
        Text_Bezeichnung_V1_1.Text = "240 mm Porenbeton [0,07 W/(mK)]"
        Text_Dicke_V1_1.Text = 240
        Text_Dichte_V1_1.Text = 250
        ' The Double is converted to text using the current culture, so under a German culture
        ' 0.07 becomes "0,07", matching the comma used in the designation string.
        Text_Lambda_V1_1.Text = 0.07

        Text_Bezeichnung_V1_2.Text = "300 mm Porenbeton [0,07 W/(mK)]"
        Text_Dicke_V1_2.Text = 300
        Text_Dichte_V1_2.Text = 250
        Text_Lambda_V1_2.Text = 0.07

        Text_Bezeichnung_V1_3.Text = "365 mm Porenbeton [0,07 W/(mK)]"
        Text_Dicke_V1_3.Text = 365
        Text_Dichte_V1_3.Text = 250
        Text_Lambda_V1_3.Text = 0.07

        Text_Bezeichnung_V1_4.Text = "425 mm Porenbeton [0,07 W/(mK)]"
        Text_Dicke_V1_4.Text = 425
        Text_Dichte_V1_4.Text = 250
        Text_Lambda_V1_4.Text = 0.07

        Text_Bezeichnung_V1_5.Text = "480 mm Porenbeton [0,07 W/(mK)]"
        Text_Dicke_V1_5.Text = 480
        Text_Dichte_V1_5.Text = 250
        Text_Lambda_V1_5.Text = 0.07

        ' Starts the second group: density rises from 250 to 300 together with lambda. The five
        ' thicknesses 240, 300, 365, 425 and 480 repeat.
        Text_Bezeichnung_V1_6.Text = "240 mm Porenbeton [0,08 W/(mK)]"
        Text_Dicke_V1_6.Text = 240
        Text_Dichte_V1_6.Text = 300
        Text_Lambda_V1_6.Text = 0.08

        Text_Bezeichnung_V1_7.Text = "300 mm Porenbeton [0,08 W/(mK)]"
        Text_Dicke_V1_7.Text = 300
        Text_Dichte_V1_7.Text = 300
        Text_Lambda_V1_7.Text = 0.08

        Text_Bezeichnung_V1_8.Text = "365 mm Porenbeton [0,08 W/(mK)]"
        Text_Dicke_V1_8.Text = 365
        Text_Dichte_V1_8.Text = 300
        Text_Lambda_V1_8.Text = 0.08

        Text_Bezeichnung_V1_9.Text = "425 mm Porenbeton [0,08 W/(mK)]"
        Text_Dicke_V1_9.Text = 425
        Text_Dichte_V1_9.Text = 300
        Text_Lambda_V1_9.Text = 0.08

        Text_Bezeichnung_V1_10.Text = "480 mm Porenbeton [0,08 W/(mK)]"
        Text_Dicke_V1_10.Text = 480
        Text_Dichte_V1_10.Text = 300
        Text_Lambda_V1_10.Text = 0.08

        ' From here on, each lambda group covers only the 240, 300 and 365 thicknesses.
        Text_Bezeichnung_V1_11.Text = "240 mm Porenbeton [0,09 W/(mK)]"
        Text_Dicke_V1_11.Text = 240
        Text_Dichte_V1_11.Text = 350
        Text_Lambda_V1_11.Text = 0.09

        Text_Bezeichnung_V1_12.Text = "300 mm Porenbeton [0,09 W/(mK)]"
        Text_Dicke_V1_12.Text = 300
        Text_Dichte_V1_12.Text = 350
        Text_Lambda_V1_12.Text = 0.09

        Text_Bezeichnung_V1_13.Text = "365 mm Porenbeton [0,09 W/(mK)]"
        Text_Dicke_V1_13.Text = 365
        Text_Dichte_V1_13.Text = 350
        Text_Lambda_V1_13.Text = 0.09

        ' The value 0.1 converts to "0,1" under a German culture, while the designation shows two
        ' decimals as "0,10".
        Text_Bezeichnung_V1_14.Text = "240 mm Porenbeton [0,10 W/(mK)]"
        Text_Dicke_V1_14.Text = 240
        Text_Dichte_V1_14.Text = 400
        Text_Lambda_V1_14.Text = 0.1

        Text_Bezeichnung_V1_15.Text = "300 mm Porenbeton [0,10 W/(mK)]"
        Text_Dicke_V1_15.Text = 300
        Text_Dichte_V1_15.Text = 400
        Text_Lambda_V1_15.Text = 0.1

        Text_Bezeichnung_V1_16.Text = "365 mm Porenbeton [0,10 W/(mK)]"
        Text_Dicke_V1_16.Text = 365
        Text_Dichte_V1_16.Text = 400
        Text_Lambda_V1_16.Text = 0.1

        Text_Bezeichnung_V1_17.Text = "240 mm Porenbeton [0,12 W/(mK)]"
        Text_Dicke_V1_17.Text = 240
        Text_Dichte_V1_17.Text = 450
        Text_Lambda_V1_17.Text = 0.12

        Text_Bezeichnung_V1_18.Text = "300 mm Porenbeton [0,12 W/(mK)]"
        Text_Dicke_V1_18.Text = 300
        Text_Dichte_V1_18.Text = 450
        Text_Lambda_V1_18.Text = 0.12

        Text_Bezeichnung_V1_19.Text = "365 mm Porenbeton [0,12 W/(mK)]"
        Text_Dicke_V1_19.Text = 365
        Text_Dichte_V1_19.Text = 450
        Text_Lambda_V1_19.Text = 0.12

        Text_Bezeichnung_V1_20.Text = "240 mm Porenbeton [0,14 W/(mK)]"
        Text_Dicke_V1_20.Text = 240
        Text_Dichte_V1_20.Text = 500
        Text_Lambda_V1_20.Text = 0.14

        Text_Bezeichnung_V1_21.Text = "300 mm Porenbeton [0,14 W/(mK)]"
        Text_Dicke_V1_21.Text = 300
        Text_Dichte_V1_21.Text = 500
        Text_Lambda_V1_21.Text = 0.14

        Text_Bezeichnung_V1_22.Text = "365 mm Porenbeton [0,14 W/(mK)]"
        Text_Dicke_V1_22.Text = 365
        Text_Dichte_V1_22.Text = 500
        Text_Lambda_V1_22.Text = 0.14

        Text_Bezeichnung_V1_23.Text = "240 mm Porenbeton [0,16 W/(mK)]"
        Text_Dicke_V1_23.Text = 240
        Text_Dichte_V1_23.Text = 550
        Text_Lambda_V1_23.Text = 0.16

        Text_Bezeichnung_V1_24.Text = "300 mm Porenbeton [0,16 W/(mK)]"
        Text_Dicke_V1_24.Text = 300
        Text_Dichte_V1_24.Text = 550
        Text_Lambda_V1_24.Text = 0.16

        ' This is the last row, the 25th set by this handler; the final group pairs density 550
        ' with lambda 0.16.
        Text_Bezeichnung_V1_25.Text = "365 mm Porenbeton [0,16 W/(mK)]"
        Text_Dicke_V1_25.Text = 365
        Text_Dichte_V1_25.Text = 550
        Text_Lambda_V1_25.Text = 0.16

    End Sub

End Class
End Namespace
