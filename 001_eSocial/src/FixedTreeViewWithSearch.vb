Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Welralix.Sped.Esocial.Reinf

''' <summary>
''' Owner-drawn tree that finds nodes by case-insensitive substring and paints each match on yellow.
''' mSearchText is shared by the search methods and the drawing code, so a new search changes how
''' every node is painted.
''' </summary>
Public Class FixedTreeViewWithSearch
    Inherits FixedTreeView
    Private mSearchText As String
    Sub New()
        ' OwnerDrawText raises DrawNode for each node's text, and the handler below paints it.
        DrawMode = TreeViewDrawMode.OwnerDrawText
    End Sub
    ''' <summary>
    ''' Collapses the tree and searches from the first node. With empty text no node is tested, the
    ''' first node is selected and False is returned.
    ''' </summary>
    Public Function Search(text As String) As Boolean
        Me.CollapseAll()
        mSearchText = text
        Return FindText(Nothing)
    End Function

    ''' <summary>
    ''' Continues after the selected node. Before any Search it returns False.
    ''' </summary>
    Public Function SearchNext() As Boolean
        If mSearchText Is Nothing Then
            Return False
        End If
        Return FindText(Me.SelectedNode)
    End Function

    ''' <summary>
    ''' Walks nodes in pre-order from the start node. A continued search that reaches the end
    ''' restarts once from the top. If no node matches, the first node is selected and False is
    ''' returned.
    ''' </summary>
    Private Function FindText(node As TreeNode) As Boolean
        If Me.Nodes.Count = 0 Then
            Return False
        End If
        Dim searchNextEvent = False
        Dim textFound = False
        If node Is Nothing Then
            If mSearchText.Length > 0 Then
                node = Me.Nodes(0)
            End If
        Else
            searchNextEvent = True
            node = NextNodeInTreeHierarchy(node)
        End If
        Do While node IsNot Nothing
            textFound = node.Text.IndexOf(mSearchText, 0, StringComparison.CurrentCultureIgnoreCase) >= 0
            If textFound Then
                Exit Do
            End If
            node = NextNodeInTreeHierarchy(node)
        Loop
        If node Is Nothing Then
            If searchNextEvent Then
                ' Recursing with Nothing rescans the whole tree from the first node, including
                ' nodes before the previous selection. On that pass searchNextEvent is False, so
                ' the recursion stops there.
                Return FindText(node)
            End If
            node = Me.Nodes(0)
        End If
        Me.SelectedNode = node
        node.EnsureVisible()
        If textFound Then
            node.Expand()
        End If
        Return textFound
    End Function

    ''' <summary>
    ''' Pre-order successor: the first child, else the next sibling, else the next sibling of the
    ''' nearest ancestor that has one. For A with children A1 and A2 followed by B, the successor of
    ''' A2 is B.
    ''' </summary>
    Private Function NextNodeInTreeHierarchy(node As TreeNode) As TreeNode
        If NodeHasChildren(node) Then
            Return node.Nodes(0)
        ElseIf node.NextNode IsNot Nothing Then
            Return node.NextNode
        ElseIf node.Parent IsNot Nothing Then
            Dim parentNode = node.Parent
            Do While parentNode IsNot Nothing AndAlso parentNode.NextNode Is Nothing
                parentNode = parentNode.Parent
            Loop
            Return If(parentNode Is Nothing, Nothing, parentNode.NextNode)
        Else
            Return Nothing
        End If
    End Function

    Private Function NodeHasChildren(node As TreeNode) As Boolean
        Return node.Nodes IsNot Nothing AndAlso node.Nodes.Count > 0
    End Function

    Private Sub FixedTreeViewWithSearch_DrawNode(sender As Object, e As DrawTreeNodeEventArgs) Handles Me.DrawNode
        If e.Node.Bounds.IsEmpty Then
            Return
        End If
        ' Uses the node's own ForeColor when set, otherwise the tree's.
        DrawTextWithHighlightedParts(e.Graphics, e.Bounds, e.Node.Text, If(e.Node.ForeColor <> Color.Empty, e.Node.ForeColor, e.Node.TreeView.ForeColor), (e.State And TreeNodeStates.Selected) <> 0)
    End Sub

    Private Sub DrawTextWithHighlightedParts(g As Graphics, nodeBounds As Rectangle, nodeText As String, nodeDefaultForeColor As Color, nodeIsSelected As Boolean)
        Dim textSize = GetTextSize(g, nodeText)
        Dim location = nodeBounds.Location
        ' Centers the text inside the bounds. With a bounds width of 100 and a text width of 60,
        ' drawing starts 20 pixels right.
        location.Offset(((nodeBounds.Width - textSize.Width) \ 2), 0)
        For Each part In DivideText(nodeText)
            Dim text = part.Item1
            Dim textFound = part.Item2
            ' In a focused, selected node, plain parts use HighlightText while matched parts keep
            ' the default color, which stays readable on yellow.
            Dim foreColor = If(nodeIsSelected And Me.Focused, If(textFound, nodeDefaultForeColor, SystemColors.HighlightText), nodeDefaultForeColor)
            Dim backColor As Color = If(textFound, Color.Yellow, Nothing)
            textSize = GetTextSize(g, text)
            DrawText(g, text, location, foreColor, backColor)
            location.Offset(textSize.Width, 0)
        Next
    End Sub

    ''' <summary>
    ''' Splits text into plain and matched pieces in order. Searching "ab" in "xabyab" gives
    ''' ("x",False), ("ab",True), ("y",False), ("ab",True). Matched pieces are cut from the node
    ''' text, so they keep the node's casing.
    ''' </summary>
    Private Function DivideText(text As String) As List(Of Tuple(Of String, Boolean))
        Dim parts As New List(Of Tuple(Of String, Boolean))()
        If String.IsNullOrEmpty(mSearchText) OrElse String.IsNullOrEmpty(text) Then
            parts.Add(Tuple.Create(text, False))
        Else
            Dim prevIndexOfSearchText As Integer = 0
            Do
                Dim indexOfSearchText = text.IndexOf(mSearchText, prevIndexOfSearchText, StringComparison.CurrentCultureIgnoreCase)
                If indexOfSearchText < 0 Then
                    ' With no further match, the rest of the text becomes the last plain piece.
                    indexOfSearchText = text.Length
                End If
                If indexOfSearchText > 0 Then
                    Dim partText = text.Substring(prevIndexOfSearchText, indexOfSearchText - prevIndexOfSearchText)
                    parts.Add(Tuple.Create(partText, False))
                    If indexOfSearchText >= text.Length Then
                        Exit Do
                    End If
                End If
                prevIndexOfSearchText = indexOfSearchText
                Dim searchText = text.Substring(prevIndexOfSearchText, mSearchText.Length)
                prevIndexOfSearchText += mSearchText.Length
                parts.Add(Tuple.Create(searchText, True))
                If prevIndexOfSearchText >= text.Length Then
                    Exit Do
                End If
            Loop
        End If
        Return parts
    End Function
    'TextRenderer class is the recommended way to draw text
    Private Function GetTextSize(g As Graphics, text As String) As Size
        ' NoPadding is used both here and in DrawText, so summed piece widths line up with where
        ' each piece is drawn.
        Return TextRenderer.MeasureText(g, text, Me.Font, Size.Empty, TextFormatFlags.NoPadding)
    End Function

    Private Sub DrawText(g As Graphics, text As String, location As Point, foreColor As Color, backColor As Color)
        TextRenderer.DrawText(g, text, Me.Font, location, foreColor, backColor, TextFormatFlags.NoPadding)
    End Sub
End Class
