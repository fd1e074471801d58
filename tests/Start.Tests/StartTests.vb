Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

' The program's modules and settings are Friend: they are reached by name.
<Collection("Start")>
Public Class StartTests

    Shared Sub New()
        Anzeige.Warten()
    End Sub

    Private Shared ReadOnly App As Assembly = GetType(Start.Form_Zentrale).Assembly

    Private Shared Function Modul(Name As String) As Type
        Return App.GetType("Start." & Name, True)
    End Function

    Private Shared Sub Sprache_setzen(Wert As Integer)
        Dim Settings = App.GetType("My.MySettings", True).GetProperty("Default", BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(Nothing)
        Settings.GetType().GetProperty("Sprache").SetValue(Settings, Wert)
    End Sub

    <Fact>
    Public Sub MySprache_nimmt_den_Teil_der_eingestellten_Sprache()
        Dim MySprache = Modul("Modul_Sprache").GetMethod("MySprache")
        Dim Text As String = "Deutsch|English|Polski|4|5|6|7|8|"
        Sprache_setzen(2)
        Assert.Equal("English", MySprache.Invoke(Nothing, {Text}))
        Sprache_setzen(3)
        Assert.Equal("Polski", MySprache.Invoke(Nothing, {Text}))
        Sprache_setzen(1)
        Assert.Equal("Deutsch", MySprache.Invoke(Nothing, {Text}))
        ' A text without separators is the same in every language.
        Assert.Equal("Meldung", MySprache.Invoke(Nothing, {"Meldung"}))
    End Sub

    <Fact>
    Public Sub Lizenzpruefung_ohne_Lizenz_endet_im_Demomodus()
        ' The program's data folder (with its INI) in a folder of its own; the INI holds a listed trial key: a
        ' setting must not pass the check.
        Dim Ordner As String = Path.Combine(Path.GetTempPath(), "Start.Tests-" & Guid.NewGuid().ToString("N"))
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Ordner)
        Directory.CreateDirectory(Path.Combine(Ordner, "Start"))
        Dim INI As String = Path.Combine(Ordner, "Start", "Start.ini")
        File.WriteAllText(INI, "[Daten]" & vbCrLf & "Testlizenz=473A0637-74EC-4852-9999-7F10EC39C69B" & vbCrLf)
        Modul("Modul_Start").GetMethod("Version_setzen").Invoke(Nothing, Nothing)
        Dim VersionFeld = Modul("Modul_Variablen").GetField("VB_Version")

        ' The refused check reports its error in a message box: close it as soon as it shows.
        Dim Uhr As New Timer() With {.Interval = 200}
        AddHandler Uhr.Tick, Sub()
                                 For Each F As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                     If Not TypeOf F Is Start.Form_Zentrale Then F.Close()
                                 Next
                             End Sub
        Uhr.Start()
        Using Zentrale As New Start.Form_Zentrale()
            Zentrale.Registrierung_Pruefen_2022()
        End Using
        Uhr.Stop()

        Dim Ergebnis As Object = VersionFeld.GetValue(Nothing)
        Assert.True(CBool(Ergebnis.GetType().GetField("Demo").GetValue(Ergebnis)))
        Assert.Contains("Lizenzname=Demoversion", File.ReadAllLines(INI))
        Directory.Delete(Ordner, True)
    End Sub

End Class
