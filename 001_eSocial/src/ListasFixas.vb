''' <summary>
''' Fixed code lists the eSocial events need and the payroll database does not hold (EListasFixas
''' names the eSocial tables). Built once by MyApp.Init, released by MyApp.Terminate.
''' </summary>
Friend Class ListasFixas
    Implements IDisposable

    ' Payroll (RAIS) nationality code = eSocial country code (Tabela 06), e.g. 10 Brasileira = 105.
    Private Const PaisesRais As String = "10=105;20=105;21=063;22=097;23=158;24=586;25=845;26=850;27=169;28=589;29=239;" &
        "30=023;31=087;32=628;34=149;35=245;36=249;37=275;38=767;39=386;40=341;41=399;42=160;43=190;44=676;45=607;" &
        "46=576;47=361;60=040;61=177;62=756"

    Private _paises As Dictionary(Of String, String) =
        PaisesRais.Split(";"c).Select(Function(p) p.Split("="c)).ToDictionary(Function(p) p(0), Function(p) p(1))

    ''' <summary>
    ''' The eSocial country code for a nationality code of the payroll; a code not in the list (one
    ''' already in the eSocial table) is returned as given.
    ''' </summary>
    Public Function RetornarPaisEsocial(codigo As String) As String
        Dim pais As String = Nothing
        If _paises.TryGetValue(Trim(codigo), pais) Then Return pais
        Return codigo
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _paises.Clear()
    End Sub
End Class
