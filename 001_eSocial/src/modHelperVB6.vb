Imports System.Text

''' <summary>
''' VB6's Format for the formats this program passes.
''' </summary>
Friend Module modHelperVB6
    ''' <summary>
    ''' String masks: "@" takes one character, filled from the right, or from the left when the
    ''' mask starts with "!"; a missing character is a space; "\x" is the literal x. Dates: "hh",
    ''' "nn" and "ss" are 24-hour hours, minutes and seconds. Numbers and numeric text: digit
    ''' formats such as "000000". Other text comes back unchanged.
    ''' </summary>
    Public Function Vb6Format(valor As Object, formato As String) As String
        If formato.Contains("@") Then
            Dim doInicio As Boolean = formato.StartsWith("!")
            Dim n As Integer = formato.Count(Function(c) c = "@"c)
            Dim texto As String = CStr(valor)
            texto = If(doInicio, texto.PadRight(n), texto.PadLeft(n))
            Dim r As New StringBuilder(If(doInicio, "", texto.Substring(0, texto.Length - n)))
            Dim k As Integer = If(doInicio, 0, texto.Length - n)
            Dim i As Integer = If(doInicio, 1, 0)
            Do While i < formato.Length
                If formato(i) = "\"c Then
                    i += 1
                    r.Append(formato(i))
                ElseIf formato(i) = "@"c Then
                    r.Append(texto(k))
                    k += 1
                Else
                    r.Append(formato(i))
                End If
                i += 1
            Loop
            Return r.ToString()
        End If
        If TypeOf valor Is Date Then Return CDate(valor).ToString(formato.Replace("hh", "HH").Replace("nn", "mm"))
        If IsNumeric(valor) Then Return Format(CDec(valor), formato)
        Return CStr(valor)
    End Function
End Module

''' <summary>
''' The upgraded forms keep each VB6 control array as single controls named prefix &amp; index.
''' </summary>
Friend Module HelperVB6WinForms
    ''' <summary>
    ''' The controls of type T under parent (at any depth) whose names start with prefix, ordered by
    ''' the index after it, so item N is the control named prefix &amp; N.
    ''' </summary>
    Public Function GetControlArray(Of T As Control)(parent As Control, prefix As String) As List(Of T)
        Dim lista As New List(Of T)
        For Each c As Control In parent.Controls
            If TypeOf c Is T AndAlso c.Name.StartsWith(prefix) Then lista.Add(DirectCast(c, T))
            lista.AddRange(GetControlArray(Of T)(c, prefix))
        Next
        Return lista.OrderBy(Function(c) CInt(c.Name.Substring(prefix.Length))).ToList()
    End Function
End Module
