''' <summary>
''' Runs one UPnP action call with the stored service, action name and inputs, and leaves the
''' outputs in ParamOut. On success it reports back through MyCtrl.Invoke, which runs
''' RaiseEventArgsFinInvokeAction on the control's thread and passes it this instance, so the
''' handler can read ParamOut and NodeAction. EventArgsFinInvokeAction wraps such an instance as
''' event data.
''' </summary>
Public Class InvokeMyAction

    Private ReadOnly MyService As UPNPLib.UPnPService

    Private ReadOnly Action As String

    Private ReadOnly ParamIn As Object

    Public ParamOut As Object

    Public MyCtrl As UCUPnPDisplay

    Public NodeAction As ClTreeNodeUPnPServiceAction

    Public Sub New(ByRef vMyService As UPNPLib.UPnPService, ByRef vAction As String, ByRef vParamIn As Object, ByRef vMyCtrl As UCUPnPDisplay, ByRef vNodeAction As ClTreeNodeUPnPServiceAction)

        MyService = vMyService
        Action = vAction
        ParamIn = vParamIn
        MyCtrl = vMyCtrl
        NodeAction = vNodeAction
    End Sub

    Public Sub InvokeAction()

        Try
            MyService.InvokeAction(Action, ParamIn, ParamOut)
            ' ParamOut is set by the call above before this line runs, and Invoke blocks the
            ' calling thread until the handler has finished.
            MyCtrl.Invoke(New MySubDelegateEventInvokeMyAction(AddressOf MyCtrl.RaiseEventArgsFinInvokeAction), New Object() {Me})
        Catch ex As System.Exception
            ' A failure only shows a message, and no completion is raised for that call; the
            ' worker thread that called this goes on with the next request.
            System.Windows.Forms.MessageBox.Show(My.Resources.ErrorInvokeAction & Action & My.Resources.Reason & ex.Message)
        End Try

    End Sub

    Public Delegate Sub MySubDelegateEventInvokeMyAction(ByRef vInvokeMyActionElem As InvokeMyAction)

End Class

Public Class EventArgsFinInvokeAction
    Inherits EventArgs

    Public InvokeMyActionElem As InvokeMyAction

    Public Sub New(ByRef vInvokeMyActionElem As InvokeMyAction)
        InvokeMyActionElem = vInvokeMyActionElem
    End Sub

End Class
