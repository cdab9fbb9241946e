' Stand-in for UPnPDeviceFinder of Windows' UPnP COM library (UPNPLib), which Mono lacks: FindByType
' sends a real SSDP M-SEARCH and reads the description of each device that answers.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Xml

Namespace UPNPLib

    Public Class UPnPDeviceFinder

        ''' <summary>
        ''' How long the answers are collected, in milliseconds; the devices answer within MX seconds.
        ''' </summary>
        Private Const DuréeRecherche As Integer = 3000

        ''' <summary>
        ''' Returns the devices of that type, each read once from its description; "upnp:rootdevice"
        ''' gives the root devices. A device whose description can't be read is left out.
        ''' </summary>
        Public Function FindByType(bstrTypeURI As String, dwFlags As Integer) As UPnPDevices
            Dim Locations As New List(Of String)
            Using Client As New UdpClient(0)
                Dim Requête As Byte() = Encoding.ASCII.GetBytes("M-SEARCH * HTTP/1.1" & vbCrLf &
                    "HOST: 239.255.255.250:1900" & vbCrLf & "MAN: ""ssdp:discover""" & vbCrLf &
                    "MX: 2" & vbCrLf & "ST: " & bstrTypeURI & vbCrLf & vbCrLf)
                Client.Send(Requête, Requête.Length, "239.255.255.250", 1900)
                Dim Fin As Date = Date.Now.AddMilliseconds(DuréeRecherche)
                Do While Date.Now < Fin
                    Client.Client.ReceiveTimeout = Math.Max(1, CInt((Fin - Date.Now).TotalMilliseconds))
                    Dim Source As IPEndPoint = Nothing
                    Dim Réponse As String
                    Try
                        Réponse = Encoding.ASCII.GetString(Client.Receive(Source))
                    Catch ex As SocketException
                        Exit Do
                    End Try
                    For Each Ligne As String In Réponse.Split({vbCrLf}, StringSplitOptions.None)
                        If Ligne.StartsWith("LOCATION:", StringComparison.OrdinalIgnoreCase) Then
                            Dim Location As String = Ligne.Substring(9).Trim()
                            If Not Locations.Contains(Location) Then Locations.Add(Location)
                        End If
                    Next
                Loop
            End Using

            Dim Trouvés As New UPnPDevices
            For Each Location As String In Locations
                Dim Description As New XmlDocument With {.XmlResolver = Nothing}
                Try
                    Description.LoadXml(New WebClient().DownloadString(Location))
                Catch ex As Exception When TypeOf ex Is WebException OrElse TypeOf ex Is XmlException
                    Continue For
                End Try
                Dim URLBase As String = UPnPDevice.Valeur(Description.DocumentElement, "URLBase")
                Dim Racine As New UPnPDevice(UPnPDevice.Enfant(Description.DocumentElement, "device"),
                                             New Uri(If(URLBase = "", Location, URLBase)), Location)
                If bstrTypeURI = "upnp:rootdevice" Then
                    Trouvés.Add(Racine)
                Else
                    AjouterDuType(Racine, bstrTypeURI, Trouvés)
                End If
            Next
            Return Trouvés
        End Function

        Private Shared Sub AjouterDuType(vDevice As UPnPDevice, vType As String, vTrouvés As UPnPDevices)
            If vDevice.Type = vType Then vTrouvés.Add(vDevice)
            For Each Enfant As UPnPDevice In vDevice.Children
                AjouterDuType(Enfant, vType, vTrouvés)
            Next
        End Sub

    End Class

End Namespace
