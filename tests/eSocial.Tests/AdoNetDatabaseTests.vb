Imports System.IO

''' <summary>
''' A database file made from 001's Schema.sql through the Jet stand-in, opened as the program opens a Jet file
''' (DbHelper.JetConnStr; the provider comes from the JetProviderInvariantName setting in App.config).
''' </summary>
Public Class AdoNetDatabaseTests
    Implements IDisposable

    Private ReadOnly _path As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".mdb")
    Private ReadOnly _db As New AdoNetDatabase

    Public Sub New()
        File.WriteAllBytes(_path, New Byte() {})
        _db.OpenDatabase(DbHelper.JetConnStr(_path))
        _db.ExecuteNonQuery(File.ReadAllText(Path.Combine(Path.GetDirectoryName(Me.GetType().Assembly.Location), "Schema.sql")))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _db.CloseDatabase()
        File.Delete(_path)
    End Sub

    <Fact>
    Public Sub AbreEExecutaComLeitoresAbertos()
        Dim monitor = _db.ExecuteReader("SELECT * FROM Monitor")
        Assert.Equal("1139", monitor.FieldVal("Versao"))
        Assert.Equal(_path, _db.DatabasePathAndName)

        ' The login's steps while the Monitor reader stays open: add a user, read it with a second reader, stamp the access.
        Assert.Equal(1, _db.ExecuteNonQuery("INSERT INTO Usuarios (NomeUsuario, SenhaUsuario) VALUES ('Operador', '')"))
        Dim usuario = _db.ExecuteReader("SELECT * FROM Usuarios WHERE UCase(NomeUsuario)='OPERADOR'")
        Assert.Equal(1, usuario.FieldVal("UsuarioID"))
        Dim acesso As New Date(2024, 3, 5, 14, 7, 9)
        Assert.Equal(1, _db.ExecuteNonQuery("UPDATE Usuarios SET DtUltimoAcesso=" & DbHelper.DateTimeToDBString(acesso) & " WHERE UsuarioID=1"))
        Assert.Equal(acesso, _db.ExecuteScalar("SELECT TOP 1 DtUltimoAcesso FROM Usuarios WHERE DtUltimoAcesso = " & DbHelper.DateTimeToDBString(acesso)))
        Assert.Equal("1139", monitor.FieldVal("Versao"))

        ' A module without its monitor row is off.
        Assert.Null(_db.ExecuteScalar("SELECT Versao FROM PontoMonitor"))
    End Sub

    <Fact>
    Public Sub RecordsetGravavelIncluiAlteraEExclui()
        ' As Security saves a restriction: no identity field named, yet the new key is read after Update.
        Dim rs = _db.ExecuteDataSet("SELECT * FROM UsuariosRestricoes WHERE UsuarioID=1 AND AreaRestricao=2", False, Nothing)
        rs.AddNew()
        rs.FieldVal("UsuarioID") = 1
        rs.FieldVal("AreaRestricao") = 2
        rs.FieldVal("PermitirTodosComExcecao") = True
        rs.Update(False)
        Assert.Equal(1, CInt(rs.FieldVal("UsuarioRestricaoID")))

        ' As the S-2206 marker is replaced: a writable TOP 1 ... ALike ... ORDER BY recordset.
        _db.ExecuteNonQuery("INSERT INTO HistCargosSalarios (FuncionarioID, DataAlteracao, Salario, Motivo) VALUES (7, '2024-03-01 00:00:00', 2500.5, 'COVID 2206 enviando')")
        Dim hist = _db.ExecuteDataSet("SELECT TOP 1 * FROM HistCargosSalarios WHERE FuncionarioID = 7 AND Motivo ALike '%2206 enviando%' ORDER BY DataAlteracao DESC", False, "HistCargosSalariosID")
        hist.Edit()
        hist.FieldVal("Motivo") = "COVID 2206 enviado"
        hist.Update(False)
        Assert.Equal("COVID 2206 enviado", _db.ExecuteScalar("SELECT Motivo FROM HistCargosSalarios WHERE HistCargosSalariosID = 1"))

        rs.Delete()
        Assert.Equal(0, _db.ExecuteScalar("SELECT COUNT(*) FROM UsuariosRestricoes"))
    End Sub
End Class
