<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class LoginForm1
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LoginForm1))
        Me.B_Valider = New System.Windows.Forms.Button()
        Me.Lbl_Password = New System.Windows.Forms.Label()
        Me.TB_Password = New System.Windows.Forms.TextBox()
        Me.Lbl_Username = New System.Windows.Forms.Label()
        Me.TB_Username = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.MsgTextBox = New System.Windows.Forms.TextBox()
        Me.UtilisateursBindingSource1 = New System.Windows.Forms.BindingSource(Me.components)
        Me.SIRADDataSetBindingSource1 = New System.Windows.Forms.BindingSource(Me.components)
        Me.FlowLayoutPanel1.SuspendLayout()
        CType(Me.UtilisateursBindingSource1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SIRADDataSetBindingSource1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'B_Valider
        '
        Me.B_Valider.BackColor = System.Drawing.Color.FromArgb(CType(CType(29, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(108, Byte), Integer))
        Me.B_Valider.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.B_Valider, "B_Valider")
        Me.B_Valider.ForeColor = System.Drawing.Color.White
        Me.B_Valider.Name = "B_Valider"
        Me.B_Valider.UseVisualStyleBackColor = False
        '
        'Lbl_Password
        '
        resources.ApplyResources(Me.Lbl_Password, "Lbl_Password")
        Me.Lbl_Password.ForeColor = System.Drawing.SystemColors.GrayText
        Me.Lbl_Password.Name = "Lbl_Password"
        '
        'TB_Password
        '
        Me.TB_Password.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.TB_Password, "TB_Password")
        Me.TB_Password.Name = "TB_Password"
        '
        'Lbl_Username
        '
        resources.ApplyResources(Me.Lbl_Username, "Lbl_Username")
        Me.Lbl_Username.ForeColor = System.Drawing.SystemColors.GrayText
        Me.Lbl_Username.Name = "Lbl_Username"
        '
        'TB_Username
        '
        Me.TB_Username.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.TB_Username, "TB_Username")
        Me.TB_Username.Name = "TB_Username"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'FlowLayoutPanel1
        '
        resources.ApplyResources(Me.FlowLayoutPanel1, "FlowLayoutPanel1")
        Me.FlowLayoutPanel1.Controls.Add(Me.Label1)
        Me.FlowLayoutPanel1.Controls.Add(Me.MsgTextBox)
        Me.FlowLayoutPanel1.Controls.Add(Me.Lbl_Username)
        Me.FlowLayoutPanel1.Controls.Add(Me.TB_Username)
        Me.FlowLayoutPanel1.Controls.Add(Me.Lbl_Password)
        Me.FlowLayoutPanel1.Controls.Add(Me.TB_Password)
        Me.FlowLayoutPanel1.Controls.Add(Me.B_Valider)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        '
        'MsgTextBox
        '
        Me.MsgTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.MsgTextBox, "MsgTextBox")
        Me.MsgTextBox.ForeColor = System.Drawing.Color.Red
        Me.MsgTextBox.Name = "MsgTextBox"
        Me.MsgTextBox.TabStop = False
        '
        'UtilisateursBindingSource1
        '
        Me.UtilisateursBindingSource1.DataMember = "Utilisateurs"
        '
        'LoginForm1
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LoginForm1"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.TopMost = True
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        CType(Me.UtilisateursBindingSource1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SIRADDataSetBindingSource1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents UtilisateursBindingSource1 As System.Windows.Forms.BindingSource
    Friend WithEvents SIRADDataSetBindingSource1 As System.Windows.Forms.BindingSource
    Friend WithEvents B_Valider As System.Windows.Forms.Button
    Friend WithEvents Lbl_Password As System.Windows.Forms.Label
    Friend WithEvents TB_Password As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_Username As System.Windows.Forms.Label
    Friend WithEvents TB_Username As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents FlowLayoutPanel1 As FlowLayoutPanel
    Friend WithEvents MsgTextBox As TextBox
End Class
