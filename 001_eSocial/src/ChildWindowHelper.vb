' Calls Show(False) on every other visible open form that implements IChildWindow and has the same
' IsTopWindow value as the caller, walking Application.OpenForms by index from the last form to
' the first. The caller itself and hidden forms are skipped.
Option Strict On
Option Explicit On

Friend Class ChildWindowHelper

    Public Shared Sub ShowChildWindow(ByVal caller As IChildWindow)

        Dim i As Integer
        Dim frm As Form
        Dim child As IChildWindow
        Dim topWindow As Boolean

        topWindow = caller.IsTopWindow
        For i = System.Windows.Forms.Application.OpenForms.Count - 1 To 0 Step -1

            frm = System.Windows.Forms.Application.OpenForms.Item(i)
            If (TypeOf frm Is IChildWindow) Then
                If (frm IsNot caller) Then

                    child = CType(frm, IChildWindow)
                    If (frm.Visible) Then
                        If (child.IsTopWindow = topWindow) Then
                            child.Show(False)
                        End If
                    End If
                    child = Nothing

                End If
            End If

        Next i

    End Sub
End Class
