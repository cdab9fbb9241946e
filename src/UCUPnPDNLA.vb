' Lets the user browse DLNA media servers and play their media. A menu click searches for
' MediaServer:1 devices and builds their full UPnP tree under a root that is never shown. It then
' adds to TvwDlna one ClTreeNodeDLNA per Browse action, named and iconed after its device. Each
' later browse finds that Browse action through GetNodeRacine, and DispatchResult echoes its
' out-arguments into RtbDisplayParam. Double-clicking a photo, video or music item fetches its URL
' if needed and plays it in the embedded media player.
Imports System.Xml

Partial Public Class UCUPnPDNLA
    Inherits UCAvecShownEtClose

    ''' <summary>
    ''' Values are indexes of the five fixed images in TvwDlna's ImageList, and device icons are
    ''' appended after Musique. The double-click handler compares an item's ImageIndex with Photo,
    ''' video and Musique to decide whether to play it.
    ''' </summary>
    Public Enum IndexImgLTvwDLNA
        Container = 0
        Photo = 1
        Device = 2
        video = 3
        Musique = 4
    End Enum

    ''' <summary>
    ''' Holds the complete device, service and action tree from the last search; TvwDlna shows only
    ''' the ClTreeNodeDLNA wrappers.
    ''' </summary>
    Private ReadOnly MyRacine As New ClTreeNodeUPnP

    Private ListNodeBrowse As List(Of TreeNode)

    Public Overrides Sub Shown()
        AxWindowsMediaPlayer1.BringToFront()
        AxWindowsMediaPlayer1.Show()
        AxWindowsMediaPlayer1.Visible = True
    End Sub

    Private Sub AfficheUPnPDLNAToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AfficheUPnPDLNAToolStripMenuItem.Click
        Dim finder As New UPNPLib.UPnPDeviceFinder
        Dim devices As UPNPLib.UPnPDevices
        Cursor = System.Windows.Forms.Cursors.WaitCursor
        Try
            TvwDlna.Nodes.Clear()

            MyRacine.Nodes.Clear()
            ListNodeBrowse = New List(Of TreeNode)
            ' The device icons of the previous search go too; the five fixed images stay.
            Do While TvwDlna.ImageList.Images.Count > IndexImgLTvwDLNA.Musique + 1
                TvwDlna.ImageList.Images.RemoveAt(TvwDlna.ImageList.Images.Count - 1)
            Loop

            devices = finder.FindByType("urn:schemas-upnp-org:device:MediaServer:1", 0)
            ClTreeNodeUPnP.BuildDevice(devices, MyRacine.Nodes)

            ClTreeNodeUPnP.RechercherTreeNode(MyRacine.Nodes, "Browse", GetType(ClTreeNodeUPnPServiceAction), ListNodeBrowse)

            For Each NodeAction As ClTreeNodeUPnPServiceAction In ListNodeBrowse
                Dim SurNodeDLNA As New ClTreeNodeDLNA(NodeAction)
                Dim uNode As TreeNode = NodeAction
                ' Climbs from the Browse action to its device node; if none is found, the wrapper
                ' keeps whatever text and image ClTreeNodeDLNA gave it.
                Do While uNode.Parent IsNot Nothing And TypeOf uNode IsNot ClTreeNodeUPnPDevice
                    uNode = uNode.Parent
                Loop
                If TypeOf uNode Is ClTreeNodeUPnPDevice Then
                    Dim MyTreeNodeDevice As ClTreeNodeUPnPDevice = CType(uNode, ClTreeNodeUPnPDevice)
                    SurNodeDLNA.Text = MyTreeNodeDevice.Text
                    If MyTreeNodeDevice.localIconFileName <> String.Empty Then
                        ' The icon is copied into a second Bitmap before the Using block disposes
                        ' the one read from disk, so the file is not held open while the image
                        ' sits in the ImageList.
                        Using Icone As New Bitmap(MyTreeNodeDevice.localIconFileName)
                            TvwDlna.ImageList.Images.Add(New Bitmap(Icone))
                        End Using
                        ' The image just appended is the last one; with only the five fixed images
                        ' present it gets index 5.
                        SurNodeDLNA.ImageIndex = TvwDlna.ImageList.Images.Count - 1
                        SurNodeDLNA.SelectedImageIndex = SurNodeDLNA.ImageIndex
                    Else
                        SurNodeDLNA.ImageIndex = IndexImgLTvwDLNA.Device
                        SurNodeDLNA.SelectedImageIndex = IndexImgLTvwDLNA.Device
                    End If
                End If
                TvwDlna.Nodes.Add(SurNodeDLNA)
                ' Object ID 0 is the root container in ContentDirectory, so each server's first
                ' level is filled at once.
                DevelopperBrancheTree("0", SurNodeDLNA, "")
            Next NodeAction
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            Cursor = System.Windows.Forms.Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Walks up parents until a ClTreeNodeDLNA is reached, so any container or item finds the top
    ''' node that holds its server's Browse action. A chain that ends at another node type fails in
    ''' the final CType.
    ''' </summary>
    Private Shared Function GetNodeRacine(ByRef vNode As TreeNode) As ClTreeNodeDLNA
        Dim Racine As TreeNode = vNode
        Do While Racine.Parent IsNot Nothing And TypeOf Racine IsNot ClTreeNodeDLNA
            Racine = Racine.Parent
        Loop
        If Racine Is Nothing Then Return Nothing
        Return CType(Racine, ClTreeNodeDLNA)
    End Function

    ''' <summary>
    ''' Matches the action's out-direction parameter nodes, in tree order, to the returned array by
    ''' position. It stores each value on its node and lists name = value pairs; for Browse these
    ''' are Result, NumberReturned, TotalMatches and UpdateID.
    ''' </summary>
    Private Sub DispatchResult(ByRef vNodeAction As ClTreeNodeUPnPServiceAction, ByRef vParOut As Object())
        Dim IndexParOut As Integer = 0
        Dim MsgParam As String = ""
        For Each par As ClTreeNodeUPnPServiceActionParametre In vNodeAction.Nodes
            If par.SiDirectionIn = False Then
                MsgParam &= par.Text & " = " & vParOut(IndexParOut).ToString & vbCrLf & vbCrLf
                par.Value = vParOut(IndexParOut).ToString
                IndexParOut += 1
            End If
        Next par

        RtbDisplayParam.Text = MsgParam

    End Sub

    Public Sub DevelopperBrancheTree(vId As String, nodeParent As TreeNode, vFiltre As String)
        Cursor = System.Windows.Forms.Cursors.WaitCursor
        Try
            ' Slots follow the Browse argument order: object ID, browse flag, filter, starting
            ' index, requested count, sort criteria. This first call fetches only the object's own
            ' metadata, to learn its childCount.
            Dim ParamIn(5) As Object
            Dim ParamOut As Object() = Nothing

            ParamIn(0) = vId
            ParamIn(1) = "BrowseMetadata"
            ParamIn(2) = "*"
            ParamIn(3) = 0
            ParamIn(4) = 1
            ParamIn(5) = ""

            Dim NodeRacine As ClTreeNodeDLNA = GetNodeRacine(nodeParent)
            CType(NodeRacine.BrowseNode.Parent, ClTreeNodeUPnPService).MyService.InvokeAction("Browse", ParamIn, ParamOut)

            DispatchResult(NodeRacine.BrowseNode, ParamOut)

            Dim docXmlNode As New XmlDocument
            ' With no resolver, LoadXml fetches no external DTD or entity named in the server's
            ' reply.
            docXmlNode.XmlResolver = Nothing
            ' ParamOut(0) is the Browse Result argument, a DIDL-Lite XML string.
            docXmlNode.LoadXml(ParamOut(0))
            Dim MynodeContainer = ClTreeNodeUPnPService.RechercherNoeudArbre(docXmlNode.ChildNodes, "Container")

            Dim Childcount As String
            ' A missing container element or childCount attribute falls back to 100, stored as the
            ' string "100" for the conversion below.
            Try
                Childcount = MynodeContainer.Attributes.GetNamedItem("childCount").Value
            Catch ex As Exception
                Childcount = 100
            End Try

            Try
                ParamIn(0) = vId
                ParamIn(1) = "BrowseDirectChildren"
                ParamIn(2) = vFiltre
                ParamIn(3) = 0
                ' All children are asked for in one page from index 0; for example childCount="12"
                ' requests 12.
                ParamIn(4) = Convert.ToInt32(Childcount)
                ParamIn(5) = ""

                CType(NodeRacine.BrowseNode.Parent, ClTreeNodeUPnPService).MyService.InvokeAction("Browse", ParamIn, ParamOut)

                DispatchResult(NodeRacine.BrowseNode, ParamOut)

                ' If the call or the parse fails, the catch below reports it and the branch keeps
                ' its earlier children, because they are cleared only after the XML has loaded.
                docXmlNode.LoadXml(ParamOut(0))
                ' ChildNodes(0) must be the DIDL-Lite element. Only container and item elements
                ' become nodes, and they replace the children of an earlier browse.
                nodeParent.Nodes.Clear()
                For Each noeud As XmlNode In docXmlNode.ChildNodes(0).ChildNodes
                    Select Case noeud.Name
                        Case "container"
                            Dim NodeDLNAContainer As New ClTreeNodeDLNAContainer(noeud)
                            nodeParent.Nodes.Add(NodeDLNAContainer)
                        Case "item"
                            Dim NodeDLNAItem As New ClTreeNodeDLNAItem(noeud)
                            nodeParent.Nodes.Add(NodeDLNAItem)
                    End Select
                Next noeud

            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            Cursor = System.Windows.Forms.Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Browses the item's own metadata with the "res" filter and a count of 1, then hands each
    ''' returned item element to GetUrl.
    ''' </summary>
    Public Sub GetUrlItem(vId As String, nodeParent As ClTreeNodeDLNAItem, vFiltre As String)

        ' Unlike DevelopperBrancheTree, this leaves the cursor unchanged, and any failure only
        ' shows a message.
        Try
            Dim ParamIn(5) As Object
            Dim ParamOut As Object() = Nothing

            ParamIn(0) = vId
            ParamIn(1) = "BrowseMetadata"
            ParamIn(2) = vFiltre
            ParamIn(3) = 0
            ParamIn(4) = 1
            ParamIn(5) = ""

            Dim NodeRacine As ClTreeNodeDLNA = GetNodeRacine(nodeParent)
            CType(NodeRacine.BrowseNode.Parent, ClTreeNodeUPnPService).MyService.InvokeAction("Browse", ParamIn, ParamOut)

            DispatchResult(NodeRacine.BrowseNode, ParamOut)

            Dim docXmlNode As New XmlDocument
            docXmlNode.XmlResolver = Nothing
            docXmlNode.LoadXml(ParamOut(0))
            For Each noeud As XmlNode In docXmlNode.ChildNodes(0).ChildNodes
                Select Case noeud.Name
                    Case "item"
                        nodeParent.GetUrl(noeud)
                End Select
            Next noeud

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' A container is browsed again, so its children are replaced. An item's URL is fetched only
    ''' while Url is Nothing, so an item whose Url came back empty is neither fetched again nor
    ''' played.
    ''' </summary>
    Private Sub TvwDlna_NodeMouseDoubleClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles TvwDlna.NodeMouseDoubleClick
        If TypeOf e.Node Is ClTreeNodeDLNAContainer Then
            With CType(e.Node, ClTreeNodeDLNAContainer)
                DevelopperBrancheTree(.Id, e.Node, "")
            End With
        ElseIf TypeOf e.Node Is ClTreeNodeDLNAItem Then
            With CType(e.Node, ClTreeNodeDLNAItem)
                If .Url Is Nothing Then
                    GetUrlItem(.Id, e.Node, "res")
                End If
                ' The image index stands for the item's media kind: Photo, video and Musique each
                ' load and start the URL, and any other index plays nothing.
                Select Case e.Node.ImageIndex
                    Case IndexImgLTvwDLNA.Photo
                        If .Url IsNot Nothing Then
                            If .Url <> String.Empty Then
                                AxWindowsMediaPlayer1.URL = .Url
                                AxWindowsMediaPlayer1.Ctlcontrols.play()
                                AxWindowsMediaPlayer1.Refresh()
                            End If
                        End If
                    Case IndexImgLTvwDLNA.video
                        If .Url IsNot Nothing Then
                            If .Url <> String.Empty Then
                                AxWindowsMediaPlayer1.URL = .Url
                                AxWindowsMediaPlayer1.Ctlcontrols.play()
                                AxWindowsMediaPlayer1.Refresh()
                            End If
                        End If
                    Case IndexImgLTvwDLNA.Musique
                        If .Url IsNot Nothing Then
                            If .Url <> String.Empty Then
                                AxWindowsMediaPlayer1.URL = .Url
                                AxWindowsMediaPlayer1.Ctlcontrols.play()
                                AxWindowsMediaPlayer1.Refresh()
                            End If
                        End If
                End Select
            End With
            AxWindowsMediaPlayer1.Refresh()
        End If
    End Sub

End Class
