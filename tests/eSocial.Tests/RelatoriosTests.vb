Imports System.IO
Imports System.Windows.Forms
Imports CrystalDecisions.CrystalReports.Engine

''' <summary>
''' Report dialogs run on a database file made from Schema.sql through the Jet stand-in, as the Relatórios menu opens
''' them; the rows they hand to the report are read back from the Crystal stand-in.
''' </summary>
Public Class RelatoriosTests
    Implements IDisposable

    Private ReadOnly _path As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".mdb")
    Private ReadOnly _db As New AdoNetDatabase

    Public Sub New()
        File.WriteAllBytes(_path, New Byte() {})
        _db.OpenDatabase(DbHelper.JetConnStr(_path))
        _db.ExecuteNonQuery(File.ReadAllText(Path.Combine(Path.GetDirectoryName(Me.GetType().Assembly.Location), "Schema.sql")))
        MyApp.Init(New Form)
        MyApp.OpenedDb(_db, #3/1/2024#, _path, ETipoBd.BdCorrente)
        MyApp.EmpregadorSelecionado = New EmpregadorEmpresas(1, "12345678000195", "206-2", 1, 0, "EMPRESA", #1/1/2000#, 1, "")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each aberto In Application.OpenForms.Cast(Of Form)().ToList()
            aberto.Close()
        Next
        MyApp.ClosedDb()
        _db.CloseDatabase()
        File.Delete(_path)
    End Sub

    Private Function Relatorio(dialogo As RelEventosAceitos, tabela As String) As DataTable
        dialogo.Show()
        dialogo.btnOK.PerformClick()
        Dim viewer = Application.OpenForms.OfType(Of frmCrystalRdcViewer)().Last()
        Return CType(viewer.CRViewer.ReportSource, ReportDocument).Database.Tables(tabela).Data
    End Function

    <Fact>
    Public Sub EventosAceitosERecusadosPeloRecibo()
        _db.ExecuteNonQuery("INSERT INTO EsocialMsgLotes (Ambiente, EmpregadorNrInsc, ProtocoloEnvio, Status) VALUES (1, '12345678', '1.2.202403.0000001', 2)")
        For Each recibo In {"'1.1.0000000000000000001'", "''", "NULL"}
            _db.ExecuteNonQuery("INSERT INTO EsocialMsgEventos (IdEsocialMsgLote, TipoEvento, DataHoraProcessamento, NrRecibo)" &
                                $" VALUES (1, 1200, '2024-03-10 08:00:00', {recibo})")
        Next

        Dim aceitos = Relatorio(New RelEventosAceitos, "eSocial_EventosAceitos_ttx")
        Assert.Equal("1.1.0000000000000000001", aceitos.Rows.Cast(Of DataRow)().Single()("NrRecibo"))
        Assert.Equal(2, Relatorio(New RelEventosRecusados, "eSocial_EventosRecusados_ttx").Rows.Count)
    End Sub

End Class
