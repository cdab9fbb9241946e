Imports System.Xml

''' <summary>
''' The "UPnP DLNA" tab, beside the MediaServer of stubs/with-mediaserver.
''' </summary>
Public Class DLNATests

    ''' <summary>
    ''' Opens the window on its DLNA tab and runs its "Affiche UPnP DLNA" menu; vTest runs on the
    ''' panel, then the window closes.
    ''' </summary>
    Private Shared Sub AvecServeurs(vTest As Action(Of UCUPnPDNLA))
        ' Each case builds its own window, and the Finally closes it even when an assertion inside
        ' vTest fails.
        Dim Fenêtre As New MyDisplayUPnP
        Try
            Fenêtre.Show()
            Fenêtre.TabControl1.SelectedTab = Fenêtre.TpgUPnPDLNA
            ' While Réponses lives, each message box that opens is closed and its text kept, so an
            ' empty Messages means the menu ran without showing any message box.
            Using Réponses As New RéponsesAuxFenêtres
                Fenêtre.UcuPnPDNLA1.AfficheUPnPDLNAToolStripMenuItem.PerformClick()
                Assert.Empty(Réponses.Messages)
            End Using
            ' vTest runs after Réponses is disposed, so from here a message box is no longer
            ' closed for the test.
            vTest(Fenêtre.UcuPnPDNLA1)
        Finally
            Fenêtre.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Only direct children are searched; First throws when no child has that text, so a missing
    ''' node fails the test at once.
    ''' </summary>
    Private Shared Function Enfant(vNoeud As TreeNode, vTexte As String) As TreeNode
        Return vNoeud.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = vTexte)
    End Function

    <Fact>
    Public Sub LeMenuAfficheChaqueServeurAvecLesConteneursDeSaRacine()
        AvecServeurs(
            Sub(Panneau)
                ' Exactly one server is expected, the stub MediaServer.
                Assert.Equal(1, Panneau.TvwDlna.Nodes.Count)
                Dim Serveur As ClTreeNodeDLNA = Assert.IsType(Of ClTreeNodeDLNA)(Panneau.TvwDlna.Nodes(0))
                Assert.Equal("MediaServer de test", Serveur.Text)
                Assert.Equal(5, Serveur.ImageIndex)
                Assert.Equal({"Browse Folders", "Music", "Pictures", "Video"}, Serveur.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
                Assert.All(Serveur.Nodes.Cast(Of TreeNode), Sub(n) Assert.Equal(UCUPnPDNLA.IndexImgLTvwDLNA.Container, CType(n.ImageIndex, UCUPnPDNLA.IndexImgLTvwDLNA)))
                ' RtbDisplayParam lists each out value of Browse as "Name = value" lines, Result
                ' first; NumberReturned = 4 matches the four root containers checked above.
                Assert.StartsWith("Result = <DIDL-Lite", Panneau.RtbDisplayParam.Text)
                Assert.Contains(vbCrLf & "NumberReturned = 4" & vbCrLf, Panneau.RtbDisplayParam.Text)
                ' The out values stay on the Browse action's out parameters, in order.
                Dim Sorties = Serveur.BrowseNode.Nodes.Cast(Of ClTreeNodeUPnPServiceActionParametre).Where(Function(p) Not p.SiDirectionIn).ToList()
                Assert.Equal({"Result", "NumberReturned"}, Sorties.Take(2).Select(Function(p) p.Text))
                Assert.StartsWith("<DIDL-Lite", Sorties(0).Value)
                Assert.Equal("4", Sorties(1).Value)
            End Sub)
    End Sub

    <Fact>
    Public Sub UnDoubleClicSurUnConteneurAjouteSesEnfants()
        AvecServeurs(
            Sub(Panneau)
                ' Containers below the root start empty; their children are only added by a double
                ' click.
                Dim Dossiers As TreeNode = Enfant(Panneau.TvwDlna.Nodes(0), "Browse Folders")
                Assert.Empty(Dossiers.Nodes)
                ' A second double click shows the same children again, each once.
                For Clic As Integer = 1 To 2
                    Cliquer(Dossiers, True)
                    ' OrderBy makes the check ignore child order, and an exact three-item match
                    ' fails if the second click added the children a second time.
                    Assert.Equal({"Musique", "Photo", "Video"}, Dossiers.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).OrderBy(Function(t) t))
                Next
            End Sub)
    End Sub

    <Fact>
    Public Sub UnDoubleClicSurUnePhotoUneVideoOuUneMusiqueLaJoue()
        AvecServeurs(
            Sub(Panneau)
                Dim Dossiers As TreeNode = Enfant(Panneau.TvwDlna.Nodes(0), "Browse Folders")
                Cliquer(Dossiers, True)
                ' One item each of the photo, video and music kinds from the DIDL listing.
                For Each Media As String In {"Photo", "Video", "Musique"}
                    Dim Item As ClTreeNodeDLNAItem = CType(Enfant(Dossiers, Media), ClTreeNodeDLNAItem)
                    Cliquer(Item, True)
                    Assert.StartsWith("http://127.0.0.1:8200/MediaItems/", Item.Url)
                    ' Playing sets the player's URL to the item's Url and puts "Lecture : " plus
                    ' that Url in its Text.
                    Assert.Equal(Item.Url, Panneau.AxWindowsMediaPlayer1.URL)
                    Assert.Equal("Lecture : " & Item.Url, Panneau.AxWindowsMediaPlayer1.Text)
                Next
                ' An item listed without its res is asked for it, then played.
                Dim Photo As ClTreeNodeDLNAItem = CType(Enfant(Dossiers, "Photo"), ClTreeNodeDLNAItem)
                Dim Adresse As String = Photo.Url
                ' Clearing Url makes the node look like an item whose listing carried no res
                ' element.
                Photo.Url = Nothing
                Cliquer(Photo, True)
                Assert.Equal(Adresse, Photo.Url)
                Assert.Equal(Adresse, Panneau.AxWindowsMediaPlayer1.URL)
            End Sub)
    End Sub

    <Fact>
    Public Sub UnElementDIDLDonneSonNoeud()
        Dim DIDL As New XmlDocument
        ' One container and three items; the Musique item has no res, so its Url starts as
        ' Nothing.
        DIDL.LoadXml("<DIDL-Lite xmlns=""urn:schemas-upnp-org:metadata-1-0/DIDL-Lite/"" xmlns:dc=""http://purl.org/dc/elements/1.1/"" xmlns:upnp=""urn:schemas-upnp-org:metadata-1-0/upnp/"">" &
            "<container id=""3"" childCount=""2""><dc:title>Pictures</dc:title><upnp:class>object.container.storageFolder</upnp:class></container>" &
            "<item id=""64$0""><dc:title>Photo</dc:title><upnp:class>object.item.imageItem.photo</upnp:class><res>http://h/1.jpg</res></item>" &
            "<item id=""64$1""><dc:title>Video</dc:title><upnp:class>object.item.videoItem</upnp:class><res>http://h/2.avi</res></item>" &
            "<item id=""64$2""><dc:title>Musique</dc:title><upnp:class>object.item.audioItem.musicTrack</upnp:class></item></DIDL-Lite>")
        Dim Elements As XmlNodeList = DIDL.DocumentElement.ChildNodes

        Dim Conteneur As New ClTreeNodeDLNAContainer(Elements(0))
        Assert.Equal({"3", "Pictures"}, {Conteneur.Id, Conteneur.Text})
        Assert.Equal(UCUPnPDNLA.IndexImgLTvwDLNA.Container, CType(Conteneur.ImageIndex, UCUPnPDNLA.IndexImgLTvwDLNA))

        ' Elements 1 to 3 are the three item elements; element 0 is the container.
        Dim Items = {1, 2, 3}.Select(Function(i) New ClTreeNodeDLNAItem(Elements(i))).ToList()
        Assert.Equal({"64$0", "64$1", "64$2"}, Items.Select(Function(i) i.Id))
        Assert.Equal({"Photo", "Video", "Musique"}, Items.Select(Function(i) i.Text))
        Assert.Equal({CInt(UCUPnPDNLA.IndexImgLTvwDLNA.Photo), CInt(UCUPnPDNLA.IndexImgLTvwDLNA.video), CInt(UCUPnPDNLA.IndexImgLTvwDLNA.Musique)},
                     Items.Select(Function(i) i.ImageIndex))
        Assert.Equal({"http://h/1.jpg", "http://h/2.avi", Nothing}, Items.Select(Function(i) i.Url))
        ' Without res in the listing, the Url comes from the item asked again.
        Items(2).GetUrl(Elements(2))
        Assert.Equal("http://h/2.avi", Items(2).Url)
    End Sub

End Class
