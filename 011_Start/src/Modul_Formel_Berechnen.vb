' Evaluates formula text with the C1 calculation engine and returns the result as a Single.
' Formel_Berechnen wraps Formel_Berechnen_C1. The inner function shows its own messages for
' invalid formulas and for division by zero. Any exception it raises is rethrown, and the wrapper
' shows it in a message box and returns 0.
Imports C1.CalcEngine

Namespace Start
    Module Modul_Formel_Berechnen

        Public Function Formel_Berechnen(ByVal Formel As String) As Single

            Try

                Formel_Berechnen = Formel_Berechnen_C1(Formel)
                Exit Function

            Catch ex As Exception
                Formel_Berechnen = 0
                MessageBox.Show(ex.Message)
            End Try

        End Function

        Public Function Formel_Berechnen_C1(ByVal Formel As String) As Single

            Try

                Dim ce As New C1CalcEngine

                ' Decimal marks are adapted to the engine's culture, so under "." the text "1,5*2"
                ' becomes "1.5*2"; every comma or dot in the formula is swapped, not only decimal
                ' marks.
                Dim Komma As String = ce.CultureInfo.NumberFormat.NumberDecimalSeparator
                Select Case Komma
                    Case "."
                        Formel = Replace(Formel, ",", ".")
                    Case ","
                        Formel = Replace(Formel, ".", ",")
                End Select

                ce.Expression = Formel
                If ce.IsValid = True Then
                    ' Evaluate runs twice here, and a result that cannot convert to Single throws
                    ' to the caller.
                    If IsNumeric(CSng(ce.Evaluate)) Then
                        Dim D As Single = ce.Evaluate
                        ' An infinite or undefined result counts as division by zero; it is
                        ' reported and yields 0.
                        If Not Single.IsInfinity(D) AndAlso Not Single.IsNaN(D) Then
                            Return D
                        Else
                            MsgBox("Ihre Formel enthält eine 'Division durch Null'! [ " & Formel & " ]")
                            Return 0.0
                        End If
                    Else
                        Return 0.0
                    End If
                Else
                    ' No value is assigned on this path, so the function returns the Single
                    ' default of 0.
                    MsgBox("Ihre Formel ist fehlerhaft! [ " & Formel & " ]")
                End If

            Catch ex As Exception
                ' Errors here are passed on to the caller.
                Throw
            End Try

        End Function

    End Module
End Namespace
