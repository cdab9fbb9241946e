<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class MyDisplayUPnP
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MyDisplayUPnP))
        TabControl1 = New TabControl()
        TpgDisplayUPnP = New TabPage()
        UcuPnPDisplay1 = New UCUPnPDisplay()
        TpgUPnPDLNA = New TabPage()
        UcuPnPDNLA1 = New UCUPnPDNLA()
        TabControl1.SuspendLayout()
        TpgDisplayUPnP.SuspendLayout()
        TpgUPnPDLNA.SuspendLayout()
        SuspendLayout()
        ' 
        ' TabControl1
        ' 
        resources.ApplyResources(TabControl1, "TabControl1")
        TabControl1.Controls.Add(TpgDisplayUPnP)
        TabControl1.Controls.Add(TpgUPnPDLNA)
        TabControl1.Name = "TabControl1"
        TabControl1.SelectedIndex = 0
        ' 
        ' TpgDisplayUPnP
        ' 
        resources.ApplyResources(TpgDisplayUPnP, "TpgDisplayUPnP")
        TpgDisplayUPnP.Controls.Add(UcuPnPDisplay1)
        TpgDisplayUPnP.Name = "TpgDisplayUPnP"
        TpgDisplayUPnP.UseVisualStyleBackColor = True
        ' 
        ' UcuPnPDisplay1
        ' 
        resources.ApplyResources(UcuPnPDisplay1, "UcuPnPDisplay1")
        UcuPnPDisplay1.Name = "UcuPnPDisplay1"
        ' 
        ' TpgUPnPDLNA
        ' 
        resources.ApplyResources(TpgUPnPDLNA, "TpgUPnPDLNA")
        TpgUPnPDLNA.Controls.Add(UcuPnPDNLA1)
        TpgUPnPDLNA.Name = "TpgUPnPDLNA"
        TpgUPnPDLNA.UseVisualStyleBackColor = True
        ' 
        ' UcuPnPDNLA1
        ' 
        resources.ApplyResources(UcuPnPDNLA1, "UcuPnPDNLA1")
        UcuPnPDNLA1.Name = "UcuPnPDNLA1"
        ' 
        ' MyDisplayUPnP
        ' 
        resources.ApplyResources(Me, "$this")
        AutoScaleMode = AutoScaleMode.Font
        Controls.Add(TabControl1)
        Name = "MyDisplayUPnP"
        TabControl1.ResumeLayout(False)
        TpgDisplayUPnP.ResumeLayout(False)
        TpgUPnPDLNA.ResumeLayout(False)
        ResumeLayout(False)
    End Sub


    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TpgDisplayUPnP As TabPage
    Friend WithEvents TpgUPnPDLNA As TabPage
    Friend WithEvents UcuPnPDisplay1 As UCUPnPDisplay
    Friend WithEvents UcuPnPDNLA1 As UCUPnPDNLA
End Class
