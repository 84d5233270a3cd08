''' <summary>
''' A combo-like box for the tool strip: it shows Text and, when clicked, opens its DropDownForm
''' under itself, holding the panel given to InitializeDropDown, until CloseDropDown.
''' </summary>
Friend Class DropDownControl
    Inherits UserControl

    Public Event DropDown As EventHandler
    Public Event DropDownClosed As EventHandler

    Protected _dropDownForm As DropDownForm

    ''' <summary>
    ''' Moves the designer's panel into a new T; the control itself keeps only the closed caption.
    ''' </summary>
    Protected Sub InitializeDropDown(Of T As {DropDownForm, New})(conteudo As Control)
        _dropDownForm = New T
        Controls.Remove(conteudo)
        conteudo.Location = Point.Empty
        _dropDownForm.ClientSize = conteudo.Size
        _dropDownForm.Controls.Add(conteudo)
        BorderStyle = BorderStyle.FixedSingle
        BackColor = SystemColors.Window
        Size = New Size(0, Font.Height + 6)
    End Sub

    Protected Sub CloseDropDown()
        ' Ends the modal loop of ShowDialog in OnClick.
        _dropDownForm.DialogResult = DialogResult.OK
    End Sub

    Protected Overrides Sub OnClick(e As EventArgs)
        MyBase.OnClick(e)
        RaiseEvent DropDown(Me, EventArgs.Empty)
        _dropDownForm.Location = PointToScreen(New Point(0, Height))
        _dropDownForm.ShowDialog(FindForm())
        RaiseEvent DropDownClosed(Me, EventArgs.Empty)
    End Sub

    Protected Overrides Sub OnTextChanged(e As EventArgs)
        MyBase.OnTextChanged(e)
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim seta As New Rectangle(ClientSize.Width - 17, 0, 17, ClientSize.Height)
        TextRenderer.DrawText(e.Graphics, Text, Font, New Rectangle(2, 0, seta.Left - 2, ClientSize.Height), ForeColor,
                              TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
        ControlPaint.DrawComboButton(e.Graphics, seta, ButtonState.Flat)
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso _dropDownForm IsNot Nothing Then _dropDownForm.Dispose()
        MyBase.Dispose(disposing)
    End Sub
End Class

''' <summary>
''' The captionless window a DropDownControl opens; subclasses wire Enter and Esc to the
''' panel's buttons when it is added.
''' </summary>
Friend Class DropDownForm
    Inherits Form

    Public Sub New()
        FormBorderStyle = FormBorderStyle.FixedSingle
        ControlBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.Manual
    End Sub
End Class
