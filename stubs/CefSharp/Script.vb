' Stand-in for CefSharp (a renderer that runs only on Windows), written from the program's callers.
' The little of JavaScript's syntax that the stand-in reads: splitting a script into statements,
' literal arguments ('...' and "..." strings with backslash escapes, numbers, true, false, null,
' undefined), turning those values into strings, truth values and .NET parameter types, taking
' function declarations out of a script, and putting arguments in place of a body's parameters.
Namespace CefSharp

    Friend NotInheritable Class Js
        Private Shared ReadOnly NumberPattern As New Regex("\G-?(?:\d+\.?\d*|\.\d+)(?:[eE][+-]?\d+)?")
        Private Shared ReadOnly WordPattern As New Regex("\G[A-Za-z_$][\w$]*")
        Private Shared ReadOnly FunctionPattern As New Regex("\bfunction\s+([A-Za-z_$][\w$]*)\s*\(([^)]*)\)\s*\{")

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Splits at each ; (or separator) that is outside strings, brackets and braces. Each
        ''' statement comes trimmed, with the line it starts on (from 1).
        ''' </summary>
        Public Shared Function SplitStatements(script As String, Optional separator As Char = ";"c) As List(Of Tuple(Of String, Integer))
            Dim result As New List(Of Tuple(Of String, Integer))
            Dim depth As Integer = 0
            Dim quote As Char = ChrW(0)
            Dim start As Integer = 0
            For i As Integer = 0 To script.Length
                If i = script.Length OrElse (quote = ChrW(0) AndAlso depth <= 0 AndAlso script(i) = separator) Then
                    Dim text As String = script.Substring(start, i - start)
                    If text.Trim() <> "" Then
                        Dim first As Integer = start + text.Length - text.TrimStart().Length
                        Dim line As Integer = script.Take(first).Count(Function(c) c = ChrW(10)) + 1
                        result.Add(Tuple.Create(text.Trim(), line))
                    End If
                    start = i + 1
                ElseIf IsCode(script, i, quote) Then
                    Select Case script(i)
                        Case "("c, "{"c, "["c
                            depth += 1
                        Case ")"c, "}"c, "]"c
                            depth -= 1
                    End Select
                End If
            Next
            Return result
        End Function

        ''' <summary>
        ''' Whether the character at i is code: outside strings, and no quote. quote carries the quote
        ''' of the string the scan is in (ChrW(0) outside one) from one character to the next; a
        ''' backslash in a string also steps i past the character it escapes.
        ''' </summary>
        Private Shared Function IsCode(s As String, ByRef i As Integer, ByRef quote As Char) As Boolean
            If quote <> ChrW(0) Then
                If s(i) = "\"c Then
                    i += 1
                ElseIf s(i) = quote Then
                    quote = ChrW(0)
                End If
                Return False
            End If
            If s(i) = "'"c OrElse s(i) = """"c OrElse s(i) = "`"c Then
                quote = s(i)
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Takes each function name(parameters) { body } out of script into functions, as its
        ''' parameter names and body, and answers the rest, with the lines the declarations took
        ''' left blank so that each statement keeps its line.
        ''' </summary>
        Public Shared Function TakeFunctions(script As String, functions As Dictionary(Of String, Tuple(Of String(), String))) As String
            Dim m As Match = FunctionPattern.Match(script)
            Do While m.Success
                Dim open As Integer = m.Index + m.Length - 1
                Dim close As Integer = ClosingBrace(script, open)
                Dim parameters As String() = m.Groups(2).Value.Split(","c).Select(Function(p) p.Trim()).Where(Function(p) p <> "").ToArray()
                functions(m.Groups(1).Value) = Tuple.Create(parameters, script.Substring(open + 1, close - open - 1))
                Dim lines As Integer = script.Substring(m.Index, close - m.Index).Count(Function(c) c = ChrW(10))
                script = script.Substring(0, m.Index) & New String(ChrW(10), lines) & script.Substring(Math.Min(close + 1, script.Length))
                m = FunctionPattern.Match(script, m.Index)
            Loop
            Return script
        End Function

        ''' <summary>The } that closes the { at open, outside strings; the end when none does.</summary>
        Private Shared Function ClosingBrace(s As String, open As Integer) As Integer
            Dim depth As Integer = 0
            Dim quote As Char = ChrW(0)
            For i As Integer = open To s.Length - 1
                If IsCode(s, i, quote) Then
                    Select Case s(i)
                        Case "{"c
                            depth += 1
                        Case "}"c
                            depth -= 1
                            If depth = 0 Then Return i
                    End Select
                End If
            Next
            Return s.Length
        End Function

        ''' <summary>
        ''' The body with each parameter (outside strings, and not after a dot) replaced by the
        ''' literal of its argument; one with no argument becomes null.
        ''' </summary>
        Public Shared Function Substitute(body As String, parameters As String(), args As List(Of Object)) As String
            Dim sb As New StringBuilder
            Dim quote As Char = ChrW(0)
            Dim i As Integer = 0
            Do While i < body.Length
                Dim start As Integer = i
                Dim m As Match = If(IsCode(body, i, quote), WordPattern.Match(body, i), Match.Empty)
                If m.Success Then
                    Dim k As Integer = Array.IndexOf(parameters, m.Value)
                    If k >= 0 AndAlso (i = 0 OrElse body(i - 1) <> "."c) Then
                        sb.Append(ToJsLiteral(If(k < args.Count, args(k), Nothing)))
                    Else
                        sb.Append(m.Value)
                    End If
                    i += m.Length
                    Continue Do
                End If
                sb.Append(body, start, Math.Min(i + 1, body.Length) - start)
                i += 1
            Loop
            Return sb.ToString()
        End Function

        ''' <summary>A value as a literal that ParseArgs reads back to it.</summary>
        Public Shared Function ToJsLiteral(value As Object) As String
            If TypeOf value IsNot String Then Return ToJsString(value)
            Return """" & CStr(value).Replace("\", "\\").Replace("""", "\""").Replace(ChrW(10), "\n").Replace(ChrW(13), "\r") & """"
        End Function

        ''' <summary>
        ''' Reads a comma-separated list of literals; False when anything else is there.
        ''' </summary>
        Public Shared Function ParseArgs(text As String, ByRef args As List(Of Object)) As Boolean
            args = New List(Of Object)
            Dim i As Integer = 0
            SkipSpace(text, i)
            If i >= text.Length Then Return True
            Do
                Dim value As Object = Nothing
                If Not ParseLiteral(text, i, value) Then Return False
                args.Add(value)
                SkipSpace(text, i)
                If i >= text.Length Then Return True
                If text(i) <> ","c Then Return False
                i += 1
                SkipSpace(text, i)
            Loop
        End Function

        Private Shared Sub SkipSpace(text As String, ByRef i As Integer)
            Do While i < text.Length AndAlso Char.IsWhiteSpace(text(i))
                i += 1
            Loop
        End Sub

        Private Shared Function ParseLiteral(s As String, ByRef i As Integer, ByRef value As Object) As Boolean
            Dim q As Char = s(i)
            If q = "'"c OrElse q = """"c Then
                Dim sb As New StringBuilder
                i += 1
                Do While i < s.Length AndAlso s(i) <> q
                    If s(i) = "\"c AndAlso i + 1 < s.Length Then
                        i += 1
                        Select Case s(i)
                            Case "n"c : sb.Append(ChrW(10))
                            Case "r"c : sb.Append(ChrW(13))
                            Case "t"c : sb.Append(ChrW(9))
                            Case "u"c
                                If i + 4 >= s.Length Then Return False
                                sb.Append(ChrW(Convert.ToInt32(s.Substring(i + 1, 4), 16)))
                                i += 4
                            Case Else : sb.Append(s(i))
                        End Select
                    Else
                        sb.Append(s(i))
                    End If
                    i += 1
                Loop
                If i >= s.Length Then Return False
                i += 1
                value = sb.ToString()
                Return True
            End If
            Dim m As Match = NumberPattern.Match(s, i)
            If m.Success Then
                value = Double.Parse(m.Value, CultureInfo.InvariantCulture)
                i += m.Length
                Return True
            End If
            m = WordPattern.Match(s, i)
            If Not m.Success Then Return False
            Select Case m.Value
                Case "true" : value = True
                Case "false" : value = False
                Case "null", "undefined" : value = Nothing
                Case Else : Return False
            End Select
            i += m.Length
            Return True
        End Function

        Public Shared Function ToJsString(value As Object) As String
            If value Is Nothing Then Return "null"
            If TypeOf value Is Boolean Then Return If(CBool(value), "true", "false")
            If TypeOf value Is Double Then
                Dim d As Double = CDbl(value)
                If d = Math.Floor(d) AndAlso Math.Abs(d) < 1.0E+15 Then Return CLng(d).ToString(CultureInfo.InvariantCulture)
                Return d.ToString("R", CultureInfo.InvariantCulture)
            End If
            Return Convert.ToString(value, CultureInfo.InvariantCulture)
        End Function

        Public Shared Function Truthy(value As Object) As Boolean
            If value Is Nothing Then Return False
            If TypeOf value Is Boolean Then Return CBool(value)
            If TypeOf value Is Double Then Return CDbl(value) <> 0 AndAlso Not Double.IsNaN(CDbl(value))
            Return ToJsString(value) <> ""
        End Function

        ''' <summary>
        ''' Converts a literal to a parameter's type; null becomes the type's default.
        ''' </summary>
        Public Shared Function ConvertTo(value As Object, type As Type) As Object
            If type.IsByRef Then type = type.GetElementType()
            If value Is Nothing Then Return If(type.IsValueType, Activator.CreateInstance(type), Nothing)
            If type Is GetType(String) Then Return ToJsString(value)
            If type.IsInstanceOfType(value) Then Return value
            If type.IsEnum Then Return [Enum].ToObject(type, Convert.ToInt64(value, CultureInfo.InvariantCulture))
            Return Convert.ChangeType(value, type, CultureInfo.InvariantCulture)
        End Function
    End Class

End Namespace
