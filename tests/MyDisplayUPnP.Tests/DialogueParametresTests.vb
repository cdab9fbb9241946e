''' <summary>
''' Builds an action with six parameters, five of them In, opens FrmGetInParameter on it and drives
''' the entry controls by name through TlpParametres.Controls. The test checks which control each In
''' parameter gets, that a wrong or out-of-range entry turns its field red and disables BtnOK, and
''' that OK leaves TabParametre holding each entry converted to its parameter's data type, in the
''' action's order.
''' </summary>
Public Class DialogueParametresTests

    ''' <summary>
    ''' The direction defaults to In; passing False makes an out parameter, which the dialog gives
    ''' no control.
    ''' </summary>
    Private Shared Function Paramètre(vNom As String, vType As String, Optional vIn As Boolean = True) As ClTreeNodeUPnPServiceActionParametre
        Return New ClTreeNodeUPnPServiceActionParametre With {.Text = vNom, .DataType = vType, .SiDirectionIn = vIn}
    End Function

    <Fact>
    Public Sub UneSaisieEstVerifieeEtConvertieSelonLeTypeEtLaPlageDuParametre()
        Dim Nombre As ClTreeNodeUPnPServiceActionParametre = Paramètre("Nombre", "ui4")
        ' With IfMinMax set, Nombre's entry must lie between 1 and 10.
        Nombre.IfMinMax = True
        Nombre.Minimum = "1"
        Nombre.Maximum = "10"
        Dim Choix As ClTreeNodeUPnPServiceActionParametre = Paramètre("Choix", "string")
        Choix.AllowedValue.AddRange({"A", "B"})
        Choix.IfDefaultValue = True
        Choix.DefaultValue = "B"
        Dim Action As New ClTreeNodeUPnPServiceAction With {.Text = "Essai"}
        Action.Nodes.AddRange({Nombre, Paramètre("Décalage", "i1"), Paramètre("Quand", "dateTime"), Paramètre("Actif", "boolean"), Choix, Paramètre("Sortie", "string", False)})

        Using Dialogue As New FrmGetInParameter With {.NodeAction = Action}
            Dialogue.Show()
            Dim Saisie As Control.ControlCollection = Dialogue.TlpParametres.Controls
            ' Names are "Lbl", "Txb" or "Cbx" followed by the parameter's Text, in the action's
            ' order; Sortie, the out parameter, gets no controls.
            Assert.Equal({"LblNombre", "TxbNombre", "LblDécalage", "TxbDécalage", "LblQuand", "TxbQuand", "LblActif", "CbxActif", "LblChoix", "CbxChoix"},
                         Saisie.Cast(Of Control).Select(Function(c) c.Name))
            ' A list of allowed values opens on the default value; a boolean is a list too.
            Assert.Equal({"A", "B"}, CType(Saisie("CbxChoix"), ComboBox).Items.Cast(Of String))
            Assert.Equal("B", Saisie("CbxChoix").Text)
            Assert.Equal({"true", "false"}, CType(Saisie("CbxActif"), ComboBox).Items.Cast(Of String))

            ' The empty fields are checked at once; a dateTime is read as a date.
            Assert.Equal(Color.Red, Saisie("TxbQuand").BackColor)
            Saisie("TxbQuand").Text = "2026-12-14T10:30:00"
            Assert.Equal(Color.White, Saisie("TxbQuand").BackColor)
            ' "abc" is not a number, "11" is above Maximum 10, and "-1" is below Minimum 1 and
            ' negative for the unsigned ui4.
            For Each Faux As String In {"abc", "11", "-1"}
                Saisie("TxbNombre").Text = Faux
                Assert.Equal(Color.Red, Saisie("TxbNombre").BackColor)
                Assert.False(Dialogue.BtnOK.Enabled)
            Next
            Saisie("TxbNombre").Text = "7"
            ' A signed byte may be negative.
            Saisie("TxbDécalage").Text = "-5"
            ' Once Nombre is 7 and Décalage is -5, every text field holds a valid value, so BtnOK
            ' is enabled.
            Assert.Equal(Color.White, Saisie("TxbNombre").BackColor)
            Assert.True(Dialogue.BtnOK.Enabled)
            Saisie("CbxActif").Text = "true"

            Dialogue.BtnOK.PerformClick()
            Assert.Equal(DialogResult.OK, Dialogue.DialogResult)
            ' Only the five In parameters appear: ui4 gives UInteger 7, i1 gives SByte -5,
            ' dateTime gives a Date, boolean "true" gives True, and Choix keeps its default "B".
            Assert.Equal(New Object() {7UI, CSByte(-5), New Date(2026, 12, 14, 10, 30, 0), True, "B"}, CType(Dialogue.TabParametre, Object()))
        End Using
    End Sub

End Class
