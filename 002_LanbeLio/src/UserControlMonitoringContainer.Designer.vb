<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class UserControlMonitoringContainer
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserControlMonitoringContainer))
        Me.GB_Installation = New System.Windows.Forms.GroupBox()
        Me.B_Quitter = New System.Windows.Forms.Button()
        Me.B_Start = New System.Windows.Forms.Button()
        Me.B_Stop = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'GB_Installation
        '
        resources.ApplyResources(Me.GB_Installation, "GB_Installation")
        Me.GB_Installation.Name = "GB_Installation"
        Me.GB_Installation.TabStop = False
        '
        'B_Quitter
        '
        resources.ApplyResources(Me.B_Quitter, "B_Quitter")
        Me.B_Quitter.BackColor = System.Drawing.Color.Transparent
        Me.B_Quitter.Name = "B_Quitter"
        Me.B_Quitter.UseVisualStyleBackColor = False
        '
        'B_Start
        '
        resources.ApplyResources(Me.B_Start, "B_Start")
        Me.B_Start.Name = "B_Start"
        Me.B_Start.UseVisualStyleBackColor = True
        '
        'B_Stop
        '
        resources.ApplyResources(Me.B_Stop, "B_Stop")
        Me.B_Stop.Name = "B_Stop"
        Me.B_Stop.UseVisualStyleBackColor = True
        '
        'UserControlMonitoringContainer
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.B_Stop)
        Me.Controls.Add(Me.B_Start)
        Me.Controls.Add(Me.GB_Installation)
        Me.Controls.Add(Me.B_Quitter)
        Me.DoubleBuffered = True
        Me.Name = "UserControlMonitoringContainer"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents B_Quitter As Button
    Friend WithEvents GB_Installation As GroupBox
    Friend WithEvents B_Start As Button
    Friend WithEvents B_Stop As Button
End Class
