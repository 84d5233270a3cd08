' Loads a Crystal Reports file and prepares it for display. The main report and its subreports can
' be pointed at a file location or at one SQL Server connection, and parameters, formula text and
' in-memory tables can be set on it before a viewer form shows it. OpenReport must run first
' because every other member works on the report it creates; it also clears any SQL Server
' settings, so SetSqlServerInfo has to follow it and come before ChangeTablesLocation.
' CrystalDataObjectHelper builds a DataTable from field definitions and 2-D arrays, and
' SetTableDataSource unwraps it into that table.
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Class CrystalHelper
    Private mstrReportFileName As String
    ''' <summary>
    ''' Set only by OpenReport; the other instance members dereference it without a check.
    ''' </summary>
    Private moCrReport As ReportDocument
    ''' <summary>
    ''' Nothing selects per-table file relocation in SetTablesLocation; otherwise this connection
    ''' replaces every table's connection.
    ''' </summary>
    Private _sqlConnectionInfo As ConnectionInfo

    Public Shared Sub ShowReportDialog(reportForm As Form, Optional owner As Form = Nothing)
        ' OK sets the dialog's result after its Click handler has run: Mono closes a modal form as soon
        ' as a button's DialogResult is set, before the handler.
        For Each ok In reportForm.Controls.OfType(Of Button)().Where(Function(b) b.DialogResult = DialogResult.OK).ToList()
            ok.DialogResult = DialogResult.None
            AddHandler ok.Click, Sub() reportForm.DialogResult = DialogResult.OK
        Next
        reportForm.ShowDialog(owner)

        ' After the modal dialog closes, the most recently opened form is brought to the front if
        ' it is a report viewer.
        Dim form = Application.OpenForms.Item(Application.OpenForms.Count - 1)
        If TypeOf form Is frmCrystalRdcViewer Then form.Activate()
    End Sub

    Public Function OpenReport(FileName As String) As ReportDocument
        mstrReportFileName = FileName
        ' Cleared so a SQL Server connection set for a previous report does not carry over to this
        ' one.
        _sqlConnectionInfo = Nothing
        moCrReport = New ReportDocument()
        moCrReport.Load(mstrReportFileName)
        Return moCrReport
    End Function

    ''' <summary>
    ''' Only records the connection; nothing changes until ChangeTablesLocation applies it. With
    ''' integrated security no user ID or password is copied.
    ''' </summary>
    Public Sub SetSqlServerInfo(connectionString As String)
        Dim connection = New SqlConnectionStringBuilder(connectionString)
        _sqlConnectionInfo = New ConnectionInfo()
        _sqlConnectionInfo.ServerName = connection.DataSource
        _sqlConnectionInfo.DatabaseName = connection.InitialCatalog
        If connection.IntegratedSecurity Then
            _sqlConnectionInfo.IntegratedSecurity = True
        Else
            _sqlConnectionInfo.UserID = connection.UserID
            _sqlConnectionInfo.Password = connection.Password
        End If
    End Sub

    ''' <summary>
    ''' Only subreport objects placed directly in the main report's sections are relocated. Passing
    ''' False leaves subreports at their stored locations.
    ''' </summary>
    Public Sub ChangeTablesLocation(DBLocation As String, Optional ChangeSubreports As Boolean = True)
        SetTablesLocation(moCrReport, DBLocation)
        If Not ChangeSubreports Then Return
        Dim section As Section
        Dim sectionObj As ReportObject
        Dim subreportObj As SubreportObject
        Dim crSubReport As ReportDocument
        For Each section In moCrReport.ReportDefinition.Sections
            For Each sectionObj In section.ReportObjects
                If sectionObj.Kind = ReportObjectKind.SubreportObject Then
                    subreportObj = CType(sectionObj, SubreportObject)
                    crSubReport = subreportObj.OpenSubreport(subreportObj.SubreportName)
                    SetTablesLocation(crSubReport, DBLocation)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' TableIndex is an Object, so the Tables.Item overload is chosen at run time from the value
    ''' passed in.
    ''' </summary>
    Public Function GetReportTable(TableIndex As Object) As Table
        Return GetTable(moCrReport, TableIndex)
    End Function

    ''' <summary>
    ''' A string is opened as a subreport of the main report by name. Any other value must already
    ''' be a ReportDocument, or the cast throws.
    ''' </summary>
    Public Function GetSubreportTable(Subreport As Object, TableIndex As Object) As Table
        Dim crSubrp As ReportDocument
        If TypeOf Subreport Is String Then
            crSubrp = moCrReport.OpenSubreport(CType(Subreport, String))
        Else
            crSubrp = CType(Subreport, ReportDocument)
        End If
        Return GetTable(crSubrp, TableIndex)
    End Function

    Public Sub SetParameter(ParameterIndex As Object, ParameterValue As Object)
        moCrReport.SetParameterValue(ParameterIndex, ParameterValue)
    End Sub

    Public Sub SetFormula(FormulaIndex As Object, FormulaText As String)
        Dim oFormula As FormulaFieldDefinition = moCrReport.DataDefinition.FormulaFields.Item(FormulaIndex)
        oFormula.Text = FormulaText
    End Sub

    ''' <summary>
    ''' Table may be a Table object or an index into the main report's tables. A
    ''' CrystalDataObjectHelper is replaced by its DataTable; any other source is passed through
    ''' unchanged.
    ''' </summary>
    Public Sub SetTableDataSource(Table As Object, DataSource As Object)
        Dim oTable As Table
        If TypeOf Table Is Table Then
            oTable = CType(Table, Table)
        Else
            oTable = GetReportTable(Table)
        End If
        If TypeOf DataSource Is CrystalDataObjectHelper Then
            oTable.SetDataSource(CType(DataSource, CrystalDataObjectHelper).DataTable())
        Else
            oTable.SetDataSource(DataSource)
        End If
    End Sub

    Public Sub SetSubreportTableDataSource(Subreport As Object, TableIndex As Object, DataSource As Object)
        SetTableDataSource(GetSubreportTable(Subreport, TableIndex), DataSource)
    End Sub

    ''' <summary>
    ''' Grows the ByRef array by one slot per subreport found. For example, two subreports give a
    ''' two-element array (indexes 0 and 1) and True. With none, the array stays Nothing and the
    ''' result is False.
    ''' </summary>
    Public Function GetSubreportsNames(ByRef SubreportsNames() As String) As Boolean
        SubreportsNames = Nothing

        Dim lngSubrpts As Integer
        Dim section As Section
        Dim sectionObj As Object
        Dim subreportObj As SubreportObject
        For Each section In moCrReport.ReportDefinition.Sections
            For Each sectionObj In section.ReportObjects
                If sectionObj.Kind = ReportObjectKind.SubreportObject Then
                    subreportObj = CType(sectionObj, SubreportObject)
                    ReDim Preserve SubreportsNames(lngSubrpts)
                    SubreportsNames(lngSubrpts) = subreportObj.SubreportName
                    lngSubrpts += 1
                End If
            Next
        Next

        Return (lngSubrpts > 0)
    End Function

    Public Sub PreviewReport(windowTitle As String, Optional owner As Form = Nothing)
        Dim viewer = New frmCrystalRdcViewer()
        viewer.PreviewReport(moCrReport, windowTitle, owner)
        ' Paints the viewer before activating it.
        viewer.Refresh()
        viewer.Activate()
    End Sub

    Private Function GetTable(CrReport As ReportDocument, TableIndex As Object) As Table
        Return CrReport.Database.Tables.Item(TableIndex)
    End Function

    ''' <summary>
    ''' Tables whose server name ends in .ttx keep their connection. Every other table has its
    ''' log-on info edited and then pushed back with ApplyLogOnInfo.
    ''' </summary>
    Private Sub SetTablesLocation(report As ReportDocument, dbLocation As String)
        Dim table As Table
        Dim logOnInfo As TableLogOnInfo
        For Each table In report.Database.Tables
            Dim tableServerName = table.LogOnInfo.ConnectionInfo.ServerName
            If Not tableServerName.EndsWith(".ttx", StringComparison.CurrentCultureIgnoreCase) Then 'Não trocar por SETOR (nome do arquivo de resumo)
                logOnInfo = table.LogOnInfo

                ' Once SetSqlServerInfo has run, every table gets the same SQL Server connection
                ' and dbLocation is ignored, including the Welralix.lst special case below.
                If _sqlConnectionInfo IsNot Nothing Then
                    logOnInfo.ConnectionInfo = _sqlConnectionInfo
                Else
                    ' Welralix.lst always points to the system folder, whatever dbLocation is
                    ' passed.
                    If tableServerName.EndsWith("Welralix.lst", StringComparison.CurrentCultureIgnoreCase) Then
                        logOnInfo.ConnectionInfo.ServerName = MyApp.CombinarPastaSistema("Welralix.lst")
                    Else
                        logOnInfo.ConnectionInfo.ServerName = dbLocation
                    End If
                    logOnInfo.ConnectionInfo.UserID = "Admin"
                    logOnInfo.ConnectionInfo.Password = ""
                End If

                table.ApplyLogOnInfo(logOnInfo)
            End If
        Next
    End Sub
End Class

''' <summary>
''' Collects columns first through AddField, then rows, into one DataTable that a report table can
''' use as its data source.
''' </summary>
Class CrystalDataObjectHelper
    Private _data As DataTable

    Public Sub New()
        _data = New DataTable()
    End Sub

    ''' <summary>
    ''' Always returns True; a failed add, such as a duplicate column name, surfaces as an exception
    ''' from Columns.Add.
    ''' </summary>
    Public Function AddField(FieldName As String, FieldType As Type) As Boolean
        _data.Columns.Add(FieldName, FieldType)
        Return True
    End Function

    ''' <summary>
    ''' The first dimension is rows and the second is columns. Each value goes to the DataRow column
    ''' with the same index, so array column 0 fills the first field added. For example, a (0 To 1,
    ''' 0 To 2) array with three fields adds two rows of three values.
    ''' </summary>
    Public Sub AddRows(RowData(,) As Object)
        Dim lngRowIdx As Integer
        Dim lngColIdx As Integer

        Dim row As DataRow
        Dim lngMin0 = RowData.GetLowerBound(0)
        Dim lngMax0 = RowData.GetUpperBound(0)
        For lngRowIdx = lngMin0 To lngMax0
            row = _data.NewRow
            Dim lngMin1 = RowData.GetLowerBound(1)
            Dim lngMax1 = RowData.GetUpperBound(1)
            For lngColIdx = lngMin1 To lngMax1
                row.Item(lngColIdx) = RowData(lngRowIdx, lngColIdx)
            Next
            _data.Rows.Add(row)
        Next
    End Sub

    ''' <summary>
    ''' Returns the same instance held in _data, so later AddField or AddRows calls change it.
    ''' </summary>
    Public Function DataTable() As DataTable
        Return _data
    End Function
End Class
