<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class UserControlInstallationContainer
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
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(UserControlInstallationContainer))
        GB_Installation = New GroupBox()
        B_Quitter = New Button()
        SuspendLayout()
        ' 
        ' GB_Installation
        ' 
        resources.ApplyResources(GB_Installation, "GB_Installation")
        GB_Installation.Name = "GB_Installation"
        GB_Installation.TabStop = False
        ' 
        ' B_Quitter
        ' 
        resources.ApplyResources(B_Quitter, "B_Quitter")
        B_Quitter.BackColor = Color.Transparent
        B_Quitter.BackgroundImage = My.Resources.Resources.sortir_session_icone_6247_48
        B_Quitter.Name = "B_Quitter"
        B_Quitter.UseVisualStyleBackColor = False
        ' 
        ' UserControlInstallationContainer
        ' 
        resources.ApplyResources(Me, "$this")
        AutoScaleMode = AutoScaleMode.Font
        Controls.Add(GB_Installation)
        Controls.Add(B_Quitter)
        DoubleBuffered = True
        Name = "UserControlInstallationContainer"
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents B_Quitter As Button
    Friend WithEvents GB_Installation As GroupBox
End Class
