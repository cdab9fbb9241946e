' Tree node for one action argument; GetFile fills these fields from the argument and its related
' state variable.
Imports System.Windows.Forms
Imports System.Net.Sockets
Imports UPNPLib

Public Class ClTreeNodeUPnPServiceActionParametre
    Inherits ClTreeNodeUPnP

#Region "Members"
    Public SiDirectionIn As Boolean
    Public DataType As String       ' si variable = Ui2, ...
    Public AllowedValue As New List(Of String)
    ''' <summary>
    ''' Only meaningful when IfDefaultValue is True.
    ''' </summary>
    Public DefaultValue As String
    Public Minimum As String
    Public Maximum As String
    Public IfDefaultValue As Boolean = False
    ''' <summary>
    ''' Set True whenever allowedValueRange exists, even if minimum or maximum is missing.
    ''' </summary>
    Public IfMinMax As Boolean = False
    Public Value As String
#End Region

#Region "Constructeurs"
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

End Class
