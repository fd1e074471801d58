Imports System.Runtime.InteropServices
Imports System.Threading

' Mono's Windows Forms open the X display once, in a type initializer: a refused first connection (seen once
' when many test hosts started at the same time under one Xvfb) failed every form test of the assembly. Each
' test class waits until the display takes a connection before Windows Forms opens it.
Module Anzeige
    <DllImport("libX11.so.6")>
    Private Function XOpenDisplay(ByVal Name As IntPtr) As IntPtr
    End Function

    <DllImport("libX11.so.6")>
    Private Function XCloseDisplay(ByVal Anzeige As IntPtr) As Integer
    End Function

    Sub Warten()
        Try
            For Versuch As Integer = 1 To 40
                Dim Verbindung As IntPtr = XOpenDisplay(IntPtr.Zero)
                If Verbindung <> IntPtr.Zero Then
                    XCloseDisplay(Verbindung)
                    Return
                End If
                Thread.Sleep(250)
            Next
        Catch ex As DllNotFoundException
        End Try
    End Sub
End Module
