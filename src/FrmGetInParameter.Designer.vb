<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmGetInParameter
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmGetInParameter))
        BtnOK = New Button()
        BtnAnnuler = New Button()
        SuspendLayout()
        ' 
        ' BtnOK
        ' 
        resources.ApplyResources(BtnOK, "BtnOK")
        BtnOK.Name = "BtnOK"
        BtnOK.UseVisualStyleBackColor = True
        ' 
        ' BtnAnnuler
        ' 
        resources.ApplyResources(BtnAnnuler, "BtnAnnuler")
        BtnAnnuler.Name = "BtnAnnuler"
        BtnAnnuler.UseVisualStyleBackColor = True
        ' 
        ' FrmGetInParameter
        ' 
        resources.ApplyResources(Me, "$this")
        AutoScaleMode = AutoScaleMode.Font
        Controls.Add(BtnAnnuler)
        Controls.Add(BtnOK)
        Name = "FrmGetInParameter"
        ResumeLayout(False)
    End Sub

    Friend WithEvents BtnOK As Button
    Friend WithEvents BtnAnnuler As Button
End Class
