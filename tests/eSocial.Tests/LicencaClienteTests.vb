Imports System.Runtime.Serialization

''' <summary>
''' The licence check at start (Cliente.ValidarCliente, reached from LoginClienteHelper.ClienteLiberado
''' with the stored login and from the login dialog): what it refuses before asking any server.
''' </summary>
Public Class LicencaClienteTests

    ' Built without its constructor, the client has no connection to the licence services, so
    ' any attempt to reach them would throw instead of returning False.
    Private Shared Function ClienteSemRede() As Cliente
        Return DirectCast(FormatterServices.GetUninitializedObject(GetType(Cliente)), Cliente)
    End Function

    <Theory>
    <InlineData("", "senha")>
    Public Sub ValidarCliente_RecusaCredenciaisVaziasSemRede(ident As String, senha As String)
        Assert.False(ClienteSemRede().ValidarCliente(ident, senha))
    End Sub

    <Fact>
    Public Sub ValidarCliente_RecusaCnpjOuCpfMalformado_PelosDigitos()
        Assert.True(LoginClienteHelper.ValidarCnpj("11222333000181"))
        Assert.False(LoginClienteHelper.ValidarCnpj("11222333000182"))
        Assert.False(LoginClienteHelper.ValidarCnpj("00000000000000"))
        Assert.True(LoginClienteHelper.ValidarCpf("52998224725"))
        Assert.False(LoginClienteHelper.ValidarCpf("52998224752"))

        Assert.False(ClienteSemRede().ValidarCliente("11222333000182", "senha"))
        Assert.False(ClienteSemRede().ValidarCliente("52998224752", "senha"))
    End Sub

    <Fact>
    Public Sub LoginCliente_RecusaEntradaVaziaEFicaAbertoParaOutra()
        Using p As New ProgramaTeste(iniciar:=False)
            Dim outraTentativa As Boolean
            p.Respostas.Enqueue(Sub(f) CType(f, LoginCliente).btnOK.PerformClick())
            p.Respostas.Enqueue(Sub(f)
                                    outraTentativa = True
                                    CType(f, LoginCliente).btnCancelar.PerformClick()
                                End Sub)
            Assert.False(New LoginCliente().ExibirDialogo(ClienteSemRede()))
            Assert.Equal({"Identificação ou senha do cliente incorretos."}, p.Mensagens)
            Assert.True(outraTentativa)
        End Using
    End Sub
End Class
