''' <summary>
''' Displays a TernaryExpression as a tree in tvExpression, with one node per expression or element.
''' On load it shows only the default expression's three contents: the condition at the root and the
''' two results as its children.
''' </summary>
Public Class ExpressionBuilder

    Private tx As New TernaryExpression

    Private Sub ExpressionBuilder_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim rn As TreeNode

        rn = tvExpression.Nodes.Add(tx.Element1.Content.ToString())
        rn.Nodes.Add(tx.Element2.Content.ToString())
        rn.Nodes.Add(tx.Element3.Content.ToString())
    End Sub

    Private Sub BuildTree()
        Dim rn As TreeNode

        'Note that the root node will always be a formula
        tvExpression.Nodes.Clear()
        rn = tvExpression.Nodes.Add(tx.Element1.Content.ToString())
        ' Each node's Tag keeps the TernaryExpression or TernaryElement it was built from, so a
        ' selected node can be traced back to the object it shows.
        rn.Tag = tx
        If TypeOf tx.Element2.Content Is TernaryExpression Then
            AddExpressionNode(rn, CType(tx.Element2.Content, TernaryExpression))
        Else
            AddElementNode(rn, tx.Element2)
        End If
        If TypeOf tx.Element3.Content Is TernaryExpression Then
            AddExpressionNode(rn, CType(tx.Element3.Content, TernaryExpression))
        Else
            AddElementNode(rn, tx.Element3)
        End If
    End Sub

    ''' <summary>
    ''' Recurses through nested expressions. The new node's text is the nested condition, and its
    ''' two children are built the same way, so the tree's depth follows the nesting depth.
    ''' </summary>
    Private Function AddExpressionNode(tn As TreeNode, elm As TernaryExpression)
        Dim rn As TreeNode

        'Note that Elements 2 and 3 for an exression can be either a TernaryExression or TernaryElement
        rn = tn.Nodes.Add(elm.Element1.Content.ToString())
        rn.Tag = elm
        If TypeOf elm.Element2.Content Is TernaryExpression Then
            AddExpressionNode(rn, CType(elm.Element2.Content, TernaryExpression))
        Else
            AddElementNode(rn, elm.Element2)
        End If
        If TypeOf elm.Element3.Content Is TernaryExpression Then
            AddExpressionNode(rn, CType(elm.Element3.Content, TernaryExpression))
        Else
            AddElementNode(rn, elm.Element3)
        End If
    End Function

    Private Sub AddElementNode(tn As TreeNode, elm As TernaryElement)
        Dim rn As TreeNode

        rn = tn.Nodes.Add(elm.Content)
        rn.Tag = elm
    End Sub

End Class
