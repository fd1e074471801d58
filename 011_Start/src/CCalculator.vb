' Evaluates an arithmetic expression string by compiling it as Visual Basic at run time. Calc
' screens the text with IstRechenausdruck, wraps it in a generated class whose function returns
' the expression, compiles that in memory and calls it through reflection. The shared fields keep
' the assembly, type, method and instance from the last successful compile. Failures, including
' compile errors, yield 0.0.
Imports System.CodeDom.Compiler
Imports System.Reflection
Imports System.Text.RegularExpressions

Namespace Start
Public Class CCalculator

    Private Shared ass As System.Reflection.Assembly
    Private Shared aClass As Type
    Private Shared aMethod As MethodInfo
    Private Shared obj As Object

    Public Sub New()
    End Sub

    Public Shared Function Calc(ByVal expr As String) As Double
        Try

            My.Application.ChangeUICulture("de-DE")

            ' Empty input returns 0.0 without compiling anything.
            If expr.Length = 0 Then Return 0.0

            ' Text with any identifier outside the whitelist is rejected before code is generated.
            If Not IstRechenausdruck(expr) Then Return 0.0

            ' Imports System.Math lets the expression call Sqrt or Pi unqualified, and the
            ' expression becomes the Return value, so "2 * Pi" compiles as Return 2 * Pi.
            Const CLASS_START As String = _
                "Imports System.Math" & _
                vbCrLf & "Public Class Calculate" & _
                vbCrLf & "Public Function Calc() As Double" & _
                vbCrLf & "Return "

            Const CLASS_END As String = _
                vbCrLf & "End Function" & _
                vbCrLf & "End Class" & vbCrLf

            Dim codeProvider As New Microsoft.VisualBasic.VBCodeProvider()
            Dim params As New CompilerParameters(Nothing, String.Empty, _
                                                    False)
            params.GenerateExecutable = False           ' no
            params.GenerateInMemory = True              ' Assembly in memory

            Dim res As CompilerResults = _
                    codeProvider.CompileAssemblyFromSource( _
                params, CLASS_START & expr & CLASS_END)
            If res.Errors.Count > 0 Then
                Dim errorMsg As String = String.Empty
                For Each er As CompilerError In res.Errors
                    errorMsg &= er.ToString() & vbCrLf
                Next
                ass = Nothing
                expr = String.Empty
                ' The Catch below catches this too, so callers get 0.0 rather than the compiler
                ' messages.
                Throw New ApplicationException(errorMsg)
            Else
                ass = res.CompiledAssembly
                aClass = ass.GetType("Calculate")
                aMethod = aClass.GetMethod("Calc")
                obj = Activator.CreateInstance(aClass)
                Return Convert.ToDouble(aMethod.Invoke(obj, Nothing))
            End If
        Catch
            Return 0.0
        End Try
    End Function

    Private Shared Function IstRechenausdruck(ByVal expr As String) As Boolean
        Dim erlaubt As New System.Collections.Generic.HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            "Mod", "Not", "And", "Or", "Xor", "AndAlso", "OrElse", "True", "False"}
        For Each m As MemberInfo In GetType(Math).GetMembers(BindingFlags.Public Or BindingFlags.Static)
            erlaubt.Add(m.Name)
        Next
        ' Matches identifiers and dotted chains not preceded by a word character, so the e in 1e5
        ' is skipped. A leading "System.Math." (12 characters) or "Math." (5) is stripped, so
        ' "Math.Sqrt(16)" is checked as Sqrt.
        For Each t As Match In Regex.Matches(expr, "(?<!\w)[^\W\d]\w*(?:\s*\.\s*[^\W\d]\w*)*")
            Dim name As String = Regex.Replace(t.Value, "\s", "")
            If name.StartsWith("System.Math.", StringComparison.OrdinalIgnoreCase) Then
                name = name.Substring(12)
            ElseIf name.StartsWith("Math.", StringComparison.OrdinalIgnoreCase) Then
                name = name.Substring(5)
            End If
            If Not erlaubt.Contains(name) Then Return False
        Next
        Return True
    End Function

End Class
End Namespace
