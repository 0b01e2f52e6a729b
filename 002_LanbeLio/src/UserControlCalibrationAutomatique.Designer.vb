<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlCalibrationAutomatique
    Inherits System.Windows.Forms.UserControl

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserControlCalibrationAutomatique))
        Me.CB_Materiel = New System.Windows.Forms.CheckBox()
        Me.TB_Rotation_Vert = New System.Windows.Forms.TextBox()
        Me.TB_Tilt_Vert = New System.Windows.Forms.TextBox()
        Me.TB_Translation_Vert = New System.Windows.Forms.TextBox()
        Me.TB_Rotation_Rouge = New System.Windows.Forms.TextBox()
        Me.TB_Tilt_Rouge = New System.Windows.Forms.TextBox()
        Me.TB_Translation_Rouge = New System.Windows.Forms.TextBox()
        Me.TB_New_Rotation_Vert = New System.Windows.Forms.TextBox()
        Me.TB_New_Tilt_Vert = New System.Windows.Forms.TextBox()
        Me.TB_New_Translation_Vert = New System.Windows.Forms.TextBox()
        Me.TB_New_Rotation_Rouge = New System.Windows.Forms.TextBox()
        Me.TB_New_Tilt_Rouge = New System.Windows.Forms.TextBox()
        Me.TB_New_Translation_Rouge = New System.Windows.Forms.TextBox()
        Me.CB_Rouge = New System.Windows.Forms.CheckBox()
        Me.CB_Vert = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'CB_Materiel
        '
        resources.ApplyResources(Me.CB_Materiel, "CB_Materiel")
        Me.CB_Materiel.Checked = True
        Me.CB_Materiel.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CB_Materiel.Name = "CB_Materiel"
        Me.CB_Materiel.UseVisualStyleBackColor = True
        '
        'TB_Rotation_Vert
        '
        Me.TB_Rotation_Vert.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.TB_Rotation_Vert, "TB_Rotation_Vert")
        Me.TB_Rotation_Vert.Name = "TB_Rotation_Vert"
        Me.TB_Rotation_Vert.ReadOnly = True
        Me.TB_Rotation_Vert.Tag = "26"
        '
        'TB_Tilt_Vert
        '
        Me.TB_Tilt_Vert.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.TB_Tilt_Vert, "TB_Tilt_Vert")
        Me.TB_Tilt_Vert.Name = "TB_Tilt_Vert"
        Me.TB_Tilt_Vert.ReadOnly = True
        Me.TB_Tilt_Vert.Tag = "25"
        '
        'TB_Translation_Vert
        '
        Me.TB_Translation_Vert.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.TB_Translation_Vert, "TB_Translation_Vert")
        Me.TB_Translation_Vert.Name = "TB_Translation_Vert"
        Me.TB_Translation_Vert.ReadOnly = True
        Me.TB_Translation_Vert.Tag = "24"
        '
        'TB_Rotation_Rouge
        '
        Me.TB_Rotation_Rouge.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.TB_Rotation_Rouge, "TB_Rotation_Rouge")
        Me.TB_Rotation_Rouge.Name = "TB_Rotation_Rouge"
        Me.TB_Rotation_Rouge.ReadOnly = True
        Me.TB_Rotation_Rouge.Tag = "23"
        '
        'TB_Tilt_Rouge
        '
        Me.TB_Tilt_Rouge.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.TB_Tilt_Rouge, "TB_Tilt_Rouge")
        Me.TB_Tilt_Rouge.Name = "TB_Tilt_Rouge"
        Me.TB_Tilt_Rouge.ReadOnly = True
        Me.TB_Tilt_Rouge.Tag = "22"
        '
        'TB_Translation_Rouge
        '
        Me.TB_Translation_Rouge.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.TB_Translation_Rouge, "TB_Translation_Rouge")
        Me.TB_Translation_Rouge.Name = "TB_Translation_Rouge"
        Me.TB_Translation_Rouge.ReadOnly = True
        Me.TB_Translation_Rouge.Tag = "21"
        '
        'TB_New_Rotation_Vert
        '
        Me.TB_New_Rotation_Vert.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.TB_New_Rotation_Vert, "TB_New_Rotation_Vert")
        Me.TB_New_Rotation_Vert.Name = "TB_New_Rotation_Vert"
        Me.TB_New_Rotation_Vert.ReadOnly = True
        Me.TB_New_Rotation_Vert.Tag = "26"
        '
        'TB_New_Tilt_Vert
        '
        Me.TB_New_Tilt_Vert.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.TB_New_Tilt_Vert, "TB_New_Tilt_Vert")
        Me.TB_New_Tilt_Vert.Name = "TB_New_Tilt_Vert"
        Me.TB_New_Tilt_Vert.ReadOnly = True
        Me.TB_New_Tilt_Vert.Tag = "25"
        '
        'TB_New_Translation_Vert
        '
        Me.TB_New_Translation_Vert.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.TB_New_Translation_Vert, "TB_New_Translation_Vert")
        Me.TB_New_Translation_Vert.Name = "TB_New_Translation_Vert"
        Me.TB_New_Translation_Vert.ReadOnly = True
        Me.TB_New_Translation_Vert.Tag = "24"
        '
        'TB_New_Rotation_Rouge
        '
        Me.TB_New_Rotation_Rouge.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.TB_New_Rotation_Rouge, "TB_New_Rotation_Rouge")
        Me.TB_New_Rotation_Rouge.Name = "TB_New_Rotation_Rouge"
        Me.TB_New_Rotation_Rouge.ReadOnly = True
        Me.TB_New_Rotation_Rouge.Tag = "23"
        '
        'TB_New_Tilt_Rouge
        '
        Me.TB_New_Tilt_Rouge.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.TB_New_Tilt_Rouge, "TB_New_Tilt_Rouge")
        Me.TB_New_Tilt_Rouge.Name = "TB_New_Tilt_Rouge"
        Me.TB_New_Tilt_Rouge.ReadOnly = True
        Me.TB_New_Tilt_Rouge.Tag = "22"
        '
        'TB_New_Translation_Rouge
        '
        Me.TB_New_Translation_Rouge.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.TB_New_Translation_Rouge, "TB_New_Translation_Rouge")
        Me.TB_New_Translation_Rouge.Name = "TB_New_Translation_Rouge"
        Me.TB_New_Translation_Rouge.ReadOnly = True
        Me.TB_New_Translation_Rouge.Tag = "21"
        '
        'CB_Rouge
        '
        resources.ApplyResources(Me.CB_Rouge, "CB_Rouge")
        Me.CB_Rouge.Checked = True
        Me.CB_Rouge.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CB_Rouge.Name = "CB_Rouge"
        Me.CB_Rouge.UseVisualStyleBackColor = True
        '
        'CB_Vert
        '
        resources.ApplyResources(Me.CB_Vert, "CB_Vert")
        Me.CB_Vert.Checked = True
        Me.CB_Vert.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CB_Vert.Name = "CB_Vert"
        Me.CB_Vert.UseVisualStyleBackColor = True
        '
        'UserControlCalibrationAutomatique
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.CB_Vert)
        Me.Controls.Add(Me.CB_Rouge)
        Me.Controls.Add(Me.TB_New_Rotation_Vert)
        Me.Controls.Add(Me.TB_New_Tilt_Vert)
        Me.Controls.Add(Me.TB_New_Translation_Vert)
        Me.Controls.Add(Me.TB_New_Rotation_Rouge)
        Me.Controls.Add(Me.TB_New_Tilt_Rouge)
        Me.Controls.Add(Me.TB_New_Translation_Rouge)
        Me.Controls.Add(Me.TB_Rotation_Vert)
        Me.Controls.Add(Me.TB_Tilt_Vert)
        Me.Controls.Add(Me.TB_Translation_Vert)
        Me.Controls.Add(Me.TB_Rotation_Rouge)
        Me.Controls.Add(Me.TB_Tilt_Rouge)
        Me.Controls.Add(Me.TB_Translation_Rouge)
        Me.Controls.Add(Me.CB_Materiel)
        Me.DoubleBuffered = True
        Me.Name = "UserControlCalibrationAutomatique"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents CB_Materiel As CheckBox
    Friend WithEvents TB_Rotation_Vert As TextBox
    Friend WithEvents TB_Tilt_Vert As TextBox
    Friend WithEvents TB_Translation_Vert As TextBox
    Friend WithEvents TB_Rotation_Rouge As TextBox
    Friend WithEvents TB_Tilt_Rouge As TextBox
    Friend WithEvents TB_Translation_Rouge As TextBox
    Friend WithEvents TB_New_Rotation_Vert As TextBox
    Friend WithEvents TB_New_Tilt_Vert As TextBox
    Friend WithEvents TB_New_Translation_Vert As TextBox
    Friend WithEvents TB_New_Rotation_Rouge As TextBox
    Friend WithEvents TB_New_Tilt_Rouge As TextBox
    Friend WithEvents TB_New_Translation_Rouge As TextBox
    Friend WithEvents CB_Rouge As CheckBox
    Friend WithEvents CB_Vert As CheckBox
End Class
