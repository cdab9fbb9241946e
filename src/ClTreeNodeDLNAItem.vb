Imports System.Xml

''' <summary>
''' Node for one DIDL-Lite item: a photo, a video or a music, by its upnp:class.
''' </summary>
Public Class ClTreeNodeDLNAItem
    Inherits TreeNode

    Public Id As String
    ''' <summary>
    ''' The media's URL; Nothing until GetUrl finds a res.
    ''' </summary>
    Public Url As String

    Public Sub New(ByRef vElement As XmlNode)
        MyBase.New()
        Id = vElement.Attributes.GetNamedItem("id").Value
        Text = ClTreeNodeUPnPService.RechercherValeurNoeud(vElement.ChildNodes, "dc:title")
        Dim UpnpClass As String = ClTreeNodeUPnPService.RechercherValeurNoeud(vElement.ChildNodes, "upnp:class")
        If UpnpClass.StartsWith("object.item.imageItem") Then
            ImageIndex = UCUPnPDNLA.IndexImgLTvwDLNA.Photo
        ElseIf UpnpClass.StartsWith("object.item.videoItem") Then
            ImageIndex = UCUPnPDNLA.IndexImgLTvwDLNA.video
        ElseIf UpnpClass.StartsWith("object.item.audioItem") Then
            ImageIndex = UCUPnPDNLA.IndexImgLTvwDLNA.Musique
        End If
        SelectedImageIndex = ImageIndex
        GetUrl(vElement)
    End Sub

    ''' <summary>
    ''' Takes the Url from the item element's res, where it has one.
    ''' </summary>
    Public Sub GetUrl(ByRef vElement As XmlNode)
        Dim Res As String = ClTreeNodeUPnPService.RechercherValeurNoeud(vElement.ChildNodes, "res")
        If Res IsNot Nothing Then Url = Res
    End Sub

End Class
