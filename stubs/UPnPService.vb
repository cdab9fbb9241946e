' Stand-in for UPnPService and UPnPServices of Windows' UPnP COM library (UPNPLib), which Mono
' lacks: InvokeAction reads the service's SCPD once, then posts a real SOAP request.
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Security
Imports System.Text
Imports System.Xml

Namespace UPNPLib

    Public Class UPnPServices
        Inherits List(Of UPnPService)
    End Class

    Public Class UPnPService

        Private Class Argument
            Public Nom As String
            Public SiDirectionIn As Boolean
            Public DataType As String
        End Class

        Private ReadOnly Element As XmlElement
        Private ReadOnly URLBase As Uri
        ''' <summary>
        ''' The arguments of each action in SCPD order; Nothing until the SCPD is read.
        ''' </summary>
        Private Actions As Dictionary(Of String, List(Of Argument))

        Friend Sub New(vElement As XmlElement, vURLBase As Uri)
            Element = vElement
            URLBase = vURLBase
        End Sub

        Public ReadOnly Property Id As String
            Get
                Return UPnPDevice.Valeur(Element, "serviceId")
            End Get
        End Property

        Public ReadOnly Property ServiceTypeIdentifier As String
            Get
                Return UPnPDevice.Valeur(Element, "serviceType")
            End Get
        End Property

        ''' <summary>
        ''' The HTTP status of the last call, 0 before any.
        ''' </summary>
        Public ReadOnly Property LastTransportStatus As Integer

        ''' <summary>
        ''' Sends vInActionArgs in the order of the action's in arguments (any beyond them are
        ''' ignored) and sets pvOutActionArgs to the out values in argument order. A SOAP fault or
        ''' an HTTP failure throws a COMException.
        ''' </summary>
        Public Function InvokeAction(bstrActionName As String, vInActionArgs As Object, ByRef pvOutActionArgs As Object) As Object
            If Actions Is Nothing Then LireSCPD()
            ' An action name absent from the SCPD throws a KeyNotFoundException here, while the
            ' COM library reports its failures as a COMException.
            Dim Arguments As List(Of Argument) = Actions(bstrActionName)
            Dim Valeurs As Object() = CType(vInActionArgs, Object())
            Dim Corps As New StringBuilder
            Dim Indice As Integer = 0
            For Each Arg As Argument In Arguments.FindAll(Function(a) a.SiDirectionIn)
                Corps.Append("<" & Arg.Nom & ">" & SecurityElement.Escape(EnTexte(Valeurs(Indice), Arg.DataType)) & "</" & Arg.Nom & ">")
                Indice += 1
            Next
            Dim Enveloppe As Byte() = Encoding.UTF8.GetBytes("<?xml version=""1.0"" encoding=""utf-8""?>" &
                "<s:Envelope xmlns:s=""http://schemas.xmlsoap.org/soap/envelope/"" s:encodingStyle=""http://schemas.xmlsoap.org/soap/encoding/"">" &
                "<s:Body><u:" & bstrActionName & " xmlns:u=""" & ServiceTypeIdentifier & """>" & Corps.ToString() &
                "</u:" & bstrActionName & "></s:Body></s:Envelope>")

            Dim Requête As HttpWebRequest = CType(WebRequest.Create(New Uri(URLBase, UPnPDevice.Valeur(Element, "controlURL"))), HttpWebRequest)
            Requête.Method = "POST"
            Requête.ContentType = "text/xml; charset=""utf-8"""
            Requête.Headers.Add("SOAPACTION", """" & ServiceTypeIdentifier & "#" & bstrActionName & """")
            Dim Réponse As New XmlDocument With {.XmlResolver = Nothing}
            Try
                Using Flux As Stream = Requête.GetRequestStream()
                    Flux.Write(Enveloppe, 0, Enveloppe.Length)
                End Using
                Using Http As HttpWebResponse = CType(Requête.GetResponse(), HttpWebResponse)
                    _LastTransportStatus = Http.StatusCode
                    Réponse.Load(Http.GetResponseStream())
                End Using
            Catch ex As WebException
                Dim Http As HttpWebResponse = TryCast(ex.Response, HttpWebResponse)
                If Http Is Nothing Then Throw New COMException(ex.Message)
                _LastTransportStatus = Http.StatusCode
                Dim Code As XmlNodeList = Nothing, Description As XmlNodeList = Nothing
                Try
                    Réponse.Load(Http.GetResponseStream())
                    Code = Réponse.GetElementsByTagName("errorCode", "urn:schemas-upnp-org:control-1-0")
                    Description = Réponse.GetElementsByTagName("errorDescription", "urn:schemas-upnp-org:control-1-0")
                Catch exXml As XmlException
                End Try
                If Code Is Nothing OrElse Code.Count = 0 Then Throw New COMException("HTTP " & CInt(Http.StatusCode) & " " & Http.StatusDescription)
                Throw New COMException("UPnP error " & Code(0).InnerText & If(Description.Count = 0, "", ": " & Description(0).InnerText))
            End Try

            Dim Résultat As XmlElement = CType(Réponse.GetElementsByTagName(bstrActionName & "Response", ServiceTypeIdentifier)(0), XmlElement)
            Dim Sorties As New List(Of Object)
            For Each Arg As Argument In Arguments.FindAll(Function(a) Not a.SiDirectionIn)
                Sorties.Add(DuTexte(UPnPDevice.Valeur(Résultat, Arg.Nom), Arg.DataType))
            Next
            pvOutActionArgs = Sorties.ToArray()
            ' This stub always returns Nothing, while the COM library returns the value of the
            ' action's retval argument; here that value, like every other out value, reaches the
            ' caller only through pvOutActionArgs.
            Return Nothing
        End Function

        ''' <summary>
        ''' Reads each action's arguments, with the dataType of their related state variable.
        ''' </summary>
        Private Sub LireSCPD()
            Dim SCPD As New XmlDocument With {.XmlResolver = Nothing}
            SCPD.LoadXml(New WebClient().DownloadString(New Uri(URLBase, UPnPDevice.Valeur(Element, "SCPDURL"))))
            Dim Types As New Dictionary(Of String, String)
            For Each Variable As XmlElement In UPnPDevice.Enfants(SCPD.DocumentElement, "serviceStateTable", "stateVariable")
                Types(UPnPDevice.Valeur(Variable, "name")) = UPnPDevice.Valeur(Variable, "dataType")
            Next
            Actions = New Dictionary(Of String, List(Of Argument))
            For Each Action As XmlElement In UPnPDevice.Enfants(SCPD.DocumentElement, "actionList", "action")
                Dim Arguments As New List(Of Argument)
                For Each Arg As XmlElement In UPnPDevice.Enfants(Action, "argumentList", "argument")
                    Arguments.Add(New Argument With {
                        .Nom = UPnPDevice.Valeur(Arg, "name"),
                        .SiDirectionIn = UPnPDevice.Valeur(Arg, "direction") = "in",
                        .DataType = Types(UPnPDevice.Valeur(Arg, "relatedStateVariable"))})
                Next
                Actions(UPnPDevice.Valeur(Action, "name")) = Arguments
            Next
        End Sub

        ''' <summary>
        ''' An in value as UPnP writes it: booleans as 1 or 0, dates in ISO 8601, numbers invariant.
        ''' </summary>
        Private Shared Function EnTexte(vValeur As Object, vDataType As String) As String
            If TypeOf vValeur Is Boolean Then Return If(CBool(vValeur), "1", "0")
            If TypeOf vValeur Is Date Then
                Select Case vDataType
                    Case "date"
                        Return CDate(vValeur).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
                    Case "time"
                        Return CDate(vValeur).ToString("HH:mm:ss", CultureInfo.InvariantCulture)
                    Case Else
                        Return CDate(vValeur).ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture)
                End Select
            End If
            Return Convert.ToString(vValeur, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' An out value as the .NET type of its dataType; other types stay text.
        ''' </summary>
        Private Shared Function DuTexte(vTexte As String, vDataType As String) As Object
            Dim Invariant As CultureInfo = CultureInfo.InvariantCulture
            Select Case vDataType
                Case "ui1"
                    Return Byte.Parse(vTexte, Invariant)
                Case "ui2"
                    Return UShort.Parse(vTexte, Invariant)
                Case "ui4"
                    Return UInteger.Parse(vTexte, Invariant)
                Case "i1"
                    Return SByte.Parse(vTexte, Invariant)
                Case "i2"
                    Return Short.Parse(vTexte, Invariant)
                Case "i4", "int"
                    Return Integer.Parse(vTexte, Invariant)
                Case "r4", "float"
                    Return Single.Parse(vTexte, Invariant)
                Case "r8", "number", "fixed.14.4"
                    Return Double.Parse(vTexte, Invariant)
                Case "boolean"
                    Return vTexte = "1" OrElse vTexte.ToLower() = "true" OrElse vTexte.ToLower() = "yes"
                Case Else
                    Return vTexte
            End Select
        End Function

    End Class

End Namespace
