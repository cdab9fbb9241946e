Imports System.Xml
Imports UPNPLib

''' <summary>
''' Base of the UPnP tree nodes; made with New alone, it is the root that holds the devices found.
''' </summary>
Public Class ClTreeNodeUPnP
    Inherits TreeNode

#Region "Membres"
    ''' <summary>
    ''' The node's fields, one a line, shown as its tooltip.
    ''' </summary>
    Public MyDisplayString As String
    ''' <summary>
    ''' The description document of a device, the SCPD of a service.
    ''' </summary>
    Public XmlDoc As XmlDocument
#End Region

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Adds one device node per device, each with its services and embedded devices.
    ''' </summary>
    Public Shared Sub BuildDevice(ByVal vDevices As UPnPDevices, ByVal vNodes As TreeNodeCollection)
        For Each vDevice As UPnPDevice In vDevices
            vNodes.Add(New ClTreeNodeUPnPDevice(vDevice))
        Next
    End Sub

    ''' <summary>
    ''' Collects through the whole tree the nodes of type vType whose text is vText.
    ''' </summary>
    Public Shared Sub RechercherTreeNode(ByVal vNodes As TreeNodeCollection, ByVal vText As String, ByVal vType As Type, ByVal vListe As List(Of TreeNode))
        For Each Noeud As TreeNode In vNodes
            If Noeud.Text = vText AndAlso vType.IsInstanceOfType(Noeud) Then vListe.Add(Noeud)
            RechercherTreeNode(Noeud.Nodes, vText, vType, vListe)
        Next
    End Sub

End Class
