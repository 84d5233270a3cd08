''' <summary>
''' Conferência de IRRF: the check of RelListaRetorno run over the S-5002 returns of the competence
''' only, each IRRF base, deduction and retention against the payroll.
''' </summary>
Friend Class RelConferirIRRF
    Inherits RelListaRetorno

    Public Sub New()
        MyBase.New()
        mEventosConferidos = "5002"
        mRelatorio = "eSocial_ConferirIRRF"
        mTitulo = "Conferência do Imposto de Renda Retido na Fonte (IRRF)"
        Text = "Conferência de IRRF"
    End Sub

End Class
