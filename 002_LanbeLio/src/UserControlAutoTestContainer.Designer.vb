<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class UserControlAutoTestContainer
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(UserControlAutoTestContainer))
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GB_AutoTest = New System.Windows.Forms.GroupBox()
        Me.CB_Rotation = New System.Windows.Forms.CheckBox()
        Me.CB_Tilt = New System.Windows.Forms.CheckBox()
        Me.CB_Translation = New System.Windows.Forms.CheckBox()
        Me.B_Quitter = New System.Windows.Forms.Button()
        Me.GB_AutoTest.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Name = "Label4"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Name = "Label3"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Name = "Label2"
        '
        'GB_AutoTest
        '
        resources.ApplyResources(Me.GB_AutoTest, "GB_AutoTest")
        Me.GB_AutoTest.Controls.Add(Me.CB_Rotation)
        Me.GB_AutoTest.Controls.Add(Me.CB_Tilt)
        Me.GB_AutoTest.Controls.Add(Me.CB_Translation)
        Me.GB_AutoTest.Controls.Add(Me.Label2)
        Me.GB_AutoTest.Controls.Add(Me.Label3)
        Me.GB_AutoTest.Controls.Add(Me.Label4)
        Me.GB_AutoTest.Name = "GB_AutoTest"
        Me.GB_AutoTest.TabStop = False
        '
        'CB_Rotation
        '
        resources.ApplyResources(Me.CB_Rotation, "CB_Rotation")
        Me.CB_Rotation.Name = "CB_Rotation"
        Me.CB_Rotation.UseVisualStyleBackColor = True
        '
        'CB_Tilt
        '
        resources.ApplyResources(Me.CB_Tilt, "CB_Tilt")
        Me.CB_Tilt.Name = "CB_Tilt"
        Me.CB_Tilt.UseVisualStyleBackColor = True
        '
        'CB_Translation
        '
        resources.ApplyResources(Me.CB_Translation, "CB_Translation")
        Me.CB_Translation.Checked = True
        Me.CB_Translation.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CB_Translation.Name = "CB_Translation"
        Me.CB_Translation.UseVisualStyleBackColor = True
        '
        'B_Quitter
        '
        resources.ApplyResources(Me.B_Quitter, "B_Quitter")
        Me.B_Quitter.BackColor = System.Drawing.Color.Transparent
        Me.B_Quitter.Name = "B_Quitter"
        Me.B_Quitter.UseVisualStyleBackColor = False
        '
        'UserControlAutoTestContainer
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GB_AutoTest)
        Me.Controls.Add(Me.B_Quitter)
        Me.DoubleBuffered = True
        Me.Name = "UserControlAutoTestContainer"
        Me.GB_AutoTest.ResumeLayout(False)
        Me.GB_AutoTest.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents B_Quitter As Button
    Friend WithEvents GB_AutoTest As GroupBox
    Friend WithEvents CB_Rotation As CheckBox
    Friend WithEvents CB_Tilt As CheckBox
    Friend WithEvents CB_Translation As CheckBox
End Class
