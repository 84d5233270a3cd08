''' <summary>
''' The INI file of settings and recent files (CAdmINI, CRecentes) and the file checks of modFiles,
''' through the kernel32 stand-in that the build puts beside the tests.
''' </summary>
Public Class ArquivosIniTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own folder under the temp path, named by a new Guid without
    ''' hyphens, so tests never share an INI file.
    ''' </summary>
    Private ReadOnly pasta As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))

    Public Sub New()
        IO.Directory.CreateDirectory(pasta)
    End Sub

    ''' <summary>
    ''' Deleting with True removes the folder together with the INI and any files the test wrote.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        IO.Directory.Delete(pasta, True)
    End Sub

    <Fact>
    Public Sub CAdmINI_LeOValorGravado_EOPadraoDeUmaChaveAusente()
        Dim ini As New CAdmINI With {.NomeArquivo = pasta & "\Welralix.ini", .NomeSecao = "Seleção"}
        ini.GravarValorString("Lista Horários", "1,3")
        ini.GravarValorLong("Tipo Seleção", 2)

        Assert.Equal("1,3", ini.ObterValorString("Lista Horários", "x"))
        Assert.Equal(2, ini.ObterValorLong("Tipo Seleção", 255))
        ' "Tipo Intervalo" was never written to the section, so the default 255 comes back.
        Assert.Equal(255, ini.ObterValorLong("Tipo Intervalo", 255))
    End Sub

    <Fact>
    Public Sub CRecentes_GuardaAOrdemEntreDuasAberturas()
        Dim ini = pasta & "\Welralix.ini"
        Dim menu As New Windows.Forms.ToolStripMenuItem
        ' Each file is added through a separate CRecentes instance, and the list is then read
        ' through a third instance and a new menu item.
        Call New CRecentes().Execute(ini, menu, "/dados/Março.mdb")
        Call New CRecentes().Execute(ini, menu, "/dados/Folha.mdb")

        Dim menuNovo As New Windows.Forms.ToolStripMenuItem
        ' Called without a file name, Execute returns the newest entry and lists it first as "&1".
        Assert.Equal("/dados/Folha.mdb", New CRecentes().Execute(ini, menuNovo))
        Assert.Equal({"&1 /dados/Folha.mdb", "&2 /dados/Março.mdb"},
                     menuNovo.DropDownItems.Cast(Of Windows.Forms.ToolStripItem).Select(Function(i) i.Text))
    End Sub

    <Fact>
    Public Sub ArquivoExiste_PastaExiste_DistinguemArquivoPastaEAusente()
        Dim arquivo = IO.Path.Combine(pasta, "base.mdb")
        IO.File.WriteAllText(arquivo, "")

        Assert.True(modFiles.ArquivoExiste(arquivo))
        ' A folder path does not count as a file, and below a file path does not count as a
        ' folder.
        Assert.False(modFiles.ArquivoExiste(pasta))
        Assert.False(modFiles.ArquivoExiste(arquivo & ".nao"))
        Assert.True(modFiles.PastaExiste(pasta))
        Assert.False(modFiles.PastaExiste(arquivo))
        Assert.False(modFiles.PastaExiste(pasta & "\nao"))
    End Sub
End Class
