''' <summary>
''' Makes Escape press the btnCancelar of each control added here.
''' </summary>
Friend Class EmpregadorDropDownForm
    Inherits DropDownForm

    Private Sub EmpregadorDropDownForm_ControlAdded(sender As Object, e As ControlEventArgs) Handles Me.ControlAdded
        CancelButton = CType(e.Control.Controls("btnCancelar"), Button)
    End Sub
End Class
