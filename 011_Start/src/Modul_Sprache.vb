' Picks the text for the current print language out of a string whose language variants are
' separated by "|". MySprache peels segments off from the right and maps the My.Settings.Sprache
' value to one of them. MySpracheXML passes its input through unchanged.
Namespace Start
    Module Modul_Sprache

        Public Function MySpracheXML(ByVal MyString As String) As String

            MySpracheXML = MyString

            Exit Function

        End Function

        ''' <summary>
        ''' ausgewählte Druck-Sprache ermitteln
        ''' </summary>
        Public Function MySprache(ByVal MyString As String) As String

            Dim MyRunString As String = MyString
            Dim MyPosi As Single
            Dim M1 As String
            Dim M2 As String
            Dim M3 As String
            Dim M4 As String
            Dim D5 As String
            Dim D6 As String
            Dim D7 As String
            Dim D8 As String
            Dim D9 As String
            Dim D10 As String
            Dim D11 As String
            Dim D12 As String
            Dim MyOutP As String

            ' The segment after the last "|" is dropped and never returned; without any "|" the
            ' whole string is kept.
            MyPosi = InStrRev(MyRunString, "|")
            If MyPosi <> 0 Then
                M1 = Left(MyRunString, MyPosi - 1)
            Else
                M1 = MyRunString
            End If

            ' Each block takes the last segment of the remaining text as the next variant and
            ' strips it off, so D5 ends up as the eighth variant and D12 as the first. Once no "|"
            ' is left, Mid from position 1 yields the whole rest, so all later variants repeat it;
            ' an input with no "|" returns itself for every setting.
            MyPosi = InStrRev(M1, "|")
            M2 = Mid(M1, MyPosi + 1)
            D5 = M2
            MyPosi = InStrRev(M1, "|")
            If MyPosi <> 0 Then
                M2 = Left(M1, MyPosi - 1)
            Else
                M2 = M1
            End If

            MyPosi = InStrRev(M2, "|")
            M3 = Mid(M2, MyPosi + 1)
            D6 = M3
            MyPosi = InStrRev(M2, "|")
            If MyPosi <> 0 Then
                M3 = Left(M2, MyPosi - 1)
            Else
                M3 = M2
            End If

            MyPosi = InStrRev(M3, "|")
            M4 = Mid(M3, MyPosi + 1)
            D7 = M4
            If MyPosi <> 0 Then
                M4 = Left(M3, MyPosi - 1)
            Else
                M4 = M3
            End If

            MyPosi = InStrRev(M4, "|")
            Dim M9 As String = Mid(M4, MyPosi + 1)
            D8 = M9
            If MyPosi <> 0 Then
                M9 = Left(M4, MyPosi - 1)
            Else
                M9 = M4
            End If

            MyPosi = InStrRev(M9, "|")
            Dim M8 As String = Mid(M9, MyPosi + 1)
            D9 = M8
            If MyPosi <> 0 Then
                M8 = Left(M9, MyPosi - 1)
            Else
                M8 = M9
            End If

            MyPosi = InStrRev(M8, "|")
            Dim M7 As String = Mid(M8, MyPosi + 1)
            D10 = M7
            If MyPosi <> 0 Then
                M7 = Left(M8, MyPosi - 1)
            Else
                M7 = M8
            End If

            MyPosi = InStrRev(M7, "|")
            Dim M6 As String = Mid(M7, MyPosi + 1)
            D11 = M6
            If MyPosi <> 0 Then
                M6 = Left(M7, MyPosi - 1)
            Else
                M6 = M7
            End If

            ' Only the last segment of M6 is used, so anything in front of the eighth kept segment
            ' from the right is ignored.
            MyPosi = InStrRev(M6, "|")
            Dim M5 As String = Mid(M6, MyPosi + 1)
            D12 = M5

            ' For example, "a|b|c|d|e|f|g|h|x" gives "a" for setting 1 and "h" for 8, while
            ' "a|b|c" gives "b" for 8 and "a" for 1 to 7. Settings outside 1 to 8 fall back to the
            ' first variant, the same as 1.
            Select Case My.Settings.Sprache
                Case 1
                    MyOutP = D12
                Case 2
                    MyOutP = D11
                Case 3
                    MyOutP = D10
                Case 4
                    MyOutP = D9
                Case 5
                    MyOutP = D8
                Case 6
                    MyOutP = D7
                Case 7
                    MyOutP = D6
                Case 8
                    MyOutP = D5
                Case Else
                    MyOutP = D12
            End Select

            Return MyOutP

        End Function

    End Module
End Namespace
