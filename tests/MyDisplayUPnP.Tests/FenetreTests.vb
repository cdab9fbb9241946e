Public Class FenetreTests

    <Fact>
    Public Sub LaFenetreOuvreSesDeuxOngletsEtSonShownAtteintLesDeuxPanneaux()
        Using Fenêtre As New MyDisplayUPnP
            ' Shown of the DLNA panel shows its player, whose tab is not the selected one.
            Fenêtre.UcuPnPDNLA1.AxWindowsMediaPlayer1.Visible = False
            Fenêtre.Show()
            Assert.Equal({"Display UPnP", "UPnP DLNA"}, Fenêtre.TabControl1.TabPages.Cast(Of TabPage).Select(Function(p) p.Text))
            Fenêtre.TabControl1.SelectedTab = Fenêtre.TpgUPnPDLNA
            Assert.True(Attendre(Function() Fenêtre.UcuPnPDNLA1.AxWindowsMediaPlayer1.Visible, 5))
        End Using
    End Sub

End Class
