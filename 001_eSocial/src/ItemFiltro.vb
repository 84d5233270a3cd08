''' <summary>
''' One record that FiltroXml picks for an event; the generators read it and the review grid
''' (FiltroPersonalizavelForm) binds to its properties. ItemFiltroPersonalizavel copies every member.
''' </summary>
Friend Class ItemFiltro
    Public Property IdRegistroWelralix As Integer
    Public Property IdRegistroWelralix2 As Integer
    Public Property SubTabelaWelralix As Byte
    Public Property TipoOperacao As XmlTipoOperacaoEvento
    Public Property TabIniValid As String
    Public Property Tab1005EnviarFap As Boolean
    Public Property TabRubrica As TabRubrica
    Public Property DataSst As Date
    Public Property DataIniAfastamento As Date
    Public Property DataFimAfastamento As Date
    Public Property DataIniAfastamentoLista As List(Of DataAfastamentoOpcao)
    Public Property DataFimAfastamentoLista As List(Of DataAfastamentoOpcao)
    Public Property IdEsocialMsgEvento As Integer
    Public Property NrReciboEvento As String
    Public Property Retificacao As Boolean
    Public Property OrigemRecibo As EsocialTipoEvento
    Public Property RotinaAnual As Boolean

    ''' <summary>
    ''' The review combo's value for DataIniAfastamento (see DataAfastamentoOpcao.Display).
    ''' </summary>
    Public Property DataIniAfastamentoStr As String
        Get
            Return DataAfastamentoOpcao.Texto(DataIniAfastamento)
        End Get
        Set(value As String)
            DataIniAfastamento = DataAfastamentoOpcao.Data(value)
        End Set
    End Property

    Public Property DataFimAfastamentoStr As String
        Get
            Return DataAfastamentoOpcao.Texto(DataFimAfastamento)
        End Get
        Set(value As String)
            DataFimAfastamento = DataAfastamentoOpcao.Data(value)
        End Set
    End Property

    ''' <summary>
    ''' The review combo of the leave's start (inicio) or end offers that date or no date at all.
    ''' </summary>
    Public Sub DataAfastamentoListaDefinir(inicio As Boolean, data As Date)
        Dim lista As New List(Of DataAfastamentoOpcao) From {New DataAfastamentoOpcao(Nothing), New DataAfastamentoOpcao(data)}
        If inicio Then DataIniAfastamentoLista = lista Else DataFimAfastamentoLista = lista
    End Sub
End Class

''' <summary>
''' A choice in the leave-date combo: the date as dd/MM/yyyy, or SemData when no date is sent.
''' </summary>
Friend Class DataAfastamentoOpcao
    Public Const SemData As String = "(não enviar)"
    Public ReadOnly Property Display As String

    Public Sub New(data As Date)
        Display = Texto(data)
    End Sub

    Public Shared Function Texto(data As Date) As String
        Return If(DataHora.TemData(data), data.ToString("dd/MM/yyyy"), SemData)
    End Function

    Public Shared Function Data(texto As String) As Date
        If String.IsNullOrEmpty(texto) OrElse texto = SemData Then Return Nothing
        Return Date.ParseExact(texto, "dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture)
    End Function
End Class
