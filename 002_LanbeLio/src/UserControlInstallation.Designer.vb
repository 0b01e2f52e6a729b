<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class UserControlInstallation
    Inherits System.Windows.Forms.UserControl

    'UserControl1 remplace la méthode Dispose pour nettoyer la liste des composants.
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
        components = New ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(UserControlInstallation))
        ToolTip1 = New ToolTip(components)
        RB_Rouge = New RadioButton()
        RB_Vert = New RadioButton()
        RB_RougeVert = New RadioButton()
        RB_Eteint = New RadioButton()
        NomLaser = New Label()
        CB_modulation = New CheckBox()
        SuspendLayout()
        ' 
        ' RB_Rouge
        ' 
        resources.ApplyResources(RB_Rouge, "RB_Rouge")
        RB_Rouge.Name = "RB_Rouge"
        RB_Rouge.TabStop = True
        RB_Rouge.UseVisualStyleBackColor = True
        ' 
        ' RB_Vert
        ' 
        resources.ApplyResources(RB_Vert, "RB_Vert")
        RB_Vert.Name = "RB_Vert"
        RB_Vert.TabStop = True
        RB_Vert.UseVisualStyleBackColor = True
        ' 
        ' RB_RougeVert
        ' 
        resources.ApplyResources(RB_RougeVert, "RB_RougeVert")
        RB_RougeVert.Name = "RB_RougeVert"
        RB_RougeVert.TabStop = True
        RB_RougeVert.UseVisualStyleBackColor = True
        ' 
        ' RB_Eteint
        ' 
        resources.ApplyResources(RB_Eteint, "RB_Eteint")
        RB_Eteint.Name = "RB_Eteint"
        RB_Eteint.TabStop = True
        RB_Eteint.UseVisualStyleBackColor = True
        ' 
        ' NomLaser
        ' 
        resources.ApplyResources(NomLaser, "NomLaser")
        NomLaser.Name = "NomLaser"
        ' 
        ' CB_modulation
        ' 
        resources.ApplyResources(CB_modulation, "CB_modulation")
        CB_modulation.Name = "CB_modulation"
        CB_modulation.UseVisualStyleBackColor = True
        ' 
        ' UserControlInstallation
        ' 
        resources.ApplyResources(Me, "$this")
        AutoScaleMode = AutoScaleMode.Font
        Controls.Add(CB_modulation)
        Controls.Add(NomLaser)
        Controls.Add(RB_Eteint)
        Controls.Add(RB_RougeVert)
        Controls.Add(RB_Vert)
        Controls.Add(RB_Rouge)
        DoubleBuffered = True
        Name = "UserControlInstallation"
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents RB_Rouge As RadioButton
    Friend WithEvents RB_Vert As RadioButton
    Friend WithEvents RB_RougeVert As RadioButton
    Friend WithEvents RB_Eteint As RadioButton
    Friend WithEvents NomLaser As Label
    Friend WithEvents CB_modulation As CheckBox
End Class
