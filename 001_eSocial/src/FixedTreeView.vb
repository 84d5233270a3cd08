Partial Public Class FixedTreeView

    Private Const WM_LBUTTONDBLCLK As Integer = &H203

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        If m.Msg = WM_LBUTTONDBLCLK Then
            'Get the point where the event was produced, based on the received Message
            Dim loc As Point = PointToClient(MousePosition)
            Dim hInfo As TreeViewHitTestInfo = HitTest(loc)
            ' Double-clicks on the state image (checkbox) are consumed here and never reach the
            ' base TreeView; elsewhere they pass through.
            If (hInfo.Location = TreeViewHitTestLocations.StateImage) Then
                m.Result = IntPtr.Zero
                Exit Sub
            End If
        End If
        MyBase.WndProc(m)
    End Sub

End Class
