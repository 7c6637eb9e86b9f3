Imports Infragistics.Win.UltraWinTree

''' <summary>
''' Marks the node that a dragged selection would be dropped on: the node is drawn in the
''' highlight colours until the highlight moves on or is cleared. Before a node is marked, the
''' tree's owner is asked through QueryStateAllowedForNode whether a drop on it is allowed, and
''' Invalidate asks the owner to repaint the tree. Only drops onto a node are offered, never
''' between nodes.
''' </summary>
Public Class UltraTree_DropHightLight_DrawFilter_Class

    Public Class QueryStateAllowedForNodeEventArgs
        Inherits EventArgs

        Public Node As UltraTreeNode
        Public DropLinePosition As DropLinePositionEnum
        ''' <summary>The positions a drop is allowed at; all unless the handler narrows them.</summary>
        Public StatesAllowed As DropLinePositionEnum = DropLinePositionEnum.All

        Public Sub New(ByVal node As UltraTreeNode, ByVal position As DropLinePositionEnum)
            Me.Node = node
            Me.DropLinePosition = position
        End Sub
    End Class

    Public Event Invalidate As EventHandler
    Public Event QueryStateAllowedForNode(ByVal sender As Object, ByVal e As QueryStateAllowedForNodeEventArgs)

    Public DropHighLightBackColor As Color = SystemColors.Highlight
    Public DropHighLightForeColor As Color = SystemColors.HighlightText

    Private dropHighlightNode As UltraTreeNode
    Private savedBackColor As Color
    Private savedForeColor As Color

    ''' <summary>
    ''' Marks node as the drop target; point is the pointer's position in the tree.
    ''' </summary>
    Public Sub SetDropHighlightNode(ByVal node As UltraTreeNode, ByVal point As Point)
        Dim e As New QueryStateAllowedForNodeEventArgs(node, DropLinePositionEnum.OnNode)
        RaiseEvent QueryStateAllowedForNode(Me, e)
        If (e.StatesAllowed And DropLinePositionEnum.OnNode) = DropLinePositionEnum.None Then
            ClearDropHighlight()
            Exit Sub
        End If
        If node Is dropHighlightNode Then Exit Sub
        RestoreNode()
        dropHighlightNode = node
        savedBackColor = node.Override.NodeAppearance.BackColor
        savedForeColor = node.Override.NodeAppearance.ForeColor
        node.Override.NodeAppearance.BackColor = DropHighLightBackColor
        node.Override.NodeAppearance.ForeColor = DropHighLightForeColor
        RaiseEvent Invalidate(Me, EventArgs.Empty)
    End Sub

    Public Sub ClearDropHighlight()
        If dropHighlightNode Is Nothing Then Exit Sub
        RestoreNode()
        RaiseEvent Invalidate(Me, EventArgs.Empty)
    End Sub

    Private Sub RestoreNode()
        If dropHighlightNode Is Nothing Then Exit Sub
        dropHighlightNode.Override.NodeAppearance.BackColor = savedBackColor
        dropHighlightNode.Override.NodeAppearance.ForeColor = savedForeColor
        dropHighlightNode = Nothing
    End Sub

End Class
