''' <summary>
''' Two zero-based enums: the first names navigation, refresh and database-state requests for
''' companies and employees, the second the result of such a request, where navOK is zero and
''' therefore the default.
''' </summary>
Friend Enum ENavegacaoAtualizar
    navFechaBD
    navMovimentoFalso
    navPopulaEmpresa
    navEmpresaMoveLast
    navEmpresaMoveNext
    navEmpresaMovePrevious
    navEmpresaMoveFirst
    navEmpresaFindFirst
    navEmpresaCorrente
    navFuncionarioMoveLast
    navFuncionarioMoveNext
    navFuncionarioMovePrevious
    navFuncionarioMoveFirst
    navFuncionarioFindFirst
    navFuncionarioCorrente
    navBDAberto
    navBDPrestesFechar
    navSelecao
    navCorrente
    navEmpresa
    navMatricula
    navParticipantes
    navRefreshListaEmpresas
    navRefreshListaFuncionarios
    navFuncionario
End Enum

Friend Enum ENavegacaoAtualizarRetorno
    navOK
    navNaoAchou
    navAcaoCancelada
    navNaoHaEmpresas
End Enum
