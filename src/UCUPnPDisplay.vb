' Searches the network for UPnP root devices, shows them as a tree of devices, services, actions
' and parameters, and lets the user run an action. A menu click starts one STA worker thread. That
' thread runs the search and builds the nodes under a detached root, then uses Invoke so the
' FinThread handler moves them into TvwUPnP and sets their icons on the UI thread. The worker then
' waits on an AutoResetEvent: the action menu stores an InvokeMyAction in a shared field and
' signals it, and Closing clears NotFini and signals so the loop ends. Output values return
' through FinInvokeAction and are stored in the out-parameter nodes.
Imports System.Runtime.InteropServices
Imports UPNPLib

Public Class UCUPnPDisplay
    Inherits UCAvecShownEtClose

    ''' <summary>
    ''' Set once by the display menu and never cleared, so the search can be started only once per
    ''' control.
    ''' </summary>
    Private MyThread As System.Threading.Thread = Nothing
    ''' <summary>
    ''' Detached root under which the worker thread builds the device tree; it belongs to no
    ''' control, so the worker may fill it before the nodes are moved to TvwUPnP.
    ''' </summary>
    Private ReadOnly MyRacine As New ClTreeNodeUPnP

    'Déclaration d'un évènement de type EventHandler.
    Public Event FinThread(ByVal sender As Object, ByVal e As EventArgs)

    'Déclaration d'un évènement de type EventHandler.
    Public Event FinInvokeAction(ByVal sender As Object, ByVal e As EventArgsFinInvokeAction)

    Public Overrides Sub Shown()
    End Sub

    'Event Handler, this method gets called when the treeview node is clicked.
    Private Sub TvwUPnP_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) _
    Handles TvwUPnP.NodeMouseClick
        ' Device and service nodes show their tooltip text and their XML description, passed
        ' through XmlAsHtmlText so the browser displays the markup instead of rendering it.
        If TypeOf (e.Node) Is ClTreeNodeUPnPDevice Then
            RtbDisplayCarUPnP.Text = e.Node.ToolTipText
            WebBrowser1.DocumentText = XmlAsHtmlText(CType(e.Node, ClTreeNodeUPnPDevice).XmlDoc.InnerXml)
        ElseIf TypeOf (e.Node) Is ClTreeNodeUPnPService Then
            RtbDisplayCarUPnP.Text = e.Node.ToolTipText
            WebBrowser1.DocumentText = XmlAsHtmlText(CType(e.Node, ClTreeNodeUPnPService).XmlDoc.InnerXml)
        ElseIf TypeOf (e.Node) Is ClTreeNodeUPnPServiceActionParametre Then
            ' A parameter's text is its data type, then any allowed values one per line after a
            ' tab, closed by a tab and a brace, then the last value read; with type string and
            ' allowed values A and B this gives string, the PossibleValue line, tab A, tab B, tab
            ' }, then the LastValueRead line.
            Dim ParamActionReadVar As ClTreeNodeUPnPServiceActionParametre = CType(e.Node, ClTreeNodeUPnPServiceActionParametre)
            Dim ValeurRetour As String = ParamActionReadVar.DataType + ControlChars.CrLf

            If ParamActionReadVar.AllowedValue.Count > 0 Then
                ValeurRetour += My.Resources.PossibleValue + ControlChars.CrLf
                For Each Valeur As String In ParamActionReadVar.AllowedValue
                    ValeurRetour += ControlChars.Tab + Valeur + ControlChars.CrLf
                Next
                ValeurRetour += ControlChars.Tab + "}"
            End If
            ValeurRetour += ControlChars.CrLf + My.Resources.LastValueRead + ParamActionReadVar.Value
            RtbDisplayCarUPnP.Text = ValeurRetour
        End If
    End Sub

    Private Shared Function XmlAsHtmlText(ByVal Xml As String) As String
        ' The markup is encoded so the browser shows it as text. For example, "<root>" is shown as
        ' "&lt;root&gt;".
        Return "<html><body><pre>" + System.Net.WebUtility.HtmlEncode(Xml) + "</pre></body></html>"
    End Function

    Private Sub RaiseMyEventFinThread()
        RaiseEvent FinThread(Me, New System.EventArgs())
    End Sub

    ''' <summary>
    ''' Wraps the given action object in the event arguments that UCUPnPDisplay_FinInvokeAction
    ''' reads back through InvokeMyActionElem.
    ''' </summary>
    Sub RaiseEventArgsFinInvokeAction(ByRef vInvokeMyActionElem As InvokeMyAction)
        RaiseEvent FinInvokeAction(Me, New EventArgsFinInvokeAction(vInvokeMyActionElem))
    End Sub

    Public Delegate Sub MySubDelegateEventFinThread()

    ''' <summary>
    ''' Written by the action menu on the UI thread and read by the worker after each wake-up; only
    ''' the last object stored before the worker wakes is run.
    ''' </summary>
    Private MyInvokeMyAction As InvokeMyAction
    ''' <summary>
    ''' Starts unsignaled; each Set wakes the worker once, and several Set calls made before it
    ''' waits collapse into a single wake-up.
    ''' </summary>
    Private ReadOnly MyEvent As New System.Threading.AutoResetEvent(False)
    ''' <summary>
    ''' Checked again after each wake-up, so the wake-up sent by Closing ends the loop without
    ''' running an action.
    ''' </summary>
    Private NotFini As Boolean = True

    Sub ThreadProc()
        Dim FinderUPnP As New UPnPDeviceFinder
        Dim MyDelegate As MySubDelegateEventFinThread
        Try
            Dim colUPnPDevices As UPnPDevices = FinderUPnP.FindByType("upnp:rootdevice", 0)
            ClTreeNodeUPnP.BuildDevice(colUPnPDevices, MyRacine.Nodes)
            MyDelegate = New MySubDelegateEventFinThread(AddressOf RaiseMyEventFinThread)
            ' Invoke runs RaiseMyEventFinThread on the UI thread and waits for it, so the handler
            ' may touch the tree view and the nodes are moved before the worker starts waiting for
            ' actions.
            Invoke(MyDelegate)
            While NotFini
                MyEvent.WaitOne()
                If NotFini Then
                    ' The action runs on this worker thread, so the UI stays responsive while the
                    ' device answers.
                    MyInvokeMyAction.InvokeAction()
                End If
            End While
        Catch Except As Exception
            ' A failed search ends this thread. Later Set calls then run nothing, and the menu
            ' cannot restart it because MyThread stays set. An action's failure is shown by
            ' InvokeAction and does not reach here.
            MessageBox.Show(Except.Message)
        End Try
    End Sub

    Private Sub UCUPnPDisplay_FinThread(ByVal sender As Object, ByVal e As EventArgs) Handles Me.FinThread
        ' Nodes move from the detached root into the tree view, and ParcoursArbre then sets their
        ' icons and context menus.
        For Each NodeItem As Object In MyRacine.Nodes
            TvwUPnP.Nodes.Add(NodeItem)
            ParcoursArbre(TvwUPnP.Nodes)
        Next
        ' Restores the cursor that the display menu set to wait when the search began.
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub ParcoursArbre(ByVal nodes As TreeNodeCollection)
        ' Pre-order walk: a node is handled before its children, so a sub-device without an icon
        ' copies its parent device's image index, which is already set. Every node must be a
        ' ClTreeNodeUPnP or the loop's cast fails.
        For Each Noeud As ClTreeNodeUPnP In nodes
            If TypeOf (Noeud) Is ClTreeNodeUPnPDevice Then
                Dim ClTreeNodeUPnPDevicenode As ClTreeNodeUPnPDevice = CType(Noeud, ClTreeNodeUPnPDevice)
                If ClTreeNodeUPnPDevicenode.localIconFileName <> "" Then
                    'Icon Specific for this Node taken into account in the Form
                    Using Icone As New Bitmap(ClTreeNodeUPnPDevicenode.localIconFileName)
                        TvwUPnP.ImageList.Images.Add(New Bitmap(Icone))
                    End Using
                    ' The new image is last in the list; with five images before it, the added
                    ' icon gets index 5.
                    ClTreeNodeUPnPDevicenode.ImageIndex = TvwUPnP.ImageList.Images.Count - 1
                    ClTreeNodeUPnPDevicenode.SelectedImageIndex = ClTreeNodeUPnPDevicenode.ImageIndex
                Else
                    'No valid icon for this node, take one usable by default
                    If Not ClTreeNodeUPnPDevicenode.Parent Is Nothing Then
                        ClTreeNodeUPnPDevicenode.ImageIndex = ClTreeNodeUPnPDevicenode.Parent.ImageIndex
                        ClTreeNodeUPnPDevicenode.SelectedImageIndex = ClTreeNodeUPnPDevicenode.Parent.SelectedImageIndex
                    Else
                        ' A top-level device without its own icon falls back to image 0.
                        ClTreeNodeUPnPDevicenode.ImageIndex = 0
                        ClTreeNodeUPnPDevicenode.SelectedImageIndex = 0
                    End If
                End If
            ElseIf TypeOf (Noeud) Is ClTreeNodeUPnPService Then
                Noeud.ImageIndex = 1
                Noeud.SelectedImageIndex = 1
            ElseIf TypeOf (Noeud) Is ClTreeNodeUPnPServiceAction Then
                Noeud.ImageIndex = 2
                Noeud.SelectedImageIndex = 2
                ' Only action nodes get the context menu that runs an action.
                Noeud.ContextMenuStrip = CmsNoeudAction
            ElseIf TypeOf (Noeud) Is ClTreeNodeUPnPServiceActionParametre Then
                If CType(Noeud, ClTreeNodeUPnPServiceActionParametre).SiDirectionIn = True Then
                    Noeud.ImageIndex = 3
                    Noeud.SelectedImageIndex = 3
                Else
                    Noeud.ImageIndex = 4
                    Noeud.SelectedImageIndex = 4
                End If
            End If
            ParcoursArbre(Noeud.Nodes)
        Next
    End Sub

    Private Sub ExécuterLactionToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles ExécuterLactionToolStripMenuItem.Click
        ' TvwUPnP_MouseDown selects an action node on right-click, so the node the menu was opened
        ' on is the one checked here.
        If TypeOf (TvwUPnP.SelectedNode) Is ClTreeNodeUPnPServiceAction Then
            Dim FormInputVar As New FrmGetInParameter
            FormInputVar.NodeAction = CType(TvwUPnP.SelectedNode, ClTreeNodeUPnPServiceAction)

            If FormInputVar.ShowDialog() = DialogResult.OK Then
                ' The action's parent node must be its service; its MyService object, the action
                ' name, the entered parameters, this control and the node are packed for the
                ' worker, and Set then wakes it to run them.
                MyInvokeMyAction = New InvokeMyAction(CType(FormInputVar.NodeAction.Parent, ClTreeNodeUPnPService).MyService,
                                                  FormInputVar.NodeAction.Text,
                                                  FormInputVar.TabParametre,
                                                  Me,
                                                  FormInputVar.NodeAction)
                MyEvent.Set()
            End If
        Else
            MessageBox.Show(My.Resources.YouMustSelectAnActionNode)
        End If
    End Sub

    Public Overrides Sub Closing()
        ' Cleared before Set so the woken worker sees it, skips the action and leaves its loop.
        NotFini = False
        MyEvent.Set()
    End Sub

    Private Sub UCUPnPDisplay_FinInvokeAction(sender As Object, e As EventArgsFinInvokeAction) Handles Me.FinInvokeAction
        Dim NodeAction As ClTreeNodeUPnPServiceAction = e.InvokeMyActionElem.NodeAction
        Dim index As Integer = 0
        RtbDisplayCarUPnP.Text = My.Resources.ResultSettingForAction + NodeAction.Text + ControlChars.CrLf + ControlChars.CrLf
        ' Out values are matched by order, because index advances only on out parameters: with
        ' children in a, out b and out c, b takes ParamOut(0) and c takes ParamOut(1). Every child
        ' of the action must be a parameter node for this cast.
        For Each NodeParam As ClTreeNodeUPnPServiceActionParametre In NodeAction.Nodes
            If NodeParam.SiDirectionIn = False Then

                ' Storing the value in the node lets a later click on it show it as the last value
                ' read.
                NodeParam.Value = e.InvokeMyActionElem.ParamOut(index).ToString
                RtbDisplayCarUPnP.Text += NodeParam.Text + " = " + ControlChars.CrLf + e.InvokeMyActionElem.ParamOut(index).ToString +
                    ControlChars.CrLf + My.Resources.ReceiveType + e.InvokeMyActionElem.ParamOut(index).GetType.Name + ControlChars.CrLf + ControlChars.CrLf
                index += 1
            End If
        Next
    End Sub

    Private Sub TvwUPnP_MouseDown(sender As Object, e As MouseEventArgs) Handles TvwUPnP.MouseDown
        Try
            If e.Button = MouseButtons.Right Then

                ' User right clicked on Node, possibly select the node?
                ' Find which node, if any, was under the mouse where the right MouseClick occurred
                Dim tn As TreeNode = TvwUPnP.HitTest(e.Location).Node

                ' TypeOf on Nothing is False, so a right-click on empty space or on a non-action
                ' node leaves the selection unchanged.
                If TypeOf (tn) Is ClTreeNodeUPnPServiceAction Then
                    TvwUPnP.SelectedNode = tn
                End If
            End If
        Catch Except As Exception
            MessageBox.Show(Except.Message)
        End Try
    End Sub

    Private Sub DisplayUPnPToolStripMenuItem_Click(sender As Object, e As EventArgs) _
        Handles DisplayUPnPToolStripMenuItem.Click
        ' MyThread is never reset, so later clicks do nothing, even after the worker has ended.
        If MyThread Is Nothing Then
            MyThread = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf ThreadProc))
            ' The apartment state must be set before Start; the UPnP device finder is a COM object
            ' created on this thread.
            MyThread.SetApartmentState(System.Threading.ApartmentState.STA)
            MyThread.Start()
            Cursor = Cursors.WaitCursor
        End If

    End Sub

End Class
