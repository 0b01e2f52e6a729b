<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class UserControlAutoTestButtons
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserControlAutoTestButtons))
        Me.PB_Rail = New System.Windows.Forms.ProgressBar()
        Me.B_DemarrerTest = New System.Windows.Forms.Button()
        Me.B_ArreterTest = New System.Windows.Forms.Button()
        Me.PB_Tilt = New System.Windows.Forms.ProgressBar()
        Me.PB_Rotation = New System.Windows.Forms.ProgressBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btn_testContinu = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'PB_Rail
        '
        resources.ApplyResources(Me.PB_Rail, "PB_Rail")
        Me.PB_Rail.Name = "PB_Rail"
        '
        'B_DemarrerTest
        '
        resources.ApplyResources(Me.B_DemarrerTest, "B_DemarrerTest")
        Me.B_DemarrerTest.Name = "B_DemarrerTest"
        Me.B_DemarrerTest.UseVisualStyleBackColor = True
        '
        'B_ArreterTest
        '
        resources.ApplyResources(Me.B_ArreterTest, "B_ArreterTest")
        Me.B_ArreterTest.Name = "B_ArreterTest"
        Me.B_ArreterTest.UseVisualStyleBackColor = True
        '
        'PB_Tilt
        '
        resources.ApplyResources(Me.PB_Tilt, "PB_Tilt")
        Me.PB_Tilt.Name = "PB_Tilt"
        '
        'PB_Rotation
        '
        resources.ApplyResources(Me.PB_Rotation, "PB_Rotation")
        Me.PB_Rotation.Name = "PB_Rotation"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'btn_testContinu
        '
        resources.ApplyResources(Me.btn_testContinu, "btn_testContinu")
        Me.btn_testContinu.Name = "btn_testContinu"
        Me.btn_testContinu.UseVisualStyleBackColor = True
        '
        'UserControlAutoTestButtons
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btn_testContinu)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.PB_Rail)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.B_DemarrerTest)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.B_ArreterTest)
        Me.Controls.Add(Me.PB_Rotation)
        Me.Controls.Add(Me.PB_Tilt)
        Me.Name = "UserControlAutoTestButtons"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PB_Rail As ProgressBar
    Friend WithEvents B_DemarrerTest As Button
    Friend WithEvents B_ArreterTest As Button
    Friend WithEvents PB_Tilt As ProgressBar
    Friend WithEvents PB_Rotation As ProgressBar
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents btn_testContinu As Button
End Class
