Namespace Global.Telbebex.Nomenclatures

    ''' <summary>
    ''' Tree of the nomenclature groups. With DrawMode OwnerDrawText it draws the node texts itself,
    ''' keeping the selected node highlighted while the tree has no focus.
    ''' </summary>
    Public Class MITreeView
        Inherits TreeView

        Protected Overrides Sub OnDrawNode(ByVal e As DrawTreeNodeEventArgs)
            Dim selected As Boolean = (e.State And TreeNodeStates.Selected) = TreeNodeStates.Selected
            Dim nodeFont As Font = If(e.Node.NodeFont, Me.Font)
            Dim textColor As Color = If(selected, SystemColors.HighlightText, If(e.Node.ForeColor.IsEmpty, Me.ForeColor, e.Node.ForeColor))

            If selected Then
                e.Graphics.FillRectangle(SystemBrushes.Highlight, e.Bounds)
            End If
            TextRenderer.DrawText(e.Graphics, e.Node.Text, nodeFont, e.Bounds, textColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.NoPrefix)
            MyBase.OnDrawNode(e)
        End Sub

    End Class

End Namespace
