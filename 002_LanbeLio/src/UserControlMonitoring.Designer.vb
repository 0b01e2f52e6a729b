<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class UserControlMonitoring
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserControlMonitoring))
        Me.NomLaser = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.L_ErrorRate = New System.Windows.Forms.Label()
        Me.L_TotalCountValue = New System.Windows.Forms.Label()
        Me.L_TotalErrorsValue = New System.Windows.Forms.Label()
        Me.L_TotalMaxDelay = New System.Windows.Forms.Label()
        Me.L_TotalMinDelay = New System.Windows.Forms.Label()
        Me.L_TotalAvgDelay = New System.Windows.Forms.Label()
        Me.L_LiveMaxDelayValue = New System.Windows.Forms.Label()
        Me.L_LiveMinDelayValue = New System.Windows.Forms.Label()
        Me.L_LiveAvgDelayValue = New System.Windows.Forms.Label()
        Me.L_LiveErrorRateValue = New System.Windows.Forms.Label()
        Me.L_LiveErrorRate = New System.Windows.Forms.Label()
        Me.L_TotalErrors = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'NomLaser
        '
        resources.ApplyResources(Me.NomLaser, "NomLaser")
        Me.NomLaser.Name = "NomLaser"
        '
        'L_ErrorRate
        '
        resources.ApplyResources(Me.L_ErrorRate, "L_ErrorRate")
        Me.L_ErrorRate.Name = "L_ErrorRate"
        '
        'L_TotalCountValue
        '
        Me.L_TotalCountValue.ForeColor = System.Drawing.SystemColors.HotTrack
        resources.ApplyResources(Me.L_TotalCountValue, "L_TotalCountValue")
        Me.L_TotalCountValue.Name = "L_TotalCountValue"
        '
        'L_TotalErrorsValue
        '
        Me.L_TotalErrorsValue.ForeColor = System.Drawing.SystemColors.HotTrack
        resources.ApplyResources(Me.L_TotalErrorsValue, "L_TotalErrorsValue")
        Me.L_TotalErrorsValue.Name = "L_TotalErrorsValue"
        '
        'L_TotalMaxDelay
        '
        resources.ApplyResources(Me.L_TotalMaxDelay, "L_TotalMaxDelay")
        Me.L_TotalMaxDelay.Name = "L_TotalMaxDelay"
        '
        'L_TotalMinDelay
        '
        resources.ApplyResources(Me.L_TotalMinDelay, "L_TotalMinDelay")
        Me.L_TotalMinDelay.Name = "L_TotalMinDelay"
        '
        'L_TotalAvgDelay
        '
        resources.ApplyResources(Me.L_TotalAvgDelay, "L_TotalAvgDelay")
        Me.L_TotalAvgDelay.Name = "L_TotalAvgDelay"
        '
        'L_LiveMaxDelayValue
        '
        Me.L_LiveMaxDelayValue.ForeColor = System.Drawing.SystemColors.HotTrack
        resources.ApplyResources(Me.L_LiveMaxDelayValue, "L_LiveMaxDelayValue")
        Me.L_LiveMaxDelayValue.Name = "L_LiveMaxDelayValue"
        '
        'L_LiveMinDelayValue
        '
        Me.L_LiveMinDelayValue.ForeColor = System.Drawing.SystemColors.HotTrack
        resources.ApplyResources(Me.L_LiveMinDelayValue, "L_LiveMinDelayValue")
        Me.L_LiveMinDelayValue.Name = "L_LiveMinDelayValue"
        '
        'L_LiveAvgDelayValue
        '
        Me.L_LiveAvgDelayValue.ForeColor = System.Drawing.SystemColors.HotTrack
        resources.ApplyResources(Me.L_LiveAvgDelayValue, "L_LiveAvgDelayValue")
        Me.L_LiveAvgDelayValue.Name = "L_LiveAvgDelayValue"
        '
        'L_LiveErrorRateValue
        '
        Me.L_LiveErrorRateValue.ForeColor = System.Drawing.SystemColors.HotTrack
        resources.ApplyResources(Me.L_LiveErrorRateValue, "L_LiveErrorRateValue")
        Me.L_LiveErrorRateValue.Name = "L_LiveErrorRateValue"
        '
        'L_LiveErrorRate
        '
        resources.ApplyResources(Me.L_LiveErrorRate, "L_LiveErrorRate")
        Me.L_LiveErrorRate.Name = "L_LiveErrorRate"
        '
        'L_TotalErrors
        '
        resources.ApplyResources(Me.L_TotalErrors, "L_TotalErrors")
        Me.L_TotalErrors.Name = "L_TotalErrors"
        '
        'UserControlMonitoring
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.L_ErrorRate)
        Me.Controls.Add(Me.L_TotalErrorsValue)
        Me.Controls.Add(Me.NomLaser)
        Me.Controls.Add(Me.L_TotalErrors)
        Me.Controls.Add(Me.L_LiveMaxDelayValue)
        Me.Controls.Add(Me.L_TotalCountValue)
        Me.Controls.Add(Me.L_LiveMinDelayValue)
        Me.Controls.Add(Me.L_TotalAvgDelay)
        Me.Controls.Add(Me.L_LiveAvgDelayValue)
        Me.Controls.Add(Me.L_TotalMinDelay)
        Me.Controls.Add(Me.L_TotalMaxDelay)
        Me.Controls.Add(Me.L_LiveErrorRateValue)
        Me.Controls.Add(Me.L_LiveErrorRate)
        Me.DoubleBuffered = True
        Me.Name = "UserControlMonitoring"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents NomLaser As Label
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents L_ErrorRate As Label
    Friend WithEvents L_TotalCountValue As Label
    Friend WithEvents L_TotalErrorsValue As Label
    Friend WithEvents L_TotalMaxDelay As Label
    Friend WithEvents L_TotalMinDelay As Label
    Friend WithEvents L_TotalAvgDelay As Label
    Friend WithEvents L_LiveMaxDelayValue As Label
    Friend WithEvents L_LiveMinDelayValue As Label
    Friend WithEvents L_LiveAvgDelayValue As Label
    Friend WithEvents L_LiveErrorRateValue As Label
    Friend WithEvents L_LiveErrorRate As Label
    Friend WithEvents L_TotalErrors As Label
End Class
