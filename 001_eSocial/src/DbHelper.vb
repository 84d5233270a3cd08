' Builds SQL text fragments for a Jet database: date and year-month literals, quoted strings,
' ALike patterns and an OLE DB connection string. Each function returns text to be joined into a
' query, not a parameter, so the quoting happens here.
Imports System.Text

Module DbHelper

    Private Const mcApost As String = "'"
    Private Const mcApostDup As String = "''"
    Private Const mcCerca As String = "#"
    Private Const mcBarra As String = "/"

    ''' <summary>
    ''' Jet date literals are written month/day/year between # signs, so 5 March 2024 becomes
    ''' #3/5/2024# whatever the machine's locale.
    ''' </summary>
    Public Function DateToDBString(ByVal InputDate As Date) As String
        Return mcCerca & Month(InputDate) & mcBarra & DateAndTime.Day(InputDate) & mcBarra & Year(InputDate) & mcCerca
    End Function

    ''' <summary>
    ''' Same literal as DateToDBString, with the time added inside the # signs.
    ''' </summary>
    Public Function DateTimeToDBString(ByVal InputDate As Date) As String
        Return mcCerca & Month(InputDate) & mcBarra & DateAndTime.Day(InputDate) & mcBarra & Year(InputDate) & " " & Vb6Format(InputDate, "hh:nn:ss") & mcCerca
    End Function

    Public Function BooleanToDbString(ByVal inputValue As Boolean) As String
        Return CStr(inputValue)
    End Function

    ''' <summary>
    ''' Compares the field's year-month text with a number such as 202401, producing Format(Campo,
    ''' 'yyyyMM') = '202401'. The number is quoted, so the comparison is textual.
    ''' </summary>
    Public Function AnoMesToDbString(ByVal nomeCampo As String, ByVal valorComparacao As Integer, ByVal Optional operadorComparacao As String = "=") As String
        Return String.Format("Format({0}, 'yyyyMM') {1} '{2}'", nomeCampo, operadorComparacao, valorComparacao)
    End Function

    ''' <summary>
    ''' Doubles each apostrophe and wraps the result in apostrophes, so it's becomes 'it''s'.
    ''' </summary>
    Public Function FormatDBString(ByVal inputString As String) As String
        If InStr(1, inputString, mcApost) Then
            Return mcApost & Replace(inputString, mcApost, mcApostDup) & mcApost
        Else
            Return mcApost & inputString & mcApost
        End If
    End Function

    Public Enum LikeDbStringPos
        Anywhere
        AtBeginning
        AtEnd
    End Enum

    ''' <summary>
    ''' Jet's ALike uses % as its wildcard, so AtBeginning with abc yields ALike 'abc%'.
    ''' </summary>
    Public Function LikeDbString(ByVal inputString As String, ByVal position As LikeDbStringPos) As String
        Dim tempString As String = Nothing

        Select Case position
            Case LikeDbStringPos.Anywhere
                tempString = String.Format("%{0}%", inputString)
            Case LikeDbStringPos.AtBeginning
                tempString = String.Format("{0}%", inputString)
            Case LikeDbStringPos.AtEnd
                tempString = String.Format("%{0}", inputString)
        End Select

        Return String.Format("ALike {0}", FormatDBString(tempString))
    End Function

    Public Function JetConnStr(ByVal dbPath As String, Optional ByVal exclusive As Boolean = False, Optional ByVal [readOnly] As Boolean = False) As String
        Dim connStrBuilder As New StringBuilder
        connStrBuilder.Append(String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0};OLE DB Services = -2;", dbPath))

        If exclusive Then
            connStrBuilder.Append("Mode=Share Exclusive;")
        End If
        If [readOnly] Then
            connStrBuilder.Append("Mode=Read;")
        End If

        Return connStrBuilder.ToString
    End Function

End Module
