' Stand-in for UPnPDevice, UPnPDevices and IUPnPDeviceDocumentAccess of Windows' UPnP COM library
' (UPNPLib), which Mono lacks: a device read from its description document.
Imports System.Xml

Namespace UPNPLib

    Public Interface IUPnPDeviceDocumentAccess
        Function GetDocumentURL() As String
    End Interface

    Public Class UPnPDevices
        Inherits List(Of UPnPDevice)
    End Class

    Public Class UPnPDevice
        Implements IUPnPDeviceDocumentAccess

        Private ReadOnly Element As XmlElement
        Private ReadOnly URLBase As Uri
        Private ReadOnly DocumentURL As String

        Friend Sub New(vElement As XmlElement, vURLBase As Uri, vDocumentURL As String)
            Element = vElement
            URLBase = vURLBase
            DocumentURL = vDocumentURL
        End Sub

        Public ReadOnly Property UniqueDeviceName As String
            Get
                Return Valeur(Element, "UDN")
            End Get
        End Property

        Public ReadOnly Property FriendlyName As String
            Get
                Return Valeur(Element, "friendlyName")
            End Get
        End Property

        Public ReadOnly Property Type As String
            Get
                Return Valeur(Element, "deviceType")
            End Get
        End Property

        Public ReadOnly Property ManufacturerName As String
            Get
                Return Valeur(Element, "manufacturer")
            End Get
        End Property

        Public ReadOnly Property ModelName As String
            Get
                Return Valeur(Element, "modelName")
            End Get
        End Property

        ''' <summary>
        ''' The embedded devices of its deviceList.
        ''' </summary>
        Public ReadOnly Property Children As UPnPDevices
            Get
                Dim Liste As New UPnPDevices
                For Each Enfant As XmlElement In Enfants(Element, "deviceList", "device")
                    Liste.Add(New UPnPDevice(Enfant, URLBase, DocumentURL))
                Next
                Return Liste
            End Get
        End Property

        Public ReadOnly Property Services As UPnPServices
            Get
                Dim Liste As New UPnPServices
                For Each Enfant As XmlElement In Enfants(Element, "serviceList", "service")
                    Liste.Add(New UPnPService(Enfant, URLBase))
                Next
                Return Liste
            End Get
        End Property

        ''' <summary>
        ''' The absolute URL of the first icon of that format, else of the first icon; "" without
        ''' an iconList.
        ''' </summary>
        Public Function IconURL(bstrEncodingFormat As String, lSizeX As Integer, lSizeY As Integer, lBitDepth As Integer) As String
            Dim Icônes As List(Of XmlElement) = Enfants(Element, "iconList", "icon")
            If Icônes.Count = 0 Then Return ""
            Dim Icône As XmlElement = Icônes.Find(Function(i) Valeur(i, "mimetype") = bstrEncodingFormat)
            Return New Uri(URLBase, Valeur(If(Icône, Icônes(0)), "url")).ToString()
        End Function

        Public Function GetDocumentURL() As String Implements IUPnPDeviceDocumentAccess.GetDocumentURL
            Return DocumentURL
        End Function

        ''' <summary>
        ''' The first child element of that local name, whatever its namespace, or Nothing.
        ''' </summary>
        Friend Shared Function Enfant(vElement As XmlElement, vNom As String) As XmlElement
            For Each Noeud As XmlNode In vElement.ChildNodes
                If Noeud.LocalName = vNom AndAlso TypeOf Noeud Is XmlElement Then Return CType(Noeud, XmlElement)
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' The trimmed text of that child element, "" where there is none.
        ''' </summary>
        Friend Shared Function Valeur(vElement As XmlElement, vNom As String) As String
            Dim Noeud As XmlElement = Enfant(vElement, vNom)
            Return If(Noeud Is Nothing, "", Noeud.InnerText.Trim())
        End Function

        ''' <summary>
        ''' The vNom elements inside the vListe child element, e.g. serviceList/service.
        ''' </summary>
        Friend Shared Function Enfants(vElement As XmlElement, vListe As String, vNom As String) As List(Of XmlElement)
            Dim Liste As New List(Of XmlElement)
            Dim Conteneur As XmlElement = Enfant(vElement, vListe)
            If Conteneur IsNot Nothing Then
                For Each Noeud As XmlNode In Conteneur.ChildNodes
                    If Noeud.LocalName = vNom AndAlso TypeOf Noeud Is XmlElement Then Liste.Add(CType(Noeud, XmlElement))
                Next
            End If
            Return Liste
        End Function

    End Class

End Namespace
