Imports System.Windows.Forms
Imports System.Net.Sockets
Imports UPNPLib
Imports System.Xml

''' <summary>
''' Tree node for one service of a device; GetFile adds one child node per action, and each action
''' node gets one child per argument.
''' </summary>
Public Class ClTreeNodeUPnPService
    Inherits ClTreeNodeUPnP

#Region "Membres"
    Public MyService As UPnPService
#End Region

    ''' <summary>
    ''' BuildDisplayString must run before ToolTipText is assigned, because the tooltip takes
    ''' MyDisplayString as it stands at that moment.
    ''' </summary>
    Public Sub New(ByRef vService As UPnPService)
        MyBase.New()

        MyService = vService

        ' Construction de la chaine d'affichage
        BuildDisplayString()

        Me.ToolTipText = MyDisplayString
        Me.Text = MyService.ServiceTypeIdentifier
    End Sub

    ''' <summary>
    ''' vNServ.XmlDoc must already hold the device description. Nodes are added without clearing
    ''' existing ones, so each call appends another full set of actions.
    ''' </summary>
    Public Sub GetFile(ByVal vNServ As ClTreeNodeUPnPDevice)
        Dim XmlNode As XmlNode
        Dim XmlNoeudService As XmlNode

        ' Recherche du Noeud dans l'arbre (UDN)
        ' The UDN element's parent is the device element, so the serviceID search below is limited
        ' to this device's element and what it contains.
        XmlNode = RechercherNoeudValeurArbre(vNServ.XmlDoc.ChildNodes, "UDN", vNServ.MyDevice.UniqueDeviceName)

        ' Remontée d'un cran
        XmlNoeudService = XmlNode.ParentNode

        '-----------------------------------------------------------------------
        ' URLBase
        '-----------------------------------------------------------------------
        ' A relative SCPDURL is read against the description's own URL, as a browser reads a link.
        Dim vURLBase As String
        vURLBase = vNServ.descDocURL
        '-----------------------------------------------------------------------

        '-----------------------------------------------------------------------
        'URL Service file
        '-----------------------------------------------------------------------
        Dim StrRel As String
        Dim vUrlFile As String

        ' Recherche du service
        ' The match is the serviceId element itself, so its parent is the service element holding
        ' SCPDURL.
        XmlNode = RechercherNoeudValeurArbre(XmlNoeudService.ChildNodes, "serviceID", MyService.Id)

        ' Remontée d'un cran 
        XmlNoeudService = XmlNode.ParentNode

        ' Recherche du lien relatif
        StrRel = RechercherValeurNoeud(XmlNoeudService.ChildNodes, "SCPDURL")

        vUrlFile = New Uri(New Uri(vURLBase), StrRel).AbsoluteUri
        '-----------------------------------------------------------------------

        ' URLDownLoad
        XmlDoc = ClassGetHTTPFile.URLDownLoadToXml(vUrlFile)

        ' Recherche du noeud
        Dim xListeAction As XmlNode
        ' Both lookups start from the downloaded document root and take the first match in
        ' depth-first order.
        xListeAction = RechercherNoeudArbre(XmlDoc.ChildNodes, "actionList")
        Dim xStateTable As XmlNode
        xStateTable = RechercherNoeudArbre(XmlDoc.ChildNodes, "serviceStateTable")

        ' A service may have no actions, and then no actionList.
        If xListeAction Is Nothing Then Exit Sub

        ' Parcours de la liste
        For Each itAction As XmlNode In xListeAction.ChildNodes
            ' Creation de la Node consacrée aux Actions
            Dim VAction As New ClTreeNodeUPnPServiceAction
            ' Nom de l'action
            VAction.Text = RechercherValeurNoeud(itAction.ChildNodes, "name")
            ' Recherche d'une liste de parametres
            Nodes.Add(VAction)
            Dim xArgumentList As XmlNode
            xArgumentList = RechercherNoeud(itAction.ChildNodes, "argumentList")
            ' S'il y a une liste d'Arguments
            If xArgumentList IsNot Nothing Then
                ' Parcours des Arguments
                For Each itArgument As XmlNode In xArgumentList.ChildNodes
                    Dim VParam As New ClTreeNodeUPnPServiceActionParametre
                    VAction.Nodes.Add(VParam)
                    ' Nom du parametre
                    VParam.Text = RechercherValeurNoeud(itArgument.ChildNodes, "name")
                    ' Determination du sens du parametre
                    ' The comparison ignores case. Any other value, or a missing direction, gives
                    ' False.
                    VParam.SiDirectionIn = (String.Compare(RechercherValeurNoeud(itArgument.ChildNodes, "direction"), "in", True) = 0)

                    ' Determination du type de variable
                    Dim vVariable As String = RechercherValeurNoeud(itArgument.ChildNodes, "relatedStateVariable")
                    ' The argument is linked to its state variable by name, ignoring case. The
                    ' match is the name element, so its parent is the stateVariable.
                    Dim xServVariable As XmlNode = RechercherNoeudValeurArbre(xStateTable.ChildNodes, "name", vVariable)
                    ' Remonté d'un cran
                    xServVariable = xServVariable.ParentNode
                    ' Récupération des informations du type
                    VParam.DataType = RechercherValeurNoeud(xServVariable.ChildNodes, "dataType")
                    Dim xListAllowedValues As XmlNode = _
                        RechercherNoeud(xServVariable.ChildNodes, "allowedValueList")
                    If xListAllowedValues IsNot Nothing Then
                        ' Every child node's text is added in document order, and duplicates are
                        ' kept.
                        For Each itAllowedValue As XmlNode In xListAllowedValues
                            VParam.AllowedValue.Add(itAllowedValue.InnerText)
                        Next
                    End If
                    Dim xDefaultValue As XmlNode = RechercherNoeud(xServVariable.ChildNodes, "defaultValue")
                    If xDefaultValue IsNot Nothing Then
                        VParam.DefaultValue = xDefaultValue.InnerText
                        ' The flag is set whenever the element exists, even if its text is empty.
                        VParam.IfDefaultValue = True
                    End If
                    ' Plage de valeur
                    Dim xAllowedValueRange As XmlNode = RechercherNoeud(xServVariable.ChildNodes, "allowedValueRange")
                    If xAllowedValueRange IsNot Nothing Then
                        Dim xMini As XmlNode = RechercherNoeud(xAllowedValueRange.ChildNodes, "minimum")
                        If xMini IsNot Nothing Then
                            VParam.Minimum = xMini.InnerText
                        End If
                        Dim xMaxi As XmlNode = RechercherNoeud(xAllowedValueRange.ChildNodes, "maximum")
                        If xMaxi IsNot Nothing Then
                            VParam.Maximum = xMaxi.InnerText
                        End If
                        ' This is set when the range element exists, even if minimum or maximum is
                        ' absent; an absent bound stays Nothing. Bounds are kept as text and not
                        ' parsed.
                        VParam.IfMinMax = True
                    End If
                Next 'For Each itArgument As XmlNode In xArgumentList
            End If
        Next

    End Sub

    ''' <summary>
    ''' Lines are separated by CrLf so the tooltip shows one field per line.
    ''' </summary>
    Private Sub BuildDisplayString()
        MyDisplayString = _
          "ServiceTypeIdentifier = " & MyService.ServiceTypeIdentifier & ControlChars.CrLf & _
          "Id = " & MyService.Id & ControlChars.CrLf & _
          "LastTransportStatus = " & MyService.LastTransportStatus
    End Sub

    ' Recherche la présence d'un noeud (1er resultat)
    Public Shared Function RechercherNoeud(ByRef vXmlNodes As XmlNodeList, ByVal vNomNoeud As String) As XmlNode

        ' Parcours de la collection
        For Each itNode As XmlNode In vXmlNodes

            ' ---------
            ' Si valeur trouvée
            ' ---------
            If String.Compare(itNode.Name, vNomNoeud, True) = 0 Then Return itNode

        Next 'For Each itNode As XmlNode In vXmlNodeList

        ' Rien trouvé
        Return Nothing
    End Function

    ' Recherche la valeur d'un noeud (1er resultat)
    Public Shared Function RechercherValeurNoeud(ByRef vXmlNodes As XmlNodeList, ByVal vNomNoeud As String) As String

        ' Parcours de la collection
        For Each itNode As XmlNode In vXmlNodes

            ' ---------
            ' Si valeur trouvée
            ' ---------
            If String.Compare(itNode.Name, vNomNoeud, True) = 0 Then Return itNode.InnerText

        Next 'For Each itNode As XmlNode In vXmlNodeList

        ' Rien trouvé
        Return Nothing
    End Function

    ' Recherche un noeud par nom et valeur (1er resultat) dans l'arbre
    Public Shared Function RechercherNoeudValeurArbre(ByRef vXmlNodes As XmlNodeList, ByVal vNomNoeud As String, ByVal vValeur As String) As XmlNode

        ' Parcours de la collection
        For Each itNode As XmlNode In vXmlNodes

            ' ---------
            ' Si valeur trouvée
            ' ---------
            If String.Compare(itNode.Name, vNomNoeud, True) = 0 And _
               String.Compare(itNode.InnerText, vValeur, True) = 0 Then Return itNode

            ' Tests des noeuds enfant
            Dim Vnode As XmlNode
            ' A node is tested before its descendants, so the search is depth-first preorder.
            Vnode = RechercherNoeudValeurArbre(itNode.ChildNodes, vNomNoeud, vValeur)
            If Vnode IsNot Nothing Then Return Vnode

        Next 'For Each itNode As XmlNode In vXmlNodeList

        ' Rien trouvé
        Return Nothing
    End Function

    ' Recherche un noeud (1er resultat) dans l'arbre
    Public Shared Function RechercherNoeudArbre(ByRef vXmlNodes As XmlNodeList, ByVal vNomNoeud As String) As XmlNode

        ' Parcours de la collection
        For Each itNode As XmlNode In vXmlNodes

            ' ---------
            ' Si valeur trouvée
            ' ---------
            If String.Compare(itNode.Name, vNomNoeud, True) = 0 Then Return itNode

            ' Tests des noeuds enfant
            Dim Vnode As XmlNode
            ' Searches depth-first preorder, matching the name while ignoring case.
            Vnode = RechercherNoeudArbre(itNode.ChildNodes, vNomNoeud)
            If Vnode IsNot Nothing Then Return Vnode

        Next 'For Each itNode As XmlNode In vXmlNodeList

        ' Rien trouvé
        Return Nothing
    End Function

End Class
