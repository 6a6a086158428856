Option Strict On
Option Explicit On
Option Infer Off

Imports System.Collections.Generic
Imports System.Windows.Forms

''' <summary>
''' Δίνει tracking του node όπου υπάρχει το ποντίκι πάνω από το TreeView.
''' Kάνει invalidate ΜΟΝΟ το node που αλλάζει (performance).
''' </summary>
Friend Module TreeHoverHelper
    Private ReadOnly _hover As New Dictionary(Of TreeView, TreeNode)()

    Public Sub WireTreeHover(ByVal tree As TreeView)
        If tree Is Nothing Then Return
        RemoveHandler tree.MouseMove, AddressOf HandleMouseMove
        RemoveHandler tree.MouseLeave, AddressOf HandleMouseLeave

        AddHandler tree.MouseMove, AddressOf HandleMouseMove
        AddHandler tree.MouseLeave, AddressOf HandleMouseLeave
        ' A disposed tree's entry goes with it, so a closed form is not kept alive here.
        AddHandler tree.Disposed, Sub(s As Object, e As EventArgs) _hover.Remove(tree)
    End Sub

    Public Function GetHoveredNode(ByVal tree As TreeView) As TreeNode
        If tree Is Nothing OrElse Not _hover.ContainsKey(tree) Then Return Nothing
        Return _hover(tree)
    End Function

    Private Sub HandleMouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim tv As TreeView = CType(sender, TreeView)
        If tv.IsDisposed Then Return

        Dim newNode As TreeNode = tv.GetNodeAt(e.Location)
        Dim currNode As TreeNode = Nothing
        If _hover.TryGetValue(tv, currNode) Then
            If ReferenceEquals(currNode, newNode) Then Return
            If currNode IsNot Nothing Then tv.Invalidate(currNode.Bounds)
        End If
        _hover(tv) = newNode
        If newNode IsNot Nothing Then tv.Invalidate(newNode.Bounds)
    End Sub

    Private Sub HandleMouseLeave(ByVal sender As Object, ByVal e As EventArgs)
        Dim tv As TreeView = CType(sender, TreeView)
        If tv.IsDisposed Then Return

        Dim currNode As TreeNode = Nothing
        If _hover.TryGetValue(tv, currNode) Then
            _hover(tv) = Nothing
            If currNode IsNot Nothing Then tv.Invalidate(currNode.Bounds)
        End If
    End Sub
End Module
