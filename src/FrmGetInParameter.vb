' Builds a dialog at load time that asks for the input arguments of one UPnP service action. The
' dialog creates one label plus one input control for each inbound parameter in a
' TableLayoutPanel. Text boxes are re-checked on each edit against the parameter's type and
' min/max range, and OK stays disabled while any control is red. On OK, every input is converted
' into a typed value in TabParametre and written back to the parameter nodes. The caller must set
' NodeAction before showing the form; with no inbound parameter, the form sets DialogResult OK
' during Load.
Imports System.ComponentModel

''' <summary>
''' formulaire d'entrée des valeurs pour passer les paramétres entrants d'une action Upnp, dépendant
''' de son type de données
''' </summary>
Public Class FrmGetInParameter
    ''' <summary>
    ''' le noeud à piloter
    ''' </summary>
    Public NodeAction As ClTreeNodeUPnPServiceAction
    ''' <summary>
    '''  tableau de retour contenant les paramétres de l'action traduits dans leur type d'origine
    ''' </summary>
    Public TabParametre As Object
    ''' <summary>
    ''' tableau contenant les paramétres de l'action sous forme de contrôle
    ''' </summary>
    Friend WithEvents TlpParametres As New TableLayoutPanel
    ''' <summary>
    ''' Input controls in the order the inbound parameters appear among NodeAction's child nodes.
    ''' BtnOK_Click relies on this order to pair each control with its node.
    ''' </summary>
    Private ReadOnly ListBoxValue As New List(Of Control)
    Friend WithEvents MyTextBox As TextBox
    Friend WithEvents MyLabel As Label
    Friend WithEvents MyCombobox As ComboBox
    ''' <summary>
    ''' Counts the inbound parameters added during Load and sizes the Params array in BtnOK_Click.
    ''' </summary>
    Private NbPar As Integer = 0
    ''' <summary>
    ''' A single shared tooltip that shows the current validation error. It is disposed on a
    ''' successful check and recreated on a failure, so only one error tip exists at a time.
    ''' </summary>
    Dim MyToolTip As ToolTip = Nothing
    ''' <summary>
    ''' loading initial du formulaire, création à la volée suivant les propriétés des paramétres entrant
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub FrmGetInParameter_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If NodeAction IsNot Nothing Then
            Text = Text & My.Resources.ForTheAction & NodeAction.Text
            Dim NbParIn As Integer = 0
            For Each Node As ClTreeNodeUPnPServiceActionParametre In NodeAction.Nodes
                If Node.SiDirectionIn Then NbParIn += 1
            Next
            ' With no inbound parameter, TabParametre gets a one-element array holding Nothing.
            ' Setting DialogResult closes a modal dialog without showing any input.
            If NbParIn = 0 Then
                Dim Params(0) As Object
                TabParametre = Params
                DialogResult = DialogResult.OK
                Exit Sub
            End If
            ' The two 50% side columns centre the auto-sized middle column, which holds all labels
            ' and inputs.
            TlpParametres.ColumnCount = 3
            TlpParametres.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50.0F))
            TlpParametres.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize, 150.0F))
            TlpParametres.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50.0F))
            ' Each parameter takes two rows, a label then an input, plus a 50% filler row at the
            ' top and bottom. For example, 3 inbound parameters give 8 rows: row 0 filler, rows
            ' 1–6 auto-sized, row 7 filler.
            TlpParametres.RowCount = NbParIn * 2 + 2
            TlpParametres.RowStyles.Add(New RowStyle(SizeType.Percent, 50.0F))
            For n As Integer = 1 To TlpParametres.RowCount - 2
                TlpParametres.RowStyles.Add(New RowStyle(SizeType.AutoSize, 32.0F))
            Next
            TlpParametres.RowStyles.Add(New RowStyle(SizeType.Percent, 50.0F))

            ' Starts at 1 so the first label lands just below the top filler row.
            Dim Indice As Integer = 1
            For Each Node As ClTreeNodeUPnPServiceActionParametre In NodeAction.Nodes
                If Node.SiDirectionIn Then
                    NbPar += 1
                    ' The control name is the parameter text with spaces removed.
                    ' MyTextBox_Changed finds its control by this name, so the names must differ
                    ' after spaces are removed.
                    MyLabel = New Label With {
                    .Name = "Lbl" & Node.Text.Replace(" ", ""),
                    .Text = Node.Text & " (" & Node.DataType & ")",
                    .TextAlign = ContentAlignment.MiddleLeft
                }
                    TlpParametres.Controls.Add(MyLabel, 1, Indice)
                    MyLabel.Dock = DockStyle.Fill
                    Indice += 1
                    ' A list of allowed values takes priority over the data type and gives a
                    ' drop-down restricted to those values.
                    If Node.AllowedValue.Count > 0 Then
                        MyCombobox = New ComboBox With {
                        .Name = "Cbx" & Node.Text.Replace(" ", ""),
                        .DropDownStyle = ComboBoxStyle.DropDownList
                    }
                        For Each s As String In Node.AllowedValue
                            MyCombobox.Items.Add(s)
                        Next

                        TlpParametres.Controls.Add(MyCombobox, 1, Indice)
                        Indice += 1
                        MyCombobox.Dock = DockStyle.Fill
                        ' In DropDownList mode, setting Text selects the matching item if one
                        ' exists. A default value, when flagged, overrides the stored value.
                        MyCombobox.Text = Node.Value
                        If Node.IfDefaultValue Then MyCombobox.Text = Node.DefaultValue
                        ListBoxValue.Add(MyCombobox)
                        Continue For
                    End If

                    ' This comparison is case-sensitive, while ConvertPar's callers lowercase the
                    ' type first.
                    If Node.DataType = "boolean" Then
                        MyCombobox = New ComboBox With {
                        .Name = "Cbx" & Node.Text.Replace(" ", ""),
                        .DropDownStyle = ComboBoxStyle.DropDownList
                    }
                        MyCombobox.Items.Add("true")
                        MyCombobox.Items.Add("false")

                        TlpParametres.Controls.Add(MyCombobox, 1, Indice)
                        Indice += 1
                        MyCombobox.Dock = DockStyle.Fill
                        ListBoxValue.Add(MyCombobox)
                        MyCombobox.Text = Node.Value
                        If Node.IfDefaultValue Then MyCombobox.Text = Node.DefaultValue
                        Continue For
                    End If
                    MyTextBox = New TextBox With {
                        .Name = "Txb" & Node.Text.Replace(" ", "")
                    }

                    TlpParametres.Controls.Add(MyTextBox, 1, Indice)
                    Indice += 1
                    MyTextBox.Dock = DockStyle.Fill
                    ' The handler is attached, and the box added to ListBoxValue, before Text is
                    ' assigned. The assignment therefore fires MyTextBox_Changed and validates the
                    ' initial value immediately.
                    AddHandler MyTextBox.TextChanged, AddressOf MyTextBox_Changed
                    ListBoxValue.Add(MyTextBox)
                    MyTextBox.Text = Node.Value
                    If Node.IfDefaultValue Then MyTextBox.Text = Node.DefaultValue
                End If
            Next
            Me.Controls.Add(TlpParametres)
            TlpParametres.Dock = DockStyle.Fill
        End If
    End Sub
    ''' <summary>
    ''' cette méthode retourne la variable convertie suivant son type originel
    ''' aprés la conversion d'un string
    ''' </summary>
    ''' <param name="strType">le type en string</param>
    ''' <param name="strVal">la valeur en string</param>
    ''' <returns></returns>
    Private Shared Function ConvertPar(strType As String, strVal As String) As Object
        ' Maps UPnP data type names to .NET types; numeric and date conversions use the current
        ' culture. Bad or out-of-range text throws, and callers catch it. For example, "ui1" with
        ' "300" overflows Byte and throws, and "i4" with an empty string throws a format error.
        Select Case strType
            Case "ui1"
                Return Convert.ToByte(strVal)
            Case "ui2"
                Return Convert.ToUInt16(strVal)
            Case "ui4"
                Return Convert.ToUInt32(strVal)
            Case "i1"
                Return Convert.ToSByte(strVal)
            Case "i2"
                Return Convert.ToInt16(strVal)
            Case "i4"
                Return Convert.ToInt32(strVal)
            Case "int"
                Return Convert.ToInt64(strVal)
            Case "r4", "float"
                Return Convert.ToSingle(strVal)
            Case "r8", "number"
                Return Convert.ToDouble(strVal)
            Case "date", "datetime", "time"
                Return Convert.ToDateTime(strVal)
            Case "string"
                Return strVal
            Case "boolean"
                Return Convert.ToBoolean(strVal)
            Case Else
                ' Any unlisted type throws, which marks that input invalid in the callers.
                Throw New System.Exception(" le type " & strType & " n'est pas traité par la fonction")
        End Select
    End Function

    ''' <summary>
    ''' la saisie d'un textBox arrive ici, teste les limites et teste aussi la conversion dans le type du paramétre
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MyTextBox_Changed(sender As Object, e As EventArgs)
        Dim Par As Object
        ' These 0 defaults are never compared, because the range test below short-circuits on
        ' IfMinMax.
        Dim Min As Object = 0
        Dim Max As Object = 0
        For Indice As Integer = 0 To ListBoxValue.Count - 1
            ' Finds the edited control by name and then reads the node at the same position in
            ' NodeAction.Nodes.
            If ListBoxValue(Indice).Name = DirectCast(sender, Control).Name Then
                Try
                    Par = ConvertPar(DirectCast(NodeAction.Nodes(Indice), ClTreeNodeUPnPServiceActionParametre).DataType.ToLower, ListBoxValue(Indice).Text)
                    If DirectCast(NodeAction.Nodes(Indice), ClTreeNodeUPnPServiceActionParametre).IfMinMax Then
                        Min = ConvertPar(DirectCast(NodeAction.Nodes(Indice), ClTreeNodeUPnPServiceActionParametre).DataType.ToLower, DirectCast(NodeAction.Nodes(Indice), ClTreeNodeUPnPServiceActionParametre).Minimum)
                        Max = ConvertPar(DirectCast(NodeAction.Nodes(Indice), ClTreeNodeUPnPServiceActionParametre).DataType.ToLower, DirectCast(NodeAction.Nodes(Indice), ClTreeNodeUPnPServiceActionParametre).Maximum)
                    End If
                    ' Par, Min and Max are compared as Object values through late binding after
                    ' being converted to the same type.
                    If DirectCast(NodeAction.Nodes(Indice), ClTreeNodeUPnPServiceActionParametre).IfMinMax AndAlso (Par < Min Or Par > Max) Then
                        Throw New System.Exception(My.Resources.MustHave & DirectCast(NodeAction.Nodes(Indice), ClTreeNodeUPnPServiceActionParametre).Text & My.Resources.Between & Min.ToString & My.Resources._And & Max.ToString)
                    End If

                    ' Clearing this control's red colour is not enough on its own: OK is enabled
                    ' only if no other control is still red.
                    ListBoxValue(Indice).BackColor = Color.White
                    Dim BooTestOk As Boolean = True
                    For Each CTRLTest As Control In ListBoxValue
                        If CTRLTest.BackColor = Color.Red Then
                            BooTestOk = False
                            Exit For
                        End If
                    Next
                    If MyToolTip IsNot Nothing Then MyToolTip.Dispose()
                    BtnOK.Enabled = BooTestOk
                Catch ex As System.Exception
                    ' On a conversion or range failure, OK is disabled, the message is shown as a
                    ' tooltip, and the control turns red and takes focus.
                    BtnOK.Enabled = False
                    If MyToolTip IsNot Nothing Then MyToolTip.Dispose()
                    MyToolTip = New ToolTip()
                    MyToolTip.SetToolTip(ListBoxValue(Indice), ex.Message)
                    ListBoxValue(Indice).BackColor = Color.Red
                    ListBoxValue(Indice).Focus()
                End Try
            End If
        Next
    End Sub
    ''' <summary>
    ''' validation : conversion des paramétres dans leur type d'origine et fermeture du formulaire
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        Dim ConversionOK As Boolean = True
        Dim Indice As Integer = 0
        ' Params has one slot per inbound parameter. Indice counts only inbound nodes, so it stays
        ' aligned with ListBoxValue.
        Dim Params(NbPar - 1) As Object
        For Each Node As ClTreeNodeUPnPServiceActionParametre In NodeAction.Nodes
            If Node.SiDirectionIn Then
                Try
                    Params(Indice) = ConvertPar(Node.DataType.ToLower, ListBoxValue(Indice).Text)
                Catch ex As Exception
                    ' Each failed conversion shows its own message box, and the loop continues so
                    ' that every bad input turns red.
                    MessageBox.Show(My.Resources.ConversionErrorOnVariable & Node.Text & My.Resources.ForTheReason & ex.Message)
                    ListBoxValue(Indice).BackColor = Color.Red
                    ConversionOK = False
                End Try
                ' The entered text is stored on the node even when conversion failed, so it is
                ' shown again the next time the form opens.
                Node.Value = ListBoxValue(Indice).Text
                Indice += 1
            End If
        Next
        ' On any failure, TabParametre and DialogResult stay unchanged and the dialog stays open
        ' for correction.
        If ConversionOK Then
            TabParametre = Params
            DialogResult = DialogResult.OK
        End If
    End Sub
    Private Sub BtnAnnuler_Click(sender As Object, e As EventArgs) Handles BtnAnnuler.Click
        ' Only sets DialogResult; TabParametre is left as it was.
        DialogResult = DialogResult.Cancel
    End Sub

End Class
