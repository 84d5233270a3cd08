''' <summary>
''' Moves a date to the last day of its month; UltimoDiaMes finds that day and uses
''' eSocial.MyApp.Competencia.Ano when the year given is below 1.
''' </summary>
Module DataHoraDep

    Public Function DataComUltimoDiaMes(ByVal Data As Date) As Date
        DataComUltimoDiaMes = DateSerial(Year(Data), Month(Data), UltimoDiaMes(Month(Data), Year(Data)))
    End Function

    Public Function UltimoDiaMes(ByVal Mes As Integer, Optional ByVal Ano As Integer = 0) As Integer
        If Ano < 1 Then
            Ano = eSocial.MyApp.Competencia.Ano
        End If

        Dim Dt As Date
        ' Day 0 rolls back one day, so Mes 2 with Ano 2024 yields 29.
        Dt = DateSerial(Ano, Mes + 1, 0)
        UltimoDiaMes = DateAndTime.Day(Dt)
    End Function

End Module
