''' <summary>
''' Status window for a long task run on the UI thread: shown without blocking, the caller updates
''' m_strStatusText as the task goes on and closes the window at the end.
''' </summary>
Friend Class frmStatusProgresso

    Public Enum EShowOptions
        soShowProgressBar
        soDontShowProgressBar
    End Enum

    ''' <summary>
    ''' The text shown; the window repaints at once, since the caller keeps the UI thread busy.
    ''' </summary>
    Public Property m_strStatusText As String
        Get
            Return lblStatus.Text
        End Get
        Set(value As String)
            lblStatus.Text = value
            Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Shows the window over owner with the title given; modal True blocks until it closes, False
    ''' returns at once.
    ''' </summary>
    Public Overloads Sub ShowDialog(titulo As String, owner As Form, opcoes As EShowOptions, modal As Boolean)
        Text = titulo
        prgProgresso.Visible = (opcoes = EShowOptions.soShowProgressBar)
        If modal Then
            MyBase.ShowDialog(owner)
        Else
            Show(owner)
            Refresh()
        End If
    End Sub

End Class
