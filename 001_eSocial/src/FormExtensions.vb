''' <summary>
''' Centres a form over its parent's desktop bounds, or over the working area of the child's screen
''' when there is no parent.
''' </summary>
Module FormExtensions

    <System.Runtime.CompilerServices.Extension()> _
    Public Sub CenterForm(child As Form, parent As Form)
        Dim ScreenPos As System.Drawing.Rectangle
        If parent IsNot Nothing Then
            ScreenPos = parent.DesktopBounds
        Else
            ScreenPos = Screen.FromControl(child).WorkingArea
        End If
        ' Manual placement keeps the computed Location from being replaced when the form is shown.
        child.StartPosition = FormStartPosition.Manual
        child.Location = New Point(ScreenPos.X + ((ScreenPos.Width - child.Width) / 2), _
                                     ScreenPos.Y + ((ScreenPos.Height - child.Height) / 2))
    End Sub

End Module
