' Builds the employer list for eSocial sending. MontarListaEmpregadores reads the Empresas rows
' and wraps each in an EmpregadorEmpresas, which turns the raw registration data into an
' IdeEmpregador and works out the phase start dates for the row's eSocial group. Rows are grouped
' into a TreeView by the registration number in file form. Each group gets a root object that
' collects the company codes of the whole group, and each row becomes a child node. The node's Tag
' holds its EmpregadorEmpresas, and its ToString supplies the node text.
Imports Welralix.Sped.Esocial

Friend Class EmpregadorEmpresas

  ''' <summary>
  ''' These format templates turn a number into a masked CNPJ or CPF. They only work when ToString
  ''' passes the number as a Long; a string argument is printed as it is.
  ''' </summary>
  Protected mCnpjRaizModelo As String = "CNPJ raiz: {0:00\.000\.000}"
  Protected mCnpjItemModelo As String = "CNPJ: {0:00\.000\.000\/0000\-00} -> Empresa: {1:000} - {2}"
  Protected mCpfItemModelo As String = "CPF: {0:000\.000\.000\-00} -> Empresa: {1:000} - {2}"

  Public ReadOnly Empregador As IdeEmpregador
  Public ReadOnly TipoInscricao As TiposInscricao
  Public ReadOnly TipoInscricaoArquivo As SByte
  Public ReadOnly NrInscricaoArquivo As String
  Public ReadOnly EmpregadorRaiz As Boolean
  Public ReadOnly CodEmpresaRepresentante As Short
  Public ReadOnly CodEmpresa As Short
  Public ReadOnly NomeEmpresa As String
  Public ReadOnly DtInicioAtividade As Date
  Public ReadOnly DtInicioObrigatoriedadeEsocial As Date
  Public ReadOnly GrupoEsocial As Integer
  Public ReadOnly OptanteSimples As Boolean
  Public ReadOnly EmpregadorPessoaFisica As Boolean

  Public ReadOnly DtInicioEsocialTabelas As Date
  Public ReadOnly DtInicioEsocialNaoPeriodicos As Date
  Public ReadOnly DtInicioEsocialPeriodicos As Date
  Public ReadOnly DtInicioEsocialSst As Date
  Public ReadOnly DtInicioEsocialOficialNaoPeriodicos As Date
  Public ReadOnly DtInicioEsocialOficialPeriodicos As Date

  Public ReadOnly ListaEmpresasEmpregador As New List(Of Short)
  Public ReadOnly ListaEmpresasSelecionadas As New List(Of Short)

  Public Sub New(tipoIdent As Short, nrInscricao As String, naturezaJuridicaComHifen As String,
                 codEmpresaRepresentante As Short, codEmpresa As Short, nomeEmpresa As String, dtInicioAtividade As Date,
                 grupoEsocial As Integer, simples As String)

    Empregador = EmpregadorHelper.ObterEmpregador(tipoIdent, nrInscricao, naturezaJuridicaComHifen)
    TipoInscricao = Empregador.TipoInscricao
    TipoInscricaoArquivo = Empregador.TipoInscricaoArquivo
    NrInscricaoArquivo = Empregador.NrInscricaoArquivo
    Me.CodEmpresaRepresentante = codEmpresaRepresentante
    ' A company code of 0 marks the root object that MontarListaEmpregadores builds for each
    ' group. Real rows pass their own code.
    EmpregadorRaiz = (codEmpresa = 0)
    Me.CodEmpresa = codEmpresa
    Me.NomeEmpresa = nomeEmpresa
    Me.DtInicioAtividade = dtInicioAtividade
    Me.GrupoEsocial = grupoEsocial
    ' Val turns a blank or non-numeric value into 0, so "3" gives True while "" or "x" gives
    ' False.
    Select Case CInt(Val(simples))
      Case 2, 3, 6
        OptanteSimples = True
      Case Else
        OptanteSimples = False
    End Select
    EmpregadorPessoaFisica = TipoInscricao = TiposInscricao.Cpf

    ' When the group is not 1 to 4, every phase date stays at Date's default minimum. The
    ' comparison below then takes dtInicioAtividade as the start of the obligation.
    Select Case Me.GrupoEsocial
      Case 1
        DtInicioEsocialTabelas = New Date(2018, 1, 8)
        DtInicioEsocialNaoPeriodicos = New Date(2018, 3, 1)
        DtInicioEsocialPeriodicos = New Date(2018, 5, 1)
        DtInicioEsocialSst = New Date(2021, 10, 13)

      Case 2
        DtInicioEsocialTabelas = New Date(2018, 7, 16)
        DtInicioEsocialNaoPeriodicos = New Date(2018, 10, 10)
        DtInicioEsocialPeriodicos = New Date(2019, 1, 10)
        DtInicioEsocialSst = New Date(2022, 1, 10)
      Case 3
        DtInicioEsocialTabelas = New Date(2019, 1, 10)
        DtInicioEsocialNaoPeriodicos = New Date(2019, 4, 10)
        If Not EmpregadorPessoaFisica Then
          'A princípio, pessoa jurídica do grupo 3 pode enviar eventos periódicos desde o início, mas por enquanto não vamos permitir.
          DtInicioEsocialPeriodicos = New Date(2021, 5, 10)
        Else
          'Pessoa física passa a poder enviar eventos periódicos e não periódicos em 19/7/2021.
          DtInicioEsocialPeriodicos = New Date(2021, 7, 19)
        End If
        DtInicioEsocialSst = New Date(2022, 1, 10)
      Case 4
        'Observe que a data de início do esocial tabelas para o grupo 4 é única para todos os tipos de empregador.
        DtInicioEsocialTabelas = New Date(2021, 7, 21)
        DtInicioEsocialNaoPeriodicos = New Date(2021, 11, 22)
        DtInicioEsocialPeriodicos = New Date(2022, 4, 22)
        DtInicioEsocialSst = New Date(2022, 7, 11)
    End Select
    ' These copy the phase dates as they stood when the object was built.
    DtInicioEsocialOficialNaoPeriodicos = DtInicioEsocialNaoPeriodicos
    DtInicioEsocialOficialPeriodicos = DtInicioEsocialPeriodicos
    ' The obligation starts at the later of the tables phase start and the activity start.
    If DtInicioEsocialTabelas > dtInicioAtividade Then
      DtInicioObrigatoriedadeEsocial = DtInicioEsocialTabelas
    Else
      DtInicioObrigatoriedadeEsocial = dtInicioAtividade
    End If
  End Sub

  Public Overrides Function ToString() As String
    Dim cnpjFormatado As String
    Dim cnpjCorrigido As String
    Dim sComplement As String = Nothing
    ' A number that fails NumeroInscricaoValido gets " (INVÁLIDO)" appended. That makes it
    ' non-numeric, so IsNumeric below fails and the text is printed without the mask. The
    ' bracketed representative suffix is only built for valid numbers and is only appended on the
    ' CNPJ root branch.
    If String.IsNullOrEmpty(Empregador.NrInscricao) Then
      cnpjFormatado = "(vazio)"
      cnpjCorrigido = cnpjFormatado
    Else
      cnpjFormatado = Empregador.NrInscricaoArquivo
      cnpjCorrigido = Empregador.NrInscricao
      If Empregador.NumeroInscricaoValido() Then
        sComplement = String.Format("   [{0:000} - {1}]", CodEmpresaRepresentante, NomeEmpresa)
      Else
        cnpjFormatado &= " (INVÁLIDO)"
        cnpjCorrigido &= " (INVÁLIDO)"
      End If
    End If

    If Empregador.TipoInscricao = TiposInscricao.Cpf Then
      Return String.Format(mCpfItemModelo, If(IsNumeric(cnpjCorrigido), CLng(cnpjCorrigido), cnpjCorrigido), CodEmpresa, NomeEmpresa)
    Else
      If EmpregadorRaiz Then
        ' The root line shows the file-form number through the short root mask. Item lines use the
        ' full NrInscricao with the full CNPJ or CPF mask.
        Return String.Format(mCnpjRaizModelo, If(IsNumeric(cnpjFormatado), CLng(cnpjFormatado), cnpjFormatado)) & sComplement
      Else
        Return String.Format(mCnpjItemModelo, If(IsNumeric(cnpjCorrigido), CLng(cnpjCorrigido), cnpjCorrigido), CodEmpresa, NomeEmpresa)
      End If
    End If

  End Function

End Class

Friend Module EmpregadorHelper

  ''' <summary>
  ''' Shows a warning and returns False when no employer has been chosen, so callers can stop early.
  ''' </summary>
  Public Function EmpregadorSelecionado() As Boolean
    If MyApp.EmpregadorSelecionado Is Nothing Then
      MsgBox("É necessário escolher um empregador.", vbExclamation Or vbOKOnly)
      Return False
    Else
      Return True
    End If
  End Function

  Public Sub MontarListaEmpregadores(trvEmpregadores As TreeView)
    Dim rs As AdoNetRecordset
    Dim cnpjAtual As String
    Dim cnpjAnterior As String = String.Empty
    Dim codEmpresaRaiz As Short = 0
    Dim codEmpresa As Short
    Dim empregadorParametros As EmpregadorEmpresas
    Dim nodesAtual As TreeNodeCollection
    Dim node As TreeNode

    ' Ordering by type and number keeps rows that share a registration number next to each other.
    ' The loop relies on this, because it only opens a new group when the key differs from the
    ' previous row's key.
    rs = MyApp.db.ExecuteDataSet("SELECT TpInscEmpr, NrInscEmpr, NatJuridica, Empresa, Nome, InicioAtividade, GrupoEsocial, Simples FROM Empresas" &
                                 String.Format(" WHERE NaoEnviarAoEsocial = {0}", BooleanToDbString(False)) &
                                 " ORDER BY TpInscEmpr, NrInscEmpr, Matriz, Empresa",
                                 True)
    trvEmpregadores.Nodes.Clear()
    Do Until rs.EOF
      codEmpresa = rs("Empresa")
      Dim empregador = ObterEmpregador(rs("TpInscEmpr"), rs("NrInscEmpr"), rs("NatJuridica"))
      cnpjAtual = empregador.NrInscricaoArquivo
      ' Every row with an empty number falls under one shared "vazio_raiz" group. Since cnpjAtual is
      ' never empty, the first row always opens a group and sets empregadorParametros.
      If cnpjAtual.Length = 0 Then
        cnpjAtual = "vazio_raiz"
        ' On every empty-number row this sets the representative code to that row's own company.
        ' Rows that continue the shared empty group therefore carry their own code rather than the
        ' code of the group's first row.
        codEmpresaRaiz = codEmpresa
      End If
      If cnpjAtual <> cnpjAnterior Then
        cnpjAnterior = cnpjAtual
        codEmpresaRaiz = codEmpresa
        ' The group's root object always gets company code 0, so EmpregadorRaiz is True. Its
        ' representative is the first company in the group's order.
        empregadorParametros = New EmpregadorEmpresas(rs("TpInscEmpr"), rs("NrInscEmpr"), rs("NatJuridica"), codEmpresaRaiz, 0, rs("Nome"), rs("InicioAtividade"), rs("GrupoEsocial"), rs("Simples"))
        ' CPF groups get no parent node. Their rows are added straight at the top level, but the
        ' root object is still created and still collects the group's company codes.
        If empregadorParametros.Empregador.TipoInscricao = TiposInscricao.Cpf Then
          nodesAtual = trvEmpregadores.Nodes
        Else
          node = trvEmpregadores.Nodes.Add(cnpjAtual, empregadorParametros.ToString())
          node.Tag = empregadorParametros
          nodesAtual = node.Nodes
        End If
      End If
      Dim empregadorItem As New EmpregadorEmpresas(rs("TpInscEmpr"), rs("NrInscEmpr"), rs("NatJuridica"), codEmpresaRaiz, codEmpresa, rs("Nome"), rs("InicioAtividade"),
                                                        rs("GrupoEsocial"), rs("Simples"))
      If empregadorItem.Empregador.NrInscricao.Length = 0 Then
        ' Rows without a number get the key "vazio_" plus the current child count, so their keys
        ' differ within the same collection.
        node = nodesAtual.Add(String.Format("vazio_{0}", nodesAtual.Count), empregadorItem.ToString())
      Else
        node = nodesAtual.Add(empregadorItem.Empregador.NrInscricao, empregadorItem.ToString())
      End If
      node.Tag = empregadorItem
      empregadorItem.ListaEmpresasEmpregador.Add(codEmpresa)
      ' The item list holds only the item's own company code. The root's list collects the codes
      ' of every row in the group.
      empregadorParametros.ListaEmpresasEmpregador.Add(codEmpresa)
      If empregadorItem.Empregador.TipoInscricao = TiposInscricao.Cpf Then
        'Para CPF, todas as empresas são automaticamente selecionadas.
        empregadorItem.ListaEmpresasSelecionadas.Add(codEmpresa)
      End If

      rs.MoveNext()
    Loop
    rs.CloseRecordset()

  End Sub

  ''' <summary>
  ''' Every IdeEmpregador in this module is built here, from the raw type code, number and legal
  ''' nature.
  ''' </summary>
  Public Function ObterEmpregador(tipoInscricao As Short, nrInscricao As String, naturezaJuridicaComHifen As String) As IdeEmpregador
    Return New IdeEmpregador(tipoInscricao, nrInscricao, naturezaJuridicaComHifen)
  End Function

  ''' <summary>
  ''' Takes the first 9 digits of a 14-digit CAEPF and appends two mod-11 check digits; any other
  ''' length yields an empty string.
  ''' </summary>
  Private Function ExtrairCpf(caepf As String) As String
    Dim i, d As Integer, s As Integer, s2 As Integer
    caepf = Helpers.FiltrarNumeros(caepf)
    If Len(caepf) <> 14 Then Return String.Empty
    Dim cpf As String = caepf.Substring(0, 9)
    s = 0
    ' The first check digit weights the 9 digits from 10 down to 2. For example, a sum of 162
    ' gives 1620 Mod 11 = 3, which becomes the tenth digit; a remainder of 10 becomes 0.
    For i = 1 To 9
      d = Integer.Parse(cpf.Substring(i - 1, 1))
      s += (d * (11 - i))
    Next
    s2 = ((s * 10) Mod 11)
    If s2 = 10 Or s2 = 11 Then s2 = 0
    cpf &= s2.ToString

    s = 0
    ' The second check digit repeats the step over all 10 digits with weights 11 down to 2.
    For i = 1 To 10
      d = Integer.Parse(cpf.Substring(i - 1, 1))
      s += (d * (12 - i))
    Next
    s2 = ((s * 10) Mod 11)
    If s2 = 10 Or s2 = 11 Then s2 = 0
    cpf &= s2.ToString
    Return cpf
  End Function

End Module
