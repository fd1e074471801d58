' Shared string helpers for dongle data: parsing a serial string into two halves, turning native
' byte buffers into text or into hex lists, and checking that a string holds only decimal digits.
Imports System.Text

Namespace Start

Public Class SLApiCommon
    ''' <summary>
    ''' Accepts exactly two dash-separated parts of eight characters each; for example,
    ''' "0000ABCD-12345678" gives ulSnHi = &amp;HABCD and ulSnLo = &amp;H12345678. Any other shape
    ''' returns False and leaves both outputs unchanged.
    ''' </summary>
    Public Shared Function GetSerialFromString(ByVal strSerial As String, ByRef ulSnHi As UInt32, ByRef ulSnLo As UInt32) As Boolean
        Dim pv_bResult As Boolean
        Dim pv_sArray() As String
        pv_sArray = Split(strSerial, "-")
        pv_bResult = False
        If UBound(pv_sArray) = 1 AndAlso Len(pv_sArray(0)) = 8 And Len(pv_sArray(1)) = 8 Then
            ulSnHi = Val("&H" & pv_sArray(0))
            ulSnLo = Val("&H" & pv_sArray(1))
            pv_bResult = True
        End If

        GetSerialFromString = pv_bResult
    End Function


    Public Shared Function GetStringOfBytes(byteArrary() As Byte, Length As UInt32) As String
        Dim i As UInt32
        Dim s As String = ""
        Dim c As Byte
        For i = 0 To Length - 1
            c = byteArrary(i)
            s = s + Chr(c)
        Next
        GetStringOfBytes = s
    End Function


    ''' <summary>
    ''' Hex adds no leading zero, so the bytes {5, 171} give "&amp;H5,&amp;HAB".
    ''' </summary>
    Public Shared Function GetHexStringOfBytes(byteArrary() As Byte, Length As UInt32) As String
        Dim i As UInt32
        Dim s As String = ""
        Dim c As Byte
        For i = 0 To Length - 1
            c = byteArrary(i)

            If (i = Length - 1) Then
                s = s + "&H" + Hex(c)
            Else
                s = s + "&H" + Hex(c) + ","
            End If
        Next
        GetHexStringOfBytes = s
    End Function


    Public Shared Function CheckDecimalNumberFormat(ByVal Number As String) As Boolean
        Dim StrVals() As Byte
        Dim i As Int16
        StrVals = Encoding.ASCII.GetBytes(Number)
        For i = 0 To Len(Number) - 1

            ' No byte is both below 48 and above 57, so Xor acts as Or here and any character
            ' outside '0'..'9' fails. An empty string skips the loop and returns True.
            If StrVals(i) < 48 Xor StrVals(i) > 57 Then
                CheckDecimalNumberFormat = False
                Exit Function
            End If

        Next
        CheckDecimalNumberFormat = True
    End Function

End Class
End Namespace
