''' <summary>
''' Holds one reference month, and Data always reads back as day 1 of that month at midnight. The
''' constructor and the Data setter both go through SetDtCompetencia, which recomputes four cached
''' values so the read-only properties always match Data: the month's last day, the first day of the
''' next month, the yyyyMM integer and the year. A date in month 3 of year 2024 gives AnoMes 202403
''' and DataUltimoDia on day 31. The parameterless constructor leaves every field at its default
''' until Data is set.
''' </summary>
Friend Class Competencia

    Private _dtCompetencia As Date
    Private _dtCompetenciaUltimoDia As Date
    Private _dtCompetenciaMesSeguinte As Date
    Private _competenciaAnoMes As Int32
    Private _competenciaAno As Int16

    Private Sub SetDtCompetencia(dtCompetencia As Date)

        _dtCompetencia = eSocial.DataHora.DiaUm(dtCompetencia)
        _dtCompetenciaUltimoDia = eSocial.DataHora.DiaUltimo(_dtCompetencia)
        _dtCompetenciaMesSeguinte = _dtCompetencia.AddMonths(1)
        _competenciaAnoMes = eSocial.DataHora.AnoMes(_dtCompetencia)
        _competenciaAno = Year(_dtCompetencia)

    End Sub

    Public Sub New()
    End Sub

    Public Sub New(dtCompetencia As Date)

        SetDtCompetencia(dtCompetencia)

    End Sub

    Public Property Data As Date
        Set(value As Date)

            SetDtCompetencia(value)

        End Set

        Get

            Return _dtCompetencia

        End Get
    End Property

    Public ReadOnly Property DataUltimoDia As Date

        Get

            Return _dtCompetenciaUltimoDia

        End Get
    End Property

    Public ReadOnly Property DataMesSeguinte As Date

        Get

            Return _dtCompetenciaMesSeguinte

        End Get
    End Property

    Public ReadOnly Property AnoMes As Int32

        Get

            Return _competenciaAnoMes

        End Get
    End Property

    Public ReadOnly Property Ano As Int16

        Get

            Return _competenciaAno

        End Get
    End Property

End Class
