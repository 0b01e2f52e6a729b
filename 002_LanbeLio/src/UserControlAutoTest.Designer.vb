<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class UserControlAutoTest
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserControlAutoTest))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TrackBarTranslation = New System.Windows.Forms.TrackBar()
        Me.minTranslation = New System.Windows.Forms.Label()
        Me.maxTranslation = New System.Windows.Forms.Label()
        Me.PosActuelTranslation = New System.Windows.Forms.Label()
        Me.TrackBarTilt = New System.Windows.Forms.TrackBar()
        Me.minTilt = New System.Windows.Forms.Label()
        Me.maxTilt = New System.Windows.Forms.Label()
        Me.PostActuelleTilt = New System.Windows.Forms.Label()
        Me.TrackBarRotation = New System.Windows.Forms.TrackBar()
        Me.minRotation = New System.Windows.Forms.Label()
        Me.maxRotation = New System.Windows.Forms.Label()
        Me.PosActuelleRotation = New System.Windows.Forms.Label()
        Me.NomLaser = New System.Windows.Forms.Label()
        CType(Me.TrackBarTranslation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBarTilt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBarRotation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TrackBarTranslation
        '
        resources.ApplyResources(Me.TrackBarTranslation, "TrackBarTranslation")
        Me.TrackBarTranslation.Name = "TrackBarTranslation"
        Me.TrackBarTranslation.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'minTranslation
        '
        resources.ApplyResources(Me.minTranslation, "minTranslation")
        Me.minTranslation.Name = "minTranslation"
        '
        'maxTranslation
        '
        resources.ApplyResources(Me.maxTranslation, "maxTranslation")
        Me.maxTranslation.Name = "maxTranslation"
        '
        'PosActuelTranslation
        '
        resources.ApplyResources(Me.PosActuelTranslation, "PosActuelTranslation")
        Me.PosActuelTranslation.Name = "PosActuelTranslation"
        '
        'TrackBarTilt
        '
        resources.ApplyResources(Me.TrackBarTilt, "TrackBarTilt")
        Me.TrackBarTilt.Name = "TrackBarTilt"
        Me.TrackBarTilt.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'minTilt
        '
        resources.ApplyResources(Me.minTilt, "minTilt")
        Me.minTilt.Name = "minTilt"
        '
        'maxTilt
        '
        resources.ApplyResources(Me.maxTilt, "maxTilt")
        Me.maxTilt.Name = "maxTilt"
        '
        'PostActuelleTilt
        '
        resources.ApplyResources(Me.PostActuelleTilt, "PostActuelleTilt")
        Me.PostActuelleTilt.Name = "PostActuelleTilt"
        '
        'TrackBarRotation
        '
        resources.ApplyResources(Me.TrackBarRotation, "TrackBarRotation")
        Me.TrackBarRotation.Name = "TrackBarRotation"
        Me.TrackBarRotation.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'minRotation
        '
        resources.ApplyResources(Me.minRotation, "minRotation")
        Me.minRotation.Name = "minRotation"
        '
        'maxRotation
        '
        resources.ApplyResources(Me.maxRotation, "maxRotation")
        Me.maxRotation.Name = "maxRotation"
        '
        'PosActuelleRotation
        '
        resources.ApplyResources(Me.PosActuelleRotation, "PosActuelleRotation")
        Me.PosActuelleRotation.Name = "PosActuelleRotation"
        '
        'NomLaser
        '
        resources.ApplyResources(Me.NomLaser, "NomLaser")
        Me.NomLaser.Name = "NomLaser"
        '
        'UserControlAutoTest
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.TrackBarRotation)
        Me.Controls.Add(Me.TrackBarTilt)
        Me.Controls.Add(Me.minRotation)
        Me.Controls.Add(Me.TrackBarTranslation)
        Me.Controls.Add(Me.maxRotation)
        Me.Controls.Add(Me.minTilt)
        Me.Controls.Add(Me.PosActuelleRotation)
        Me.Controls.Add(Me.NomLaser)
        Me.Controls.Add(Me.maxTilt)
        Me.Controls.Add(Me.minTranslation)
        Me.Controls.Add(Me.PostActuelleTilt)
        Me.Controls.Add(Me.maxTranslation)
        Me.Controls.Add(Me.PosActuelTranslation)
        Me.DoubleBuffered = True
        Me.Name = "UserControlAutoTest"
        CType(Me.TrackBarTranslation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBarTilt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBarRotation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents TrackBarTranslation As TrackBar
    Friend WithEvents minTranslation As Label
    Friend WithEvents maxTranslation As Label
    Friend WithEvents PosActuelTranslation As Label
    Friend WithEvents TrackBarTilt As TrackBar
    Friend WithEvents minTilt As Label
    Friend WithEvents maxTilt As Label
    Friend WithEvents PostActuelleTilt As Label
    Friend WithEvents TrackBarRotation As TrackBar
    Friend WithEvents minRotation As Label
    Friend WithEvents maxRotation As Label
    Friend WithEvents PosActuelleRotation As Label
    Friend WithEvents NomLaser As Label
End Class
