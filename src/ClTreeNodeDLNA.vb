''' <summary>
''' Root node of one media server in TvwDlna, made from its Browse action node.
''' </summary>
Public Class ClTreeNodeDLNA
    Inherits TreeNode

    ''' <summary>
    ''' The Browse action node; its Parent is the ContentDirectory service node.
    ''' </summary>
    Public BrowseNode As ClTreeNodeUPnPServiceAction

    Public Sub New(ByRef vBrowseNode As ClTreeNodeUPnPServiceAction)
        MyBase.New()
        BrowseNode = vBrowseNode
    End Sub

End Class
