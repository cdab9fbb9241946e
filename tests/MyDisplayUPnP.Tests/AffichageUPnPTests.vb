Imports System.Reflection

''' <summary>
''' The "Display UPnP" tab, beside the MediaServer of stubs/with-mediaserver.
''' </summary>
Public Class AffichageUPnPTests

    ''' <summary>
    ''' Opens the window and runs its "Display UPnP" menu until the tree shows; vTest runs on it,
    ''' then the window closes.
    ''' </summary>
    Private Shared Sub AvecArbre(vTest As Action(Of MyDisplayUPnP, UCUPnPDisplay))
        Dim Fenêtre As New MyDisplayUPnP
        ' The Finally closes the window even when an assertion inside vTest fails, so a failing
        ' test leaves no window open for the next one.
        Try
            Fenêtre.Show()
            Fenêtre.UcuPnPDisplay1.DisplayUPnPToolStripMenuItem.PerformClick()
            ' The tree is not checked right after the click; Attendre is given a condition, and
            ' the test fails if it returns False because the first node never appeared.
            Assert.True(Attendre(Function() Fenêtre.UcuPnPDisplay1.TvwUPnP.Nodes.Count > 0))
            vTest(Fenêtre, Fenêtre.UcuPnPDisplay1)
        Finally
            Fenêtre.Close()
        End Try
    End Sub

    Private Shared Function Noeud(vPanneau As UCUPnPDisplay, ParamArray vTextes As String()) As TreeNode
        ' Starts at the first root node and, for each text, steps to the first child with exactly
        ' that text, so Noeud(Panneau, ContentDirectory, "Browse") goes device, then service, then
        ' action; with no texts it returns the device node itself, and a text not found makes
        ' First throw, which fails the test.
        Dim Courant As TreeNode = vPanneau.TvwUPnP.Nodes(0)
        For Each Texte As String In vTextes
            Courant = Courant.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = Texte)
        Next
        Return Courant
    End Function

    ''' <summary>
    ''' Answers the dialog of Browse with these in values, then OK.
    ''' </summary>
    Private Shared Function RéponseBrowse(vObjectID As String, vBrowseFlag As String, vRequestedCount As String) As Action(Of FrmGetInParameter)
        Return Sub(Dialogue)
                   ' The fields are found by name inside the dialog's table, so a renamed field
                   ' gives Nothing and a NullReferenceException; Filter and StartingIndex get the
                   ' same values in every call.
                   Dialogue.TlpParametres.Controls("TxbObjectID").Text = vObjectID
                   Dialogue.TlpParametres.Controls("CbxBrowseFlag").Text = vBrowseFlag
                   Dialogue.TlpParametres.Controls("TxbFilter").Text = "*"
                   Dialogue.TlpParametres.Controls("TxbStartingIndex").Text = "0"
                   Dialogue.TlpParametres.Controls("TxbRequestedCount").Text = vRequestedCount
                   Dialogue.BtnOK.PerformClick()
               End Sub
    End Function

    ''' <summary>
    ''' A service node's text is its service type, so this string serves both as an expected detail
    ''' and as the first step of a Noeud path.
    ''' </summary>
    Private Const ContentDirectory As String = "urn:schemas-upnp-org:service:ContentDirectory:1"

    <Fact>
    Public Sub LeMenuAfficheLAppareilSesServicesActionsEtParametres()
        AvecArbre(
            Sub(Fenêtre, Panneau)
                Dim Appareil As TreeNode = Panneau.TvwUPnP.Nodes(0)
                Assert.IsType(Of ClTreeNodeUPnPDevice)(Appareil)
                Assert.Equal("MediaServer de test", Appareil.Text)
                ' Its icon was downloaded and added after the five fixed images.
                Assert.Equal(5, Appareil.ImageIndex)
                Assert.Equal(6, Panneau.ImgLstIconTvwUPnP.Images.Count)
                ' The services and embedded devices together make three child nodes, and each of
                ' them shows image 1.
                Assert.Equal(3, Appareil.Nodes.Count)
                Assert.All(Appareil.Nodes.Cast(Of TreeNode), Sub(s) Assert.Equal(1, s.ImageIndex))
                Dim Browse As TreeNode = Noeud(Panneau, ContentDirectory, "Browse")
                Assert.Equal(2, Browse.ImageIndex)
                Assert.Same(Panneau.CmsNoeudAction, Browse.ContextMenuStrip)
                Assert.Equal({"ObjectID", "BrowseFlag", "Filter", "StartingIndex", "RequestedCount", "SortCriteria", "Result", "NumberReturned", "TotalMatches", "UpdateID"},
                             Browse.Nodes.Cast(Of TreeNode).Select(Function(p) p.Text))
                ' This list follows the order of the names above: the six in parameters show image
                ' 3, and the four out ones, Result to UpdateID, show image 4.
                Assert.Equal({3, 3, 3, 3, 3, 3, 4, 4, 4, 4}, Browse.Nodes.Cast(Of TreeNode).Select(Function(p) p.ImageIndex))
                ' Once the tree is shown, the panel's cursor is the default one.
                Assert.Equal(Cursors.Default, Panneau.Cursor)
            End Sub)
    End Sub

    <Fact>
    Public Sub UnClicMontreLesDetailsDuNoeud()
        AvecArbre(
            Sub(Fenêtre, Panneau)
                Dim Appareil As TreeNode = Panneau.TvwUPnP.Nodes(0)
                Cliquer(Appareil)
                ' A click copies the node's tooltip text, the CrLf-separated fields, into the rich
                ' text box.
                Assert.Equal(Appareil.ToolTipText, Panneau.RtbDisplayCarUPnP.Text)
                Assert.Contains("FriendlyName = MediaServer de test", Panneau.RtbDisplayCarUPnP.Text)
                Assert.Contains("UniqueDeviceName = uuid:", Panneau.RtbDisplayCarUPnP.Text)

                Cliquer(Noeud(Panneau, ContentDirectory))
                Assert.StartsWith("ServiceTypeIdentifier = " & ContentDirectory & vbCrLf & "Id = urn:upnp-org:serviceId:ContentDirectory" & vbCrLf & "LastTransportStatus = ",
                                  Panneau.RtbDisplayCarUPnP.Text)

                Cliquer(Noeud(Panneau, ContentDirectory, "Browse", "BrowseFlag"))
                ' For a parameter, the box shows its data type, then its allowed values between
                ' braces with one tabbed value per line, then the last value read, which is still
                ' empty because no action has run.
                Assert.Equal("string" & vbCrLf & "Valeurs possibles = {" & vbCrLf & vbTab & "BrowseMetadata" & vbCrLf & vbTab & "BrowseDirectChildren" & vbCrLf & vbTab & "}" & vbCrLf & "Dernière valeur lue : ",
                             Panneau.RtbDisplayCarUPnP.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub UneActionSExecuteAvecSesValeursEntrantesEtMontreSesValeursSortantes()
        AvecArbre(
            Sub(Fenêtre, Panneau)
                Using Réponses As New RéponsesAuxFenêtres
                    ' The answer is set before the menu click, because the dialog appears while
                    ' the action starts.
                    Réponses.Dialogue = RéponseBrowse("0", "BrowseDirectChildren", "0")
                    ' A right click selects the action that the menu runs.
                    Dim Browse As TreeNode = Noeud(Panneau, ContentDirectory, "Browse")
                    Browse.EnsureVisible()
                    ' OnMouseDown is protected, so it is called through reflection; a point two
                    ' pixels inside the node's Bounds lands on Browse, which EnsureVisible has
                    ' scrolled into view.
                    GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Panneau.TvwUPnP,
                        {New MouseEventArgs(MouseButtons.Right, 1, Browse.Bounds.X + 2, Browse.Bounds.Y + 2, 0)})
                    Assert.Same(Browse, Panneau.TvwUPnP.SelectedNode)
                    Panneau.ExécuterLactionToolStripMenuItem.PerformClick()
                    Assert.True(Attendre(Function() Panneau.RtbDisplayCarUPnP.Text.StartsWith("Paramètres de retour de l'action Browse")))
                    ' The type shown is UInt32, which is what DuTexte in UPnPService returns for
                    ' the dataType ui4.
                    Assert.Contains("NumberReturned = " & vbCrLf & "4" & vbCrLf & "Type reçu : UInt32", Panneau.RtbDisplayCarUPnP.Text)
                    ' The out values stay on the out parameters, in order.
                    Assert.StartsWith("<DIDL-Lite", CType(Browse.Nodes(6), ClTreeNodeUPnPServiceActionParametre).Value)
                    ' The indices follow the list checked in the first test: index 6 is Result, 7
                    ' is NumberReturned and 1 is BrowseFlag.
                    Assert.Equal("4", CType(Browse.Nodes(7), ClTreeNodeUPnPServiceActionParametre).Value)
                    ' The in values typed are kept for the next time.
                    Assert.Equal("BrowseDirectChildren", CType(Browse.Nodes(1), ClTreeNodeUPnPServiceActionParametre).Value)

                    ' An action without in values runs at once, with no dialog to answer: its dialog,
                    ' if still seen, has closed itself with OK, and a dialog left open is cancelled.
                    Réponses.Dialogue = Sub(Dialogue)
                                            If Dialogue.DialogResult = DialogResult.None Then Dialogue.BtnAnnuler.PerformClick()
                                        End Sub
                    Panneau.TvwUPnP.SelectedNode = Noeud(Panneau, ContentDirectory, "GetSearchCapabilities")
                    Panneau.ExécuterLactionToolStripMenuItem.PerformClick()
                    Assert.True(Attendre(Function() Panneau.RtbDisplayCarUPnP.Text.StartsWith("Paramètres de retour de l'action GetSearchCapabilities")))
                    Assert.Contains("SearchCaps = ", Panneau.RtbDisplayCarUPnP.Text)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub UnAppelQuiEchoueOuSansActionChoisieLeDit()
        AvecArbre(
            Sub(Fenêtre, Panneau)
                Using Réponses As New RéponsesAuxFenêtres
                    Panneau.TvwUPnP.SelectedNode = Panneau.TvwUPnP.Nodes(0)
                    ' The root device node is not an action, so the menu only shows a message and
                    ' nothing is invoked; Réponses records it as the first message.
                    Panneau.ExécuterLactionToolStripMenuItem.PerformClick()
                    Assert.Equal({"Vous devez sélectionner un noeud d'action"}, Réponses.Messages)

                    ' An unknown ObjectID makes the server answer with a SOAP fault; InvokeAction
                    ' turns its errorCode and errorDescription into "UPnP error 701: No such
                    ' object error", which the panel places after its own text.
                    Réponses.Dialogue = RéponseBrowse("inexistant", "BrowseMetadata", "1")
                    Panneau.TvwUPnP.SelectedNode = Noeud(Panneau, ContentDirectory, "Browse")
                    Panneau.ExécuterLactionToolStripMenuItem.PerformClick()
                    ' Two messages are expected: the one above and the failure; the failure
                    ' arrives only after the click returns, so the test waits for it.
                    Assert.True(Attendre(Function() Réponses.Messages.Count = 2))
                    Assert.Equal("Erreur lors de l'appel de l'action Browse pour la raison : UPnP error 701: No such object error", Réponses.Messages(1))
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub FermerLaFenetreArreteLeThreadDeTravail()
        Dim Fil As Threading.Thread = Nothing
        AvecArbre(
            Sub(Fenêtre, Panneau)
                ' MyThread is private, so it is read by reflection while the window is still open.
                Fil = CType(GetType(UCUPnPDisplay).GetField("MyThread", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Panneau), Threading.Thread)
                Assert.True(Fil.IsAlive)
            End Sub)
        ' After AvecArbre has closed the window, Join returns True only if the thread ends within
        ' 5000 ms.
        Assert.True(Fil.Join(5000))
    End Sub

End Class
