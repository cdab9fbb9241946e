Imports System.IO
Imports System.Xml

Public Class LectureServiceTests

    Private Shared ReadOnly Donnees As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Donnees")
    ''' <summary>
    ''' The devices found, searched once for all the cases.
    ''' </summary>
    Private Shared ReadOnly Racine As New ClTreeNodeUPnP

    ''' <summary>
    ''' GetFile on the ContentDirectory of the MediaServer, described anew at vDescDocURL to name
    ''' vSCPDURL as its SCPD.
    ''' </summary>
    Private Shared Function Lire(vDescDocURL As String, vSCPDURL As String) As ClTreeNodeUPnPService
        If Racine.Nodes.Count = 0 Then ClTreeNodeUPnP.BuildDevice(New UPNPLib.UPnPDeviceFinder().FindByType("upnp:rootdevice", 0), Racine.Nodes)
        Dim Appareil As ClTreeNodeUPnPDevice = CType(Racine.Nodes(0), ClTreeNodeUPnPDevice)
        Dim Service As New ClTreeNodeUPnPService(Appareil.MyDevice.Services(0))
        Appareil.XmlDoc = New XmlDocument
        Appareil.XmlDoc.LoadXml("<root xmlns=""urn:schemas-upnp-org:device-1-0""><device><UDN>" & Appareil.MyDevice.UniqueDeviceName &
            "</UDN><serviceList><service><serviceId>" & Service.MyService.Id & "</serviceId><SCPDURL>" &
            vSCPDURL & "</SCPDURL></service></serviceList></device></root>")
        Appareil.descDocURL = vDescDocURL
        Service.GetFile(Appareil)
        Return Service
    End Function

    ''' <summary>
    ''' GetFile reads each argument of the SCPD that the device's description names for the
    ''' service.
    ''' </summary>
    <Fact>
    Public Sub GetFileLitLeSensLeTypeLesValeursPermisesLeDefautEtLaPlageDeChaqueArgument()
        Dim Service As ClTreeNodeUPnPService = Lire("file:///description.xml", Path.Combine(Donnees, "Essai.xml"))

        Assert.Equal({"Essai", "SansArgument"}, Service.Nodes.Cast(Of TreeNode).Select(Function(a) a.Text))
        Assert.Empty(Service.Nodes(1).Nodes)
        Dim Arguments = Service.Nodes(0).Nodes.Cast(Of ClTreeNodeUPnPServiceActionParametre).ToList()
        Assert.Equal({"Nombre", "Choix", "Quand"}, Arguments.Select(Function(a) a.Text))
        Assert.Equal({True, True, False}, Arguments.Select(Function(a) a.SiDirectionIn))
        Assert.Equal({"ui4", "string", "dateTime"}, Arguments.Select(Function(a) a.DataType))
        Assert.Equal({"A", "B"}, Arguments(1).AllowedValue)
        Assert.Empty(Arguments(0).AllowedValue)
        Assert.Equal({True, False, False}, Arguments.Select(Function(a) a.IfDefaultValue))
        Assert.Equal("5", Arguments(0).DefaultValue)
        Assert.Equal({True, False, True}, Arguments.Select(Function(a) a.IfMinMax))
        Assert.Equal({"1", Nothing, Nothing}, Arguments.Select(Function(a) a.Minimum))
        Assert.Equal({"10", Nothing, "2030-01-01"}, Arguments.Select(Function(a) a.Maximum))
    End Sub

    ''' <summary>
    ''' A SCPDURL relative to the description's folder, or a whole URL, is read where it points; a
    ''' service without actions has no action node.
    ''' </summary>
    <Fact>
    Public Sub GetFileSuitUnLienRelatifAuDossierOuUneURLEntiereEtAdmetUnServiceSansAction()
        Dim Description As String = New Uri(Path.Combine(Donnees, "description.xml")).AbsoluteUri
        For Each Lien As String In {"Essai.xml", New Uri(Path.Combine(Donnees, "Essai.xml")).AbsoluteUri}
            Assert.Equal({"Essai", "SansArgument"}, Lire(Description, Lien).Nodes.Cast(Of TreeNode).Select(Function(a) a.Text))
        Next
        Assert.Empty(Lire(Description, "SansAction.xml").Nodes)
    End Sub

End Class
