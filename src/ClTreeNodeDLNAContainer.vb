Imports System.Xml

''' <summary>
''' Node for one DIDL-Lite container; a double click browses its children.
''' </summary>
Public Class ClTreeNodeDLNAContainer
    Inherits TreeNode

    Public Id As String

    Public Sub New(ByRef vElement As XmlNode)
        MyBase.New()
        Id = vElement.Attributes.GetNamedItem("id").Value
        Text = ClTreeNodeUPnPService.RechercherValeurNoeud(vElement.ChildNodes, "dc:title")
        ImageIndex = UCUPnPDNLA.IndexImgLTvwDLNA.Container
        SelectedImageIndex = ImageIndex
    End Sub

End Class
