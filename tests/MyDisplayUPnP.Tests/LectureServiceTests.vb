Imports System.IO
Imports System.Xml

Public Class LectureServiceTests

    ''' <summary>
    ''' GetFile reads each argument of the SCPD that the device's description names for the
    ''' service: here the ContentDirectory of the MediaServer, described anew to name Essai.xml.
    ''' </summary>
    <Fact>
    Public Sub GetFileLitLeSensLeTypeLesValeursPermisesLeDefautEtLaPlageDeChaqueArgument()
        Dim Racine As New ClTreeNodeUPnP
        ClTreeNodeUPnP.BuildDevice(New UPNPLib.UPnPDeviceFinder().FindByType("upnp:rootdevice", 0), Racine.Nodes)
        Dim Appareil As ClTreeNodeUPnPDevice = CType(Racine.Nodes(0), ClTreeNodeUPnPDevice)
        Dim Service As New ClTreeNodeUPnPService(Appareil.MyDevice.Services(0))
        Appareil.XmlDoc = New XmlDocument
        Appareil.XmlDoc.LoadXml("<root xmlns=""urn:schemas-upnp-org:device-1-0""><device><UDN>" & Appareil.MyDevice.UniqueDeviceName &
            "</UDN><serviceList><service><serviceId>" & Service.MyService.Id & "</serviceId><SCPDURL>" &
            Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Donnees", "Essai.xml") & "</SCPDURL></service></serviceList></device></root>")
        Appareil.descDocURL = "file:///description.xml"

        Service.GetFile(Appareil)

        Assert.Equal({"Essai", "SansArgument"}, Service.Nodes.Cast(Of TreeNode).Select(Function(a) a.Text))
        Assert.Empty(Service.Nodes(1).Nodes)
        Dim Arguments = Service.Nodes(0).Nodes.Cast(Of ClTreeNodeUPnPServiceActionParametre).ToList()
        Assert.Equal({"Nombre", "Choix", "Quand"}, Arguments.Select(Function(a) a.Text))
        Assert.Equal({True, True, False}, Arguments.Select(Function(a) a.SiDirectionIn))
        Assert.Equal({"ui4", "string", "dateTime"}, Arguments.Select(Function(a) a.DataType))
        Assert.Equal({"A", "B"}, Arguments(1).AllowedValue)
        Assert.Empty(Arguments(0).AllowedValue)
        Assert.Equal({True, False, False}, Arguments.Select(Function(a) a.IfDefauktValue))
        Assert.Equal("5", Arguments(0).DefaultValue)
        Assert.Equal({True, False, True}, Arguments.Select(Function(a) a.IfMinMax))
        Assert.Equal({"1", Nothing, Nothing}, Arguments.Select(Function(a) a.Minimum))
        Assert.Equal({"10", Nothing, "2030-01-01"}, Arguments.Select(Function(a) a.Maximum))
    End Sub

End Class
