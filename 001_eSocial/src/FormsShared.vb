' Places a pop-up form beside a control, or beside a rectangle inside one, in screen coordinates:
' it opens below the anchor, moves above it when it would pass the bottom limit, and is clamped at
' zero. Both placement routines use the same limits, and a helper escapes or unescapes ampersands
' in display text.
Option Explicit On
Option Infer On

Friend Module FormsShared
    'poe as janela em posicao relativamente a um control sem ultrapassar limites da tela
    Public Sub PosicionarJanela(controle As Control, janela As Form, Optional alinharPelaDireita As Boolean = False)
        Dim x, y, sw, spacing, maxHeight, maxWidth As Integer
        Dim LP As Point

        ' Location is relative to the parent, so the parent converts it to screen coordinates.
        LP = controle.Parent.PointToScreen(controle.Location)

        x = LP.X
        y = LP.Y

        If alinharPelaDireita Then
            ' Lines up the right edges: a 100-wide control and a 300-wide form move x left by 200.
            x += controle.Width - janela.Width
        End If

        sw = y + controle.Height
        spacing = 2

        maxWidth = SystemInformation.VirtualScreen.Width
        maxHeight = SystemInformation.VirtualScreen.Height

        Dim totalWidth = 0
        Dim totalHeight = 0

        ' The virtual-screen size is kept only where it equals the summed working areas; with two
        ' 1920x1080 screens side by side, width stays 3840 but height falls back to this monitor's
        ' working area.
        For Each scr In Screen.AllScreens
            totalWidth += scr.WorkingArea.Width
            totalHeight += scr.WorkingArea.Height
        Next

        If maxWidth <> totalWidth Then
            maxWidth = Screen.FromControl(controle).WorkingArea.Width
        End If

        If maxHeight <> totalHeight Then
            maxHeight = Screen.FromControl(controle).WorkingArea.Height
        End If

        ' A right-aligned form only gets the left clamp below.
        If Not alinharPelaDireita Then
            If x + janela.Width > maxWidth Then
                x = maxWidth - janela.Width - 1
            End If
        End If

        If x < 0 Then
            x = 0
        End If

        If sw + janela.Height > maxHeight Then
            ' Flips the form above the anchor, leaving a 2-pixel gap.
            sw = (y - janela.Height) - spacing
        End If

        If sw < 0 Then
            sw = 0
        End If

        ' Only the location changes, so the zero size is ignored.
        janela.SetBounds(x, sw, 0, 0, BoundsSpecified.Location)
    End Sub
    Public Sub PosicionarJanelaBase(bounds As Rectangle, parent As Control, janela As Form, Optional alinharPelaDireita As Boolean = False)
        Dim x, y, sw, spacing, maxHeight, maxWidth As Integer
        Dim LP As Point

        ' The bounds are relative to parent, so adding parent.Location moves them into the
        ' grandparent's space before converting.
        LP = bounds.Location + parent.Location
        LP = parent.Parent.PointToScreen(LP)

        x = LP.X
        y = LP.Y

        If alinharPelaDireita Then
            x += bounds.Width - janela.Width
        End If

        sw = y + bounds.Height
        spacing = 2

        maxWidth = SystemInformation.VirtualScreen.Width
        maxHeight = SystemInformation.VirtualScreen.Height

        Dim totalWidth = 0
        Dim totalHeight = 0

        For Each scr In Screen.AllScreens
            totalWidth += scr.WorkingArea.Width
            totalHeight += scr.WorkingArea.Height
        Next

        If maxWidth <> totalWidth Then
            maxWidth = Screen.GetWorkingArea(parent).Width
        End If

        If maxHeight <> totalHeight Then
            maxHeight = Screen.GetWorkingArea(parent).Height
        End If

        If Not alinharPelaDireita Then
            If x + janela.Width > maxWidth Then
                x = maxWidth - janela.Width - 1
            End If
        End If

        If x < 0 Then
            x = 0
        End If

        If sw + janela.Height > maxHeight Then
            sw = (y - janela.Height) - spacing
        End If

        If sw < 0 Then
            sw = 0
        End If

        janela.SetBounds(x, sw, 0, 0, BoundsSpecified.Location)
    End Sub

    Public Function HandleAmpersand(text As String, toScreen As Boolean) As String
        If toScreen Then
            ' Windows Forms shows a single & as a mnemonic underline, so it is doubled for
            ' display.
            Return Replace(text, "&", "&&")
        Else
            Return Replace(text, "&&", "&")
        End If
    End Function

End Module
