''' <summary>
''' Report of changes in the tables. Its menu item is hidden and disabled, so the dialog is a plain
''' form with nothing to run.
''' </summary>
Friend Class RelAlteracoesTabelas
    Inherits Form
End Class
