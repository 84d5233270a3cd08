' Date and time helpers that convert between Date values, yyyyMM integers, typed-in date strings
' and h:mm time text, and that split or rebuild date-time values. Typed dates go through
' ValidateDate, which normalises separators and inserts missing slashes before checking the date,
' the bounds and the format. StringToDate, ChangeDate and ConfereDatasPeriodo build on
' ValidateDate, and ValidateDate itself uses MonthYearToDate for month/year input. Time text goes
' through StrTimeToMinutes and MinutesToStrTime, and the decimal-hour variants wrap those two.
' Several conversions return gcdtmZero as their "no date" result, and TemData treats that value as
' empty.
Imports System.Globalization
Module DataHora
    Private Const mcstrNomeModulo As String = "DataHora"
    Private Const LOCALE_SYSTEM_DEFAULT As Integer = &H800
    Private Const LOCALE_USER_DEFAULT As Integer = &H400
    Private Const LOCALE_NEUTRAL As Integer = 0
    Private Const LOCALE_SYEARMONTH As Integer = &H1006
    Private Const LOCALE_IDATE As Integer = &H21
    Private Const LOCALE_SDATE As Integer = &H1D
    Private Const LOCALE_SSHORTDATE As Integer = &H1F

    Private Declare Ansi Function GetLocaleInfo Lib "kernel32" Alias "GetLocaleInfoA" (ByVal Locale As Integer, ByVal LCType As Integer, ByRef lpLCData As String, ByVal cchData As Integer) As Integer

    'rotinas de tempo
    Public Const gcstrFmtData As String = "dd/MM/yyyy"
    Public Const gcMonthYearFmt As String = "MM/yyyy"
    ''' <summary>
    ''' Zero point of the OLE Automation date scale, since its ToOADate is 0. Converters here return
    ''' it when they cannot produce a date, and DateTimeSerial uses it to tell negative OA dates
    ''' from positive ones.
    ''' </summary>
    Public Const gcdtmZero As Date = #12/30/1899#
    Public Const gcDataMin As Date = #1/1/0100#
    Public Const gcDataMax As Date = #12/31/9999#

    ''' <summary>
    ''' Formatting as yyyyMM and parsing the text back gives year*100+month, so month 3 of year 2024
    ''' becomes 202403.
    ''' </summary>
    Public Function AnoMes(ByVal InputDate As Date) As Integer
        Return CInt(Format$(InputDate, "yyyyMM"))
    End Function

    Public Function AnoMesToDate(ByVal InputAnoMes As Integer) As Date
        On Error GoTo AND_Error
        Dim strAnoMes As String

        strAnoMes = CStr(InputAnoMes)

        ' Only six-digit values are accepted. Five-digit and negative values fall through to the
        ' handler and return gcdtmZero, as does any error raised by DateSerial.
        If Len(strAnoMes) <> 6 Then
            GoTo AND_Error
        End If

        ' The month comes from the last two digits and DateSerial rolls any excess into later
        ' years, so 202413 becomes day 1 of month 1 of 2025.
        Return DateSerial(Val(Left(strAnoMes, 4)), Val(Right(strAnoMes, 2)), 1)

AND_Error:
        Return gcdtmZero
    End Function

    ''' <summary>
    ''' Steps a typed date by one day, or by one month in month/year mode, when the key code is 43
    ''' ('+') or 45 ('-'). Any other key leaves KeyAscii unchanged and returns Nothing. The result
    ''' is Nothing whenever the input is empty, invalid or would step outside MinDate/MaxDate.
    ''' InputDate itself is never rewritten.
    ''' </summary>
    Public Function ChangeDate(ByRef InputDate As String, ByRef KeyAscii As Short, Optional ByVal MonthYearFormat As Boolean = False, Optional ByVal MinDate As Object = Nothing, Optional ByVal MaxDate As Object = Nothing) As String
        '-----------------------------------------------------------------
        ' Descrição   : Retorna uma variável de acordo com a seguinte regra
        'InputDate = é a primeira pista
        ' Parametros  : (In/Out) variável de entrada e retorno
        '               (In/Out) passar em VBNullString para indicar ESC
        ' Retorno     : Variável string
        '-----------------------------------------------------------------
        Dim lngDateResult As String
        Dim iNDays As Short

        Select Case KeyAscii
            Case 43                             'cursor up or +
                iNDays = 1
            Case 45                             'cursor dow  or -
                iNDays = -1
            Case Else
                GoTo Change_Exit
        End Select

        ' KeyAscii is cleared by reference before any validation runs, so the caller sees a
        ' cleared key even when the date cannot be changed.
        KeyAscii = 0

        If Len(InputDate) = 0 Then
            Exit Function
        End If

        ' Validating first means shorthand input, such as digits without separators, is expanded
        ' and range-checked before the step is applied.
        lngDateResult = ValidateDate(InputDate, MonthYearFormat, MinDate, MaxDate)

        If Len(lngDateResult) = 0 Then
            GoTo Change_Exit
        End If

        If MonthYearFormat Then
            lngDateResult = DateAdd(DateInterval.Month, iNDays, CDate(lngDateResult))
        Else
            lngDateResult = DateAdd(DateInterval.Day, iNDays, CDate(lngDateResult))
        End If

        ' The stepped value is checked against the bounds again, and a step past either bound
        ' yields Nothing rather than being clamped.
        If Not IsNothing(MinDate) Then
            If CDate(lngDateResult) < CDate(MinDate) Then
                GoTo Change_Exit
            End If
        End If

        If Not IsNothing(MaxDate) Then
            If CDate(lngDateResult) > CDate(MaxDate) Then
                GoTo Change_Exit
            End If
        End If

        ' The output uses the same two formats as ValidateDate: MM/yyyy, or the culture's short
        ' date.
        If MonthYearFormat Then
            ChangeDate = Format(CDate(lngDateResult), gcMonthYearFmt)
        Else
            ChangeDate = FormatDateTime(lngDateResult, DateFormat.ShortDate)
        End If

        Exit Function

Change_Exit:
        Exit Function
    End Function

    ''' <summary>
    ''' Values that TemData counts as empty become an empty string. Under .NET custom format rules,
    ''' the '/' in both patterns is written as the current culture's date separator.
    ''' </summary>
    Public Function DateToString(ByVal InputDate As Date, Optional ByVal MonthYearFormat As Boolean = False) As String
        If Not TemData(InputDate) Then
            Return String.Empty
        Else
            If MonthYearFormat Then
                Return InputDate.ToString(gcMonthYearFmt)
            Else
                Return InputDate.ToString(gcstrFmtData)
            End If
        End If
    End Function

    Public Function DaysInMonth(ByVal InputDate As Date) As Short
        '-----------------------------------------------------------------
        ' Descrição   : Retorna número de dias do mês de uma data
        ' Parametros  : Data
        ' Retorno     : Número máximo de dias para o mês
        '-----------------------------------------------------------------
        Dim intAno As Short

        Select Case Month(InputDate)
            Case 1, 3, 5, 7, 8, 10, 12
                Return 31
            Case 4, 6, 9, 11
                Return 30
            Case Else                           'Month(inputDate) = 2
                intAno = Year(InputDate)

                ' And binds tighter than Or, so this is the Gregorian leap rule. The year 1900
                ' gives 28, while 2000 and 2024 give 29.
                If intAno Mod 4 = 0 And intAno Mod 100 <> 0 Or intAno Mod 400 = 0 Then
                    Return 29
                Else
                    Return 28
                End If
        End Select
    End Function

    Public Function DiaUm(ByVal InputDate As Date) As Date
        ' DateSerial returns midnight, so any time of day is dropped along with the day.
        Return DateSerial(Year(InputDate), Month(InputDate), 1)
    End Function

    Public Function DiaUltimo(ByVal inputDate As Date) As Date
        ' Day 0 of the following month is the last day of this month. Month 13 rolls into January
        ' of the next year, so December correctly ends on day 31.
        Return DateSerial(Year(inputDate), Month(inputDate) + 1, 0)
    End Function

    Public Function GetMonthYear(ByVal InputDate As Date) As String
        ' Only the exact gcdtmZero value maps to Nothing, so Date.MinValue is still formatted.
        If InputDate = gcdtmZero Then Return vbNullString
        Return Format$(InputDate, gcMonthYearFmt)
    End Function

    Public Function NumeroDeAnos(ByVal DataInicial As Date, ByVal DataFinal As Date) As Short
        ' Each date is encoded as year + month/100 + day/10000 and the floor of the difference is
        ' taken, which counts completed years. Month 3 day 15 of 1980 to month 3 day 14 of 2000
        ' gives 19.9999, which floors to 19, and day 16 gives 20.0001, which floors to 20.
        Return Int(Year(DataFinal) + Month(DataFinal) * 0.01 + DateAndTime.Day(DataFinal) * 0.0001 - (Year(DataInicial) + Month(DataInicial) * 0.01 + DateAndTime.Day(DataInicial) * 0.0001))
    End Function

    Public Function PegarMes(ByVal NumeroMes As Short, Optional ByVal MesLongo As Boolean = False) As String
        Dim strMes As String

        Select Case NumeroMes
            Case 1
                strMes = "janeiro"
            Case 2
                strMes = "fevereiro"
            Case 3
                strMes = "março"
            Case 4
                strMes = "abril"
            Case 5
                strMes = "maio"
            Case 6
                strMes = "junho"
            Case 7
                strMes = "julho"
            Case 8
                strMes = "agosto"
            Case 9
                strMes = "setembro"
            Case 10
                strMes = "outubro"
            Case 11
                strMes = "novembro"
            Case 12
                strMes = "dezembro"
        End Select

        ' The short form keeps the first three letters, matching the abbreviations NumeroMes
        ' accepts. For numbers outside 1 to 12 no name is assigned.
        If Not MesLongo Then
            strMes = Left(strMes, 3)
        End If

        Return strMes
    End Function

    Public Function NumeroMes(ByVal NomeMes As String) As Short
        Dim intMes As Short

        ' Only the first three letters count, compared in upper case, so "março" and "MAR" both
        ' give 3. Text that matches no abbreviation returns 0.
        Select Case UCase(Left(NomeMes, 3))
            Case "JAN"
                intMes = 1
            Case "FEV"
                intMes = 2
            Case "MAR"
                intMes = 3
            Case "ABR"
                intMes = 4
            Case "MAI"
                intMes = 5
            Case "JUN"
                intMes = 6
            Case "JUL"
                intMes = 7
            Case "AGO"
                intMes = 8
            Case "SET"
                intMes = 9
            Case "OUT"
                intMes = 10
            Case "NOV"
                intMes = 11
            Case "DEZ"
                intMes = 12
        End Select

        Return intMes
    End Function

    Public Function StringToDate(ByRef InputDate As String) As Date
        '-----------------------------------------------------------------
        ' Descrição   : Rotina de conversão de string para data
        ' Parametros  : (In/Out) entrada do usuário
        ' Retorno     : gcdtmZero se data inválida
        '-----------------------------------------------------------------
        On Error GoTo StringToDate_Err

        ' Blank or whitespace-only input maps to gcdtmZero without trying to parse it.
        If Len(Trim(InputDate)) = 0 Then
            StringToDate = gcdtmZero
            Exit Function
        End If

        StringToDate = CDate(InputDate)
        Exit Function

StringToDate_Err:
        Dim strDate As String

        ' When CDate fails, ValidateDate gets a chance to rebuild digit-only or dot- or
        ' dash-separated input. For example, eight digits become dd/MM/yyyy before the value is
        ' parsed again.
        strDate = ValidateDate(InputDate)

        If Len(strDate) = 0 Then
            StringToDate = gcdtmZero
        Else
            StringToDate = CDate(strDate)
        End If
    End Function

    ''' <summary>
    ''' Normalises typed input into a culture-formatted date string, returning an empty string for
    ''' anything it rejects. Dots, or failing that dashes, are turned into slashes. Missing slashes
    ''' are inserted according to the input length, and the result must then pass IsDate and the
    ''' optional MinDate/MaxDate bounds.
    ''' </summary>
    Public Function ValidateDate(ByVal InputDate As String, Optional ByVal MonthYearFormat As Boolean = False, Optional ByVal MinDate As Object = Nothing, Optional ByVal MaxDate As Object = Nothing) As String
        '-----------------------------------------------------------------
        ' Descrição   : Rotina de validação de data
        ' Parametros  : (In) string contendo a data
        '               (Opt) se teremos duas barras ou apenas uma
        '               (Opt) data mínima
        '               (Opt) data máxima
        ' Retorno     : string contendo data
        '-----------------------------------------------------------------
        Dim intLen As Integer
        Dim intBarraLoc As Integer
        Dim blnBarra As Boolean

        intLen = Len(InputDate)

        If intLen = 0 Then
            Return String.Empty
        End If

        intBarraLoc = InStr(InputDate, "/")

        'Ponto
        If intBarraLoc = 0 Then
            'Verificar o ponto
            intBarraLoc = InStr(InputDate, ".")
            'Substituição
            If intBarraLoc > 0 Then
                ' Every dot is replaced, not only the first, and the replacements leave the length
                ' intLen was measured on unchanged.
                InputDate = Replace(InputDate, ".", "/")
            Else
                'Traço
                'Verificar traco
                intBarraLoc = InStr(InputDate, "-")
                If intBarraLoc > 0 Then
                    InputDate = Replace(InputDate, "-", "/")
                End If
            End If
        End If

        ' A separator found at position 1 does not count as a separator, so the slash-insertion
        ' rules below still apply to that input.
        blnBarra = (intBarraLoc > 1)

        If MonthYearFormat Then
            If blnBarra Then
                GoTo ValidateStr
            End If

            ' Even lengths put the slash after two characters and odd lengths after one, so
            ' "032024" becomes "03/2024" and "32024" becomes "3/2024".
            If intLen Mod 2 = 0 Then
                InputDate = Left(InputDate, 2) & "/" & Mid$(InputDate, 3)
            Else
                InputDate = Left(InputDate, 1) & "/" & Mid$(InputDate, 2)
            End If
        Else
            If blnBarra Then
                ' A full date with separators needs a second slash after the first one. Input such
                ' as "15/02" is rejected.
                intBarraLoc = InStr(intBarraLoc + 1, InputDate, "/")

                If intBarraLoc = 0 Then
                    Return String.Empty
                End If
            Else
                ' Separator-free input is split by length: "1502" becomes "1/5/02", and "150224"
                ' or "15022024" become "15/02/24" or "15/02/2024". Any other length is rejected.
                Select Case intLen
                    Case 4
                        InputDate = Left(InputDate, 1) & "/" & Mid$(InputDate, 2, 1) & "/" & Mid$(InputDate, 3)
                    Case 6, 8
                        InputDate = Left(InputDate, 2) & "/" & Mid$(InputDate, 3, 2) & "/" & Mid$(InputDate, 5)
                    Case Else
                        Return String.Empty
                End Select
            End If
        End If

ValidateStr:

        ' IsDate and CDate parse using the current culture, so the day/month order accepted here
        ' follows the system's settings.
        If Not IsDate(InputDate) Then
            Return String.Empty
        End If

        If Not IsNothing(MinDate) Then
            If CDate(InputDate) < CDate(MinDate) Then
                Return String.Empty
            End If
        End If

        If Not IsNothing(MaxDate) Then
            If CDate(InputDate) > CDate(MaxDate) Then
                Return String.Empty
            End If
        End If

        If MonthYearFormat Then
            ' Month/year input is rebuilt from its month and year parts by MonthYearToDate before
            ' being formatted as MM/yyyy.
            Return Format(MonthYearToDate(InputDate), gcMonthYearFmt)
        Else
            Return FormatDateTime(CDate(InputDate), DateFormat.ShortDate)
        End If
    End Function

    ''' <summary>
    ''' Splits the absolute value into hours and minutes, pads the hours to HoursLen digits and adds
    ''' the sign in front. With the defaults, -135 gives "-02:15" and 6000 gives "100:00", because
    ''' the mask pads but never truncates. NoSeparator gives "0215". Zero returns Nothing unless
    ''' DisplayZeros is set.
    ''' </summary>
    Public Function MinutesToStrTime(ByVal Minutes As Integer, Optional ByVal HoursLen As Integer = 2, Optional ByVal DisplayZeros As Boolean = False, Optional ByVal NoSeparator As Boolean = False) As String
        On Error GoTo MinutesToStrTime_Err

        Dim intSignal As Integer
        Dim intHours As Integer
        Dim intMinutes As Integer
        Dim strHoursMask As String
        Dim strSeparator As String = Nothing
        Dim strResult As String

        If Minutes = 0 And Not DisplayZeros Then
            Return vbNullString
        End If

        If Not NoSeparator Then
            strSeparator = ":"
        End If

        intSignal = Math.Sign(Minutes)

        Minutes = Math.Abs(Minutes)

        intHours = Minutes \ 60
        intMinutes = Minutes - intHours * 60

        strHoursMask = New String("0", HoursLen)
        strResult = Format$(intHours, strHoursMask) & strSeparator & Format$(intMinutes, "00")

        If intSignal < 0 Then
            Return "-" & strResult
        Else
            Return strResult
        End If

MinutesToStrTime_Err:
        Return vbNullString
    End Function

    Public Function StrTimeToMinutes(ByRef InputTime As String) As Integer
        On Error GoTo StrTimeToMinutes_Err

        Dim intLoc As Integer
        Dim intHours As Integer
        Dim intMinutes As Integer
        Dim intSignal As Integer

        intLoc = InStr(1, InputTime, ":")
        ' Text without a colon returns the function's default value of 0.
        If intLoc = 0 Then
            Exit Function
        End If

        intHours = Val(Left(InputTime, intLoc - 1))
        intMinutes = Val(Mid$(InputTime, intLoc + 1))

        ' A zero hour part has no sign of its own, so a leading '-' decides the sign. "-0:30"
        ' gives -30 and "-1:30" gives -90, because the minutes are always added as a positive
        ' amount.
        If intHours = 0 Then
            If Left(InputTime, 1) = "-" Then
                intSignal = -1
            Else
                intSignal = 1
            End If
        Else
            intSignal = Math.Sign(intHours)
            intHours = Math.Abs(intHours)
        End If

        Return ((intHours * 60) + intMinutes) * intSignal

StrTimeToMinutes_Err:
        Return 0
    End Function

    Public Function SecondsToStrTime(ByVal Seconds As Integer, Optional ByVal HoursLen As Integer = 2, Optional ByVal DisplayZeros As Boolean = False) As String
        On Error GoTo SecondsToStrTime_Err

        Dim intSignal As Integer
        Dim intHours As Integer
        Dim intMinutes As Integer
        Dim intSeconds As Integer
        Dim strHoursMask As String
        Dim strResult As String

        If Seconds = 0 And Not DisplayZeros Then
            Return vbNullString
        End If

        intSignal = Math.Sign(Seconds)

        Seconds = Math.Abs(Seconds)

        ' Whole minutes come first and are then split into hours and minutes, with the leftover
        ' seconds last, so 3725 gives "01:02:05".
        intMinutes = Seconds \ 60
        intHours = intMinutes \ 60
        intMinutes = intMinutes - intHours * 60

        intSeconds = Seconds - (intHours * 60 * 60 + intMinutes * 60)

        strHoursMask = New String("0", HoursLen)
        strResult = Format$(intHours, strHoursMask) & ":" & Format$(intMinutes, "00") & ":" & Format$(intSeconds, "00")

        If intSignal < 0 Then
            Return "-" & strResult
        Else
            Return strResult
        End If

SecondsToStrTime_Err:
        Return vbNullString
    End Function

    Public Function TimeToMinutes(ByVal InputTime As Date) As Integer
        ' Uses only the hour and minute of the time of day, so the date part and the seconds are
        ' ignored.
        Return Hour(InputTime) * 60 + Minute(InputTime)
    End Function

    Public Function TimeToString(ByVal InputTime As Date, Optional ByVal DisplayZeros As Boolean = False) As String
        On Error GoTo TimeToString_Err

        ' Only the exact gcdtmZero value counts as blank. A midnight on any other date is still
        ' formatted, in the 24-hour hh:mm form of DateFormat.ShortTime.
        If InputTime = gcdtmZero And Not DisplayZeros Then
            Return vbNullString
        End If

        Return FormatDateTime(InputTime, DateFormat.ShortTime)

TimeToString_Err:
        Return vbNullString
    End Function

    ''' <summary>
    ''' Reads typed input as hours.minutes. The first ':' (or, failing that, the first ',') is
    ''' turned into a '.', and the digits after the point are read as minutes. "8:30" becomes 8.30,
    ''' then 830, then "08:30", but "8:5" becomes 8.5, then 850, then "08:50". Input that is not
    ''' numeric or has more than 59 minutes is invalid and returns Nothing, or "00:00" when
    ''' DisplayZeros is set.
    ''' </summary>
    Public Function ValidateTime(ByVal InputTime As String, Optional ByVal HoursLen As Integer = 2, Optional ByVal DisplayZeros As Boolean = False, Optional ByVal Is24Hours As Boolean = False) As String
        '-----------------------------------------------------------------
        ' Descrição   : Rotina de validação de hora
        ' Parametros  : entrada do usuário, se digita segundos, se aceita
        '               valores de 24h por extenso
        ' Retorno     : string contendo hora
        '-----------------------------------------------------------------
        Dim blnSwitch As Boolean
        Dim intMinutes As Integer
        Dim intSignal As Integer
        Dim intHours As Integer
        Dim dblTime As Double
        Dim decTimeNoDec As Decimal

        Try
            ValidateTime = Nothing

            If Len(InputTime) = 0 And Not DisplayZeros Then
                Exit Function
            End If

            Dim dotLoc As Integer = InStr(InputTime, ":")

            If dotLoc = 0 Then
                dotLoc = InStr(InputTime, ",")
            End If

            If dotLoc > 0 Then
                ' The Mid$ statement overwrites the separator in place, so Val, which only
                ' understands '.', can read the rest as a decimal number.
                Mid$(InputTime, dotLoc, 1) = "."
            End If

            If InStr(InputTime, ".") = 1 Then
                InputTime = "0" & InputTime
            End If

            If Not IsNumeric(InputTime) Then
                blnSwitch = True
            End If

            dblTime = Val(InputTime)
            intSignal = Math.Sign(dblTime)
            ' The value is multiplied by 100 and truncated, so the hours end up in the hundreds
            ' and the minutes in the last two digits.
            decTimeNoDec = Math.Abs(dblTime * 100)
            intMinutes = CInt(Fix(decTimeNoDec))
            intHours = intMinutes \ 100
            intMinutes = intMinutes - intHours * 100

            If intMinutes > 59 Then
                blnSwitch = True
            End If

            ' In 24-hour mode, 24 wraps to 0 and anything above 24 is invalid. Outside this mode
            ' the hours are unbounded.
            If Is24Hours Then
                If intHours > 24 Then
                    blnSwitch = True
                ElseIf intHours = 24 Then
                    intHours = 0
                End If
            End If

            If blnSwitch Then
                If DisplayZeros Then
                    intHours = 0
                    intMinutes = 0
                Else
                    Exit Function
                End If
            End If

            ' A zero result is blanked only outside 24-hour mode, so "0:00" still gives "00:00"
            ' when Is24Hours is set.
            If Not Is24Hours Then
                If intHours = 0 And intMinutes = 0 And Not DisplayZeros Then
                    Exit Function
                End If
            End If

            Dim strHoursMask As String = New String("0", HoursLen)
            Dim strHours As String

            strHours = Format$(intHours, strHoursMask)

            If intSignal < 0 Then
                strHours = "-" & strHours
            End If

            ValidateTime = strHours & ":" & Format$(intMinutes, "00")
        Catch ex As Exception
            ValidateTime = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Validates a start/end period and writes the normalised strings back through the ByRef
    ''' parameters. An empty start clears Fim and returns True, and an empty end is accepted. An
    ''' invalid start, an invalid end, or an end before the start returns False. In the last case
    ''' Fim is also set to Nothing.
    ''' </summary>
    Public Function ConfereDatasPeriodo(ByRef Inicio As String, ByRef Fim As String, Optional ByVal MonthYearFormat As Boolean = False, Optional ByVal MinDate As Object = Nothing, Optional ByVal MaxDate As Object = Nothing) As Boolean
        If Len(Inicio) = 0 Then
            '************************************************
            'Deve ficar na rotina que chamar
            Fim = Nothing
            '************************************************
        Else
            Inicio = ValidateDate(Inicio, MonthYearFormat, MinDate, MaxDate)

            If Len(Inicio) = 0 Then
                Exit Function
            End If

            If Len(Fim) <> 0 Then
                Fim = ValidateDate(Fim, MonthYearFormat, MinDate, MaxDate)

                If Len(Fim) = 0 Then
                    Exit Function
                End If

                If CDate(Fim) < CDate(Inicio) Then
                    Fim = Nothing
                    Exit Function
                End If
            End If
        End If

        Return True
    End Function

    Public Function MonthYearToDate(ByRef MonthYear As String) As Date
        Const cstrBarra As String = "/"
        Dim intLoc As Integer
        Dim intMonth As Short
        Dim intYear As Short

        On Error GoTo MonthYearToDate_Err

        ' The IsDate check comes first, so text the culture cannot parse returns gcdtmZero before
        ' it is split.
        If Not IsDate(MonthYear) Then
            Return gcdtmZero
        End If

        intLoc = InStr(1, MonthYear, cstrBarra)

        ' The text before the slash is the month and the text after it is the year, and the result
        ' is day 1 of that month. Text without a slash is converted whole with CDate.
        If intLoc > 0 Then
            intMonth = Val(Left(MonthYear, intLoc - 1))
            intYear = Val(Mid$(MonthYear, intLoc + 1))

            Return DateSerial(intYear, intMonth, 1)
        End If

        Return CDate(MonthYear)

MonthYearToDate_Err:
        Return gcdtmZero
    End Function

    Public Function GetAnoMesVal(ByVal InputDate As Date) As Integer
        On Error GoTo GetAnoMes_Err

        ' The yyyyMM text is converted to Integer implicitly, and any conversion error returns 0
        ' instead of raising.
        Return Format$(InputDate, "yyyyMM")

GetAnoMes_Err:
        Return 0
    End Function

    Public Function TimeToSeconds(ByVal InputTime As Date) As Integer
        On Error GoTo TimeToSeconds_Err

        ' Seconds since midnight, from 0 to 86399, with the date part ignored.
        Return Hour(InputTime) * 60 * 60 + Minute(InputTime) * 60 + Second(InputTime)

TimeToSeconds_Err:
        Return 0
    End Function

    Public Function GetCleanTime(ByVal InputTime As Date) As Date
        ' TimeSerial keeps only the whole hours, minutes and seconds, so the date part and any
        ' fraction of a second are dropped.
        Return TimeSerial(Hour(InputTime), Minute(InputTime), Second(InputTime))
    End Function

    Public Function DecimalToStrTime(ByVal DecimalTime As Decimal, Optional ByVal HoursLen As Integer = 2, Optional ByVal DisplayZeros As Boolean = False) As String
        Dim intMinutes As Integer

        intMinutes = Math.Round(DecimalTime, 2) * 60

        Return MinutesToStrTime(intMinutes, HoursLen, DisplayZeros)
    End Function

    Public Function StrTimeToDecimal(ByRef InputTime As String) As Decimal
        Dim intMinutes As Integer

        Try
            intMinutes = StrTimeToMinutes(InputTime)

            Return Math.Round(intMinutes / 60, 2)
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Builds one Date from separate parts by adding OLE Automation values. TimeSerial yields a
    ''' time on day 1 of year 1, which ToOADate treats as a bare fraction of a day.
    ''' </summary>
    Public Function DateTimeSerial(ByVal Ano As Short, ByVal Mes As Short, ByVal Dia As Short, ByVal Hora As Short, ByVal Minuto As Short, ByVal Segundo As Short) As Date
        Dim dtTempData As Date
        Dim dtTempTime As Date

        dtTempData = DateSerial(Ano, Mes, Dia)
        dtTempTime = TimeSerial(Hora, Minuto, Segundo)

        ' Before gcdtmZero, OA values are negative but their fraction still counts forward in
        ' time. The day before gcdtmZero at 06:00 is -1.25, so the time fraction is subtracted
        ' there and added everywhere else.
        If dtTempData < gcdtmZero Then
            Return Date.FromOADate(dtTempData.ToOADate - dtTempTime.ToOADate)
        Else
            Return Date.FromOADate(dtTempData.ToOADate + dtTempTime.ToOADate)
        End If
    End Function

    Public Function JoinDateAndTime(ByVal InputDate As Date, ByVal InputTime As Date) As Date
        ' Any time already carried by InputDate is added to InputTime. The sum is then rebuilt
        ' through GetCleanDateTime, which truncates it to whole seconds.
        Return GetCleanDateTime(Date.FromOADate(InputDate.ToOADate + InputTime.ToOADate))
    End Function

    Public Function GetCleanDateTime(ByVal InputDateTime As Date) As Date
        ' Rebuilding from the parts through DateTimeSerial drops fractions of a second.
        Return DateTimeSerial(Year(InputDateTime), Month(InputDateTime), DateAndTime.Day(InputDateTime), Hour(InputDateTime), Minute(InputDateTime), Second(InputDateTime))
    End Function

    Public Function GetDateFromDateTime(ByVal InputDateTime As Date) As Date
        Return DateSerial(Year(InputDateTime), Month(InputDateTime), DateAndTime.Day(InputDateTime))
    End Function

    Public Function GetTimeFromDateTime(ByVal InputDateTime As Date) As Date
        Return TimeSerial(Hour(InputDateTime), Minute(InputDateTime), Second(InputDateTime))
    End Function

    Public Function MinutosHoraNoturna(ByVal Minutos As Short) As Short
        ' Scales minutes by 60/52.5, so 105 gives 120. The result is rounded to a whole Short, so
        ' 100 (114.29) gives 114.
        Return ((Minutos / 52.5) * 60)
    End Function

    Public Function TemData(valor As Date) As Boolean
        ' Date.MinValue (an unset Date), gcdtmZero and #1/1/1900#, the "no date" of the messaging code, count as no date.
        Return valor > #1/1/1900#
    End Function

    ' Função auxiliar para converter string para DateTime
    Public Function ConvStrToDate(ByVal dateStr As String, ByVal dateFormat As String) As DateTime
        Dim cultureInfo As CultureInfo = CultureInfo.InvariantCulture
        Dim convertedDate As DateTime

        ' Null or empty text, and text that does not exactly match dateFormat, give gcdtmZero.
        ' Parsing with the invariant culture makes a '/' in the format match a literal slash,
        ' whatever the machine's settings.
        If String.IsNullOrEmpty(dateStr) Then
            convertedDate = gcdtmZero
        Else
            Try
                convertedDate = DateTime.ParseExact(dateStr, dateFormat, cultureInfo)
            Catch ex As Exception
                convertedDate = gcdtmZero
            End Try
        End If

        Return convertedDate
    End Function

End Module
