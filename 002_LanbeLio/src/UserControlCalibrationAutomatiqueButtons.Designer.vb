<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlCalibrationAutomatiqueButtons
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserControlCalibrationAutomatiqueButtons))
        Me.B_Demarrer = New System.Windows.Forms.Button()
        Me.PB_Calibration = New System.Windows.Forms.ProgressBar()
        Me.B_ArretCalibration = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'B_Demarrer
        '
        resources.ApplyResources(Me.B_Demarrer, "B_Demarrer")
        Me.B_Demarrer.Name = "B_Demarrer"
        Me.B_Demarrer.UseVisualStyleBackColor = True
        '
        'PB_Calibration
        '
        resources.ApplyResources(Me.PB_Calibration, "PB_Calibration")
        Me.PB_Calibration.Name = "PB_Calibration"
        '
        'B_ArretCalibration
        '
        resources.ApplyResources(Me.B_ArretCalibration, "B_ArretCalibration")
        Me.B_ArretCalibration.Name = "B_ArretCalibration"
        Me.B_ArretCalibration.UseVisualStyleBackColor = True
        '
        'UserControlCalibrationAutomatiqueButtons
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.B_ArretCalibration)
        Me.Controls.Add(Me.PB_Calibration)
        Me.Controls.Add(Me.B_Demarrer)
        Me.Name = "UserControlCalibrationAutomatiqueButtons"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents B_Demarrer As Button
    Friend WithEvents PB_Calibration As ProgressBar
    Friend WithEvents B_ArretCalibration As Button
End Class
