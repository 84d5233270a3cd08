Imports Welralix.DAL

''' <summary>
''' Holds one client's login state. ValidarCliente stores the identification, the password and
''' either the license-service result or the database client code. TemLicencaEsocial and
''' ArmazenarLogin read what it stored, so ValidarCliente should have returned True before either is
''' called.
''' </summary>
Public Class Cliente
    Private _conexClientes As New ConexaoClientes()
    Private _codCliente As Integer
    Private _identCliente As String
    Private _senhaCliente As String
    ''' <summary>
    ''' Set to True only when the license service answered. TemLicencaEsocial then returns
    ''' mPossuiDireitoAoEsocial instead of querying the database.
    ''' </summary>
    Private mConsultaAoServicoAwsBemSucedida As Boolean
    Private mPossuiDireitoAoEsocial As Boolean

    ''' <summary>
    ''' Only Ativo and Inadimplente are accepted by the login query below; NãoCliente and Inativo
    ''' rows never match.
    ''' </summary>
    Private Enum EStatus
        NãoCliente = 0
        Ativo = 1
        Inadimplente = 2
        Inativo = 3
    End Enum

    ''' <summary>
    ''' Tries the license web service first and falls back to the Clientes table. It returns False
    ''' for an empty identifier or password, or for an identifier that passes neither the CNPJ nor
    ''' the CPF check.
    ''' </summary>
    Public Function ValidarCliente(identCliente As String, senhaCliente As String) As Boolean
        If String.IsNullOrEmpty(identCliente) Or String.IsNullOrEmpty(senhaCliente) Then Return False
        ' The identifier only has to pass one of the two checks. With a non-short-circuit And,
        ' both validators always run.
        If Not LoginClienteHelper.ValidarCnpj(identCliente, False) And Not LoginClienteHelper.ValidarCpf(identCliente, False) Then
            Return False
        End If

        Dim nrDiasDisponiveis As Integer
        'Retornar True se cliente válido pelo mecanismo de chave temporária e se já está com o produto contratado.
        If _conexClientes.GetLicenseInfoFromAws(identCliente, senhaCliente, nrDiasDisponiveis) Then
            mConsultaAoServicoAwsBemSucedida = True
            mPossuiDireitoAoEsocial = nrDiasDisponiveis > 0
            _identCliente = identCliente
            _senhaCliente = senhaCliente
            Return True
        End If

        ' Cleared so that a later TemLicencaEsocial falls through to the database query, using the
        ' code read below.
        mConsultaAoServicoAwsBemSucedida = False
        Using clientesDb = _conexClientes.GetDatabaseConnection()

            'Validar o CPF e a Senha.
            Dim sql = "SELECT CodCliente FROM Clientes"
            sql &= String.Format(" WHERE Identificacao = {0}", DbHelper.FormatDBString(identCliente))
            sql &= String.Format(" AND Senha = {0}", DbHelper.FormatDBString(senhaCliente))
            ' The enum values turn the filter into "Status IN (1, 2)".
            sql &= String.Format(" AND Status IN ({0}, {1})", CInt(EStatus.Ativo), CInt(EStatus.Inadimplente))

            Dim rec = clientesDb.ExecuteDataSet(sql, True, Nothing)

            ' With no matching row the stored identification and password keep their previous
            ' values.
            If rec.RecordCount = 0 Then Return False

            _codCliente = CInt(rec("CodCliente"))
            _identCliente = identCliente
            _senhaCliente = senhaCliente

            Return True

        End Using
    End Function

    ''' <summary>
    ''' On the database path this depends on _codCliente from ValidarCliente. If the database path
    ''' never matched, the code is still 0.
    ''' </summary>
    Public Function TemLicencaEsocial() As Boolean

        If mConsultaAoServicoAwsBemSucedida Then Return mPossuiDireitoAoEsocial

        Using clientesDb = _conexClientes.GetDatabaseConnection()

            'Validar o direito à licença do produto.
            Dim sql = "SELECT Id FROM ProdutoCliente"
            sql &= String.Format(" WHERE IdCliente = {0}", _codCliente)
            ' Product 0 is the same product id that GetLicenseInfoFromAws sends as pid. Only
            ' contracts without an end date count.
            sql &= " AND IdProduto = 0 AND DataEncerramento IS NULL"

            Dim rec = clientesDb.ExecuteDataSet(sql, True, Nothing)

            Return rec.RecordCount > 0

        End Using
    End Function

    ''' <summary>
    ''' Reads the values saved in the Windows registry and revalidates them. If the helper leaves
    ''' either value Nothing, ValidarCliente returns False.
    ''' </summary>
    Public Function RecuperarLogin() As Boolean
        Dim identCliente As String = Nothing
        Dim senhaCliente As String = Nothing

        LoginClienteHelper.ObterInfosRegistroWindows(identCliente, senhaCliente)

        Return ValidarCliente(identCliente, senhaCliente)
    End Function

    ''' <summary>
    ''' Saves the last values ValidarCliente accepted. Both are Nothing until a validation has
    ''' succeeded.
    ''' </summary>
    Public Sub ArmazenarLogin()
        LoginClienteHelper.GravarInfosRegistroWindows(_identCliente, _senhaCliente)
    End Sub

End Class
