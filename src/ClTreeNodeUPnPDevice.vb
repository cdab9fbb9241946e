Imports UPNPLib

''' <summary>
''' Tree node for one device: one child node per service, then its embedded devices.
''' </summary>
Public Class ClTreeNodeUPnPDevice
    Inherits ClTreeNodeUPnP

#Region "Membres"
    Public MyDevice As UPnPDevice
    ''' <summary>
    ''' The URL of the description document; GetFile takes the URL base from it.
    ''' </summary>
    Public descDocURL As String
    ''' <summary>
    ''' The device's icon downloaded to a local file, "" where it has none.
    ''' </summary>
    Public localIconFileName As String = ""
#End Region

    Public Sub New(ByRef vDevice As UPnPDevice)
        MyBase.New()

        MyDevice = vDevice
        descDocURL = CType(MyDevice, IUPnPDeviceDocumentAccess).GetDocumentURL()
        XmlDoc = ClassGetHTTPFile.URLDownLoadToXml(descDocURL)

        ' Construction de la chaine d'affichage
        BuildDisplayString()

        Me.ToolTipText = MyDisplayString
        Me.Text = MyDevice.FriendlyName

        Dim IconURL As String = MyDevice.IconURL("image/png", 32, 32, 24)
        If IconURL <> "" Then localIconFileName = ClassGetHTTPFile.URLDownLoadToFile(IconURL)

        ' Services, puis appareils enfants
        For Each vService As UPnPService In MyDevice.Services
            Dim NodeService As New ClTreeNodeUPnPService(vService)
            Nodes.Add(NodeService)
            NodeService.GetFile(Me)
        Next
        BuildDevice(MyDevice.Children, Nodes)
    End Sub

    ''' <summary>
    ''' Lines are separated by CrLf so the tooltip shows one field per line.
    ''' </summary>
    Private Sub BuildDisplayString()
        MyDisplayString = _
          "FriendlyName = " & MyDevice.FriendlyName & ControlChars.CrLf & _
          "Type = " & MyDevice.Type & ControlChars.CrLf & _
          "ManufacturerName = " & MyDevice.ManufacturerName & ControlChars.CrLf & _
          "ModelName = " & MyDevice.ModelName & ControlChars.CrLf & _
          "UniqueDeviceName = " & MyDevice.UniqueDeviceName
    End Sub

End Class
