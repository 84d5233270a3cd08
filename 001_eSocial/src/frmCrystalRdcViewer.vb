Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Windows.Forms
Imports Esocial.Extensions

Friend Class frmCrystalRdcViewer

    Private moReport As ReportDocument

    ''' <summary>
    ''' Disposes the report and the form
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub frmCrystalRdcViewer_FormClosed(sender As Object, _
        e As System.Windows.Forms.FormClosedEventArgs) _
        Handles MyBase.FormClosed

        ' The form owns the report passed to PreviewReport, so callers must not use it after the
        ' window closes.
        moReport.Dispose()

        MyBase.Dispose()

    End Sub

    Private Sub CRViewer_ReportRefresh(source As Object, e As ViewerEventArgs) _
        Handles CRViewer.ReportRefresh

    End Sub

    ''' <summary>
    ''' Shows the report in a preview window
    ''' </summary>
    ''' <param name="reportDoc"></param>
    ''' <param name="windowTitle"></param>
    ''' <param name="owner"></param>
    Public Sub PreviewReport(reportDoc As ReportDocument, windowTitle As String, Optional owner As Form = Nothing)

        Me.Text = windowTitle
        Me.CenterForm(owner)
        ' Shown before the report is attached, so the window appears while the cursor signals
        ' loading.
        Me.Show()

        Cursor.Current = Cursors.AppStarting

        ' Kept so FormClosed can dispose it.
        moReport = reportDoc
        CRViewer.ReportSource = reportDoc
        CRViewer.ParameterFieldInfo = reportDoc.ParameterFields

        Cursor.Current = Cursors.Default

    End Sub

End Class
