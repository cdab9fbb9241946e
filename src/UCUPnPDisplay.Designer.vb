<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UCUPnPDisplay
    Inherits UCAvecShownEtClose

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UCUPnPDisplay))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.TvwUPnP = New System.Windows.Forms.TreeView()
        Me.ImgLstIconTvwUPnP = New System.Windows.Forms.ImageList(Me.components)
        Me.RtbDisplayCarUPnP = New System.Windows.Forms.RichTextBox()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.CmsNoeudAction = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ExécuterLactionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DisplayUPnPToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.CmsNoeudAction.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        resources.ApplyResources(Me.SplitContainer1.Panel1, "SplitContainer1.Panel1")
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer2)
        '
        'SplitContainer1.Panel2
        '
        resources.ApplyResources(Me.SplitContainer1.Panel2, "SplitContainer1.Panel2")
        Me.SplitContainer1.Panel2.Controls.Add(Me.WebBrowser1)
        '
        'SplitContainer2
        '
        resources.ApplyResources(Me.SplitContainer2, "SplitContainer2")
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        resources.ApplyResources(Me.SplitContainer2.Panel1, "SplitContainer2.Panel1")
        Me.SplitContainer2.Panel1.Controls.Add(Me.TvwUPnP)
        Me.SplitContainer2.Panel1.Controls.Add(Me.MenuStrip1)
        '
        'SplitContainer2.Panel2
        '
        resources.ApplyResources(Me.SplitContainer2.Panel2, "SplitContainer2.Panel2")
        Me.SplitContainer2.Panel2.Controls.Add(Me.RtbDisplayCarUPnP)
        '
        'TvwUPnP
        '
        resources.ApplyResources(Me.TvwUPnP, "TvwUPnP")
        Me.TvwUPnP.ImageList = Me.ImgLstIconTvwUPnP
        Me.TvwUPnP.Name = "TvwUPnP"
        '
        'ImgLstIconTvwUPnP
        '
        Me.ImgLstIconTvwUPnP.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImgLstIconTvwUPnP.ImageStream = CType(resources.GetObject("ImgLstIconTvwUPnP.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgLstIconTvwUPnP.TransparentColor = System.Drawing.Color.Transparent
        Me.ImgLstIconTvwUPnP.Images.SetKeyName(0, "UPnPDevice.png")
        Me.ImgLstIconTvwUPnP.Images.SetKeyName(1, "UPnPService.png")
        Me.ImgLstIconTvwUPnP.Images.SetKeyName(2, "Action.png")
        Me.ImgLstIconTvwUPnP.Images.SetKeyName(3, "UPnPParametreIn.png")
        Me.ImgLstIconTvwUPnP.Images.SetKeyName(4, "UPnPParametreOut.png")
        '
        'RtbDisplayCarUPnP
        '
        resources.ApplyResources(Me.RtbDisplayCarUPnP, "RtbDisplayCarUPnP")
        Me.RtbDisplayCarUPnP.Name = "RtbDisplayCarUPnP"
        '
        'WebBrowser1
        '
        resources.ApplyResources(Me.WebBrowser1, "WebBrowser1")
        Me.WebBrowser1.Name = "WebBrowser1"
        '
        'MenuStrip1
        '
        resources.ApplyResources(Me.MenuStrip1, "MenuStrip1")
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DisplayUPnPToolStripMenuItem})
        Me.MenuStrip1.Name = "MenuStrip1"
        '
        'CmsNoeudAction
        '
        resources.ApplyResources(Me.CmsNoeudAction, "CmsNoeudAction")
        Me.CmsNoeudAction.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExécuterLactionToolStripMenuItem})
        Me.CmsNoeudAction.Name = "CmsNoeudAction"
        '
        'ExécuterLactionToolStripMenuItem
        '
        resources.ApplyResources(Me.ExécuterLactionToolStripMenuItem, "ExécuterLactionToolStripMenuItem")
        Me.ExécuterLactionToolStripMenuItem.Name = "ExécuterLactionToolStripMenuItem"
        '
        'DisplayUPnPToolStripMenuItem
        '
        resources.ApplyResources(Me.DisplayUPnPToolStripMenuItem, "DisplayUPnPToolStripMenuItem")
        Me.DisplayUPnPToolStripMenuItem.Name = "DisplayUPnPToolStripMenuItem"
        '
        'UCUPnPDisplay
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "UCUPnPDisplay"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.PerformLayout()
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.CmsNoeudAction.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents TvwUPnP As System.Windows.Forms.TreeView
    Friend WithEvents RtbDisplayCarUPnP As System.Windows.Forms.RichTextBox
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents ImgLstIconTvwUPnP As System.Windows.Forms.ImageList
    Friend WithEvents CmsNoeudAction As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ExécuterLactionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents DisplayUPnPToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
