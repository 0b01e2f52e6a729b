<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlAutoDeplacementPosition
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserControlAutoDeplacementPosition))
        Me.Lbl_ZCur = New System.Windows.Forms.Label()
        Me.Lbl_YCur = New System.Windows.Forms.Label()
        Me.Lbl_XCur = New System.Windows.Forms.Label()
        Me.Lbl_ZMax = New System.Windows.Forms.Label()
        Me.Lbl_ZMin = New System.Windows.Forms.Label()
        Me.Lbl_YMax = New System.Windows.Forms.Label()
        Me.Lbl_YMin = New System.Windows.Forms.Label()
        Me.Lbl_XMax = New System.Windows.Forms.Label()
        Me.Lbl_XMin = New System.Windows.Forms.Label()
        Me.Lbl_Z = New System.Windows.Forms.Label()
        Me.Lbl_Y = New System.Windows.Forms.Label()
        Me.Lbl_X = New System.Windows.Forms.Label()
        Me.B_DemarrerManuel = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Quitter = New System.Windows.Forms.Button()
        Me.ConsigneX = New System.Windows.Forms.TextBox()
        Me.ConsigneY = New System.Windows.Forms.TextBox()
        Me.ConsigneZ = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ButtonReset = New System.Windows.Forms.Button()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.GroupBox1.SuspendLayout
        CType(Me.PictureBox1,System.ComponentModel.ISupportInitialize).BeginInit
        Me.GroupBox3.SuspendLayout
        Me.SuspendLayout
        '
        'Lbl_ZCur
        '
        resources.ApplyResources(Me.Lbl_ZCur, "Lbl_ZCur")
        Me.Lbl_ZCur.Name = "Lbl_ZCur"
        '
        'Lbl_YCur
        '
        resources.ApplyResources(Me.Lbl_YCur, "Lbl_YCur")
        Me.Lbl_YCur.Name = "Lbl_YCur"
        '
        'Lbl_XCur
        '
        resources.ApplyResources(Me.Lbl_XCur, "Lbl_XCur")
        Me.Lbl_XCur.Name = "Lbl_XCur"
        '
        'Lbl_ZMax
        '
        resources.ApplyResources(Me.Lbl_ZMax, "Lbl_ZMax")
        Me.Lbl_ZMax.Name = "Lbl_ZMax"
        '
        'Lbl_ZMin
        '
        resources.ApplyResources(Me.Lbl_ZMin, "Lbl_ZMin")
        Me.Lbl_ZMin.Name = "Lbl_ZMin"
        '
        'Lbl_YMax
        '
        resources.ApplyResources(Me.Lbl_YMax, "Lbl_YMax")
        Me.Lbl_YMax.Name = "Lbl_YMax"
        '
        'Lbl_YMin
        '
        resources.ApplyResources(Me.Lbl_YMin, "Lbl_YMin")
        Me.Lbl_YMin.Name = "Lbl_YMin"
        '
        'Lbl_XMax
        '
        resources.ApplyResources(Me.Lbl_XMax, "Lbl_XMax")
        Me.Lbl_XMax.Name = "Lbl_XMax"
        '
        'Lbl_XMin
        '
        resources.ApplyResources(Me.Lbl_XMin, "Lbl_XMin")
        Me.Lbl_XMin.Name = "Lbl_XMin"
        '
        'Lbl_Z
        '
        resources.ApplyResources(Me.Lbl_Z, "Lbl_Z")
        Me.Lbl_Z.Name = "Lbl_Z"
        '
        'Lbl_Y
        '
        resources.ApplyResources(Me.Lbl_Y, "Lbl_Y")
        Me.Lbl_Y.Name = "Lbl_Y"
        '
        'Lbl_X
        '
        resources.ApplyResources(Me.Lbl_X, "Lbl_X")
        Me.Lbl_X.Name = "Lbl_X"
        '
        'B_DemarrerManuel
        '
        resources.ApplyResources(Me.B_DemarrerManuel, "B_DemarrerManuel")
        Me.B_DemarrerManuel.Name = "B_DemarrerManuel"
        Me.B_DemarrerManuel.TabStop = false
        Me.B_DemarrerManuel.UseVisualStyleBackColor = true
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.GroupBox1.Controls.Add(Me.Lbl_ZCur)
        Me.GroupBox1.Controls.Add(Me.Lbl_YCur)
        Me.GroupBox1.Controls.Add(Me.Lbl_XCur)
        Me.GroupBox1.Controls.Add(Me.Lbl_Y)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Lbl_Z)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Lbl_X)
        Me.GroupBox1.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = false
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = false
        '
        'Quitter
        '
        resources.ApplyResources(Me.Quitter, "Quitter")
        Me.Quitter.BackColor = System.Drawing.Color.Transparent
        Me.Quitter.Name = "Quitter"
        Me.Quitter.TabStop = false
        Me.Quitter.UseVisualStyleBackColor = false
        '
        'ConsigneX
        '
        resources.ApplyResources(Me.ConsigneX, "ConsigneX")
        Me.ConsigneX.Name = "ConsigneX"
        '
        'ConsigneY
        '
        resources.ApplyResources(Me.ConsigneY, "ConsigneY")
        Me.ConsigneY.Name = "ConsigneY"
        '
        'ConsigneZ
        '
        resources.ApplyResources(Me.ConsigneZ, "ConsigneZ")
        Me.ConsigneZ.Name = "ConsigneZ"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.ConsigneY)
        Me.GroupBox3.Controls.Add(Me.ConsigneZ)
        Me.GroupBox3.Controls.Add(Me.Lbl_XMin)
        Me.GroupBox3.Controls.Add(Me.Lbl_XMax)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.ConsigneX)
        Me.GroupBox3.Controls.Add(Me.Lbl_YMin)
        Me.GroupBox3.Controls.Add(Me.Lbl_YMax)
        Me.GroupBox3.Controls.Add(Me.Lbl_ZMin)
        Me.GroupBox3.Controls.Add(Me.Lbl_ZMax)
        Me.GroupBox3.Controls.Add(Me.ButtonReset)
        Me.GroupBox3.Controls.Add(Me.B_DemarrerManuel)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = false
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'ButtonReset
        '
        resources.ApplyResources(Me.ButtonReset, "ButtonReset")
        Me.ButtonReset.Name = "ButtonReset"
        Me.ButtonReset.TabStop = false
        Me.ButtonReset.UseVisualStyleBackColor = true
        '
        'UserControlAutoDeplacementPosition
        '
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Alert
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Quitter)
        Me.Name = "UserControlAutoDeplacementPosition"
        Me.GroupBox1.ResumeLayout(false)
        Me.GroupBox1.PerformLayout
        CType(Me.PictureBox1,System.ComponentModel.ISupportInitialize).EndInit
        Me.GroupBox3.ResumeLayout(false)
        Me.GroupBox3.PerformLayout
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents Quitter As System.Windows.Forms.Button
    Friend WithEvents Lbl_ZCur As System.Windows.Forms.Label
    Friend WithEvents Lbl_YCur As System.Windows.Forms.Label
    Friend WithEvents Lbl_XCur As System.Windows.Forms.Label
    Friend WithEvents Lbl_ZMax As System.Windows.Forms.Label
    Friend WithEvents Lbl_ZMin As System.Windows.Forms.Label
    Friend WithEvents Lbl_YMax As System.Windows.Forms.Label
    Friend WithEvents Lbl_YMin As System.Windows.Forms.Label
    Friend WithEvents Lbl_XMax As System.Windows.Forms.Label
    Friend WithEvents Lbl_XMin As System.Windows.Forms.Label
    Friend WithEvents Lbl_Z As System.Windows.Forms.Label
    Friend WithEvents Lbl_Y As System.Windows.Forms.Label
    Friend WithEvents Lbl_X As System.Windows.Forms.Label
    Friend WithEvents B_DemarrerManuel As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ConsigneX As System.Windows.Forms.TextBox
    Friend WithEvents ConsigneY As System.Windows.Forms.TextBox
    Friend WithEvents ConsigneZ As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonReset As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker

End Class
