Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Helpers of the tests: pumping this thread's messages, and answering the windows that the
''' program opens (message boxes, on any thread, and the parameters dialog).
''' </summary>
Friend Module Outils

    ''' <summary>
    ''' Pumps this thread's messages until vCondition holds or vSecondes pass.
    ''' </summary>
    Friend Function Attendre(vCondition As Func(Of Boolean), Optional vSecondes As Integer = 20) As Boolean
        Dim Fin As Date = Date.Now.AddSeconds(vSecondes)
        Do Until vCondition()
            If Date.Now > Fin Then Return False
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
        Return True
    End Function

    ''' <summary>
    ''' The node's TreeView raises NodeMouseClick (or NodeMouseDoubleClick) as a click would.
    ''' </summary>
    Friend Sub Cliquer(vNode As TreeNode, Optional vDouble As Boolean = False)
        Dim Méthode As MethodInfo = GetType(TreeView).GetMethod(If(vDouble, "OnNodeMouseDoubleClick", "OnNodeMouseClick"), BindingFlags.NonPublic Or BindingFlags.Instance)
        Méthode.Invoke(vNode.TreeView, {New TreeNodeMouseClickEventArgs(vNode, MouseButtons.Left, If(vDouble, 2, 1), 0, 0)})
    End Sub

    ''' <summary>
    ''' While it lives, closes each message box that opens and keeps its text, and hands each
    ''' parameters dialog, once shown, to Dialogue.
    ''' </summary>
    Friend Class RéponsesAuxFenêtres
        Implements IDisposable

        Public ReadOnly Messages As New List(Of String)
        Public Dialogue As Action(Of FrmGetInParameter)
        Private ReadOnly Vues As New HashSet(Of Form)
        Private ReadOnly Minuterie As New System.Windows.Forms.Timer With {.Interval = 100}

        Public Sub New()
            AddHandler Minuterie.Tick, AddressOf Répondre
            Minuterie.Start()
        End Sub

        Private Sub Répondre(sender As Object, e As EventArgs)
            For Each Fenêtre As Form In Application.OpenForms.Cast(Of Form).ToList()
                If Vues.Contains(Fenêtre) OrElse Not Fenêtre.Visible Then Continue For
                If Fenêtre.GetType().Name = "MessageBoxForm" Then
                    Vues.Add(Fenêtre)
                    Messages.Add(CStr(Fenêtre.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Fenêtre)))
                    Fenêtre.BeginInvoke(New Action(AddressOf Fenêtre.Close))
                ElseIf TypeOf Fenêtre Is FrmGetInParameter AndAlso Dialogue IsNot Nothing Then
                    Vues.Add(Fenêtre)
                    Dialogue(CType(Fenêtre, FrmGetInParameter))
                End If
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Minuterie.Dispose()
        End Sub
    End Class

End Module
