' Tree node for one action; GetFile names it and adds parameter children.
Imports System.Windows.Forms
Imports System.Net.Sockets
Imports UPNPLib

Public Class ClTreeNodeUPnPServiceAction
    Inherits ClTreeNodeUPnP

    Public Sub New()
        MyBase.New()
    End Sub

End Class
