<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class IHM_Confirmation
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
        Me.Pnl_msg = New System.Windows.Forms.Panel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Lb_msg_confirmation = New System.Windows.Forms.Label()
        Me.Btn_ok = New System.Windows.Forms.Button()
        Me.Pnl_msg.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Pnl_msg
        '
        Me.Pnl_msg.Controls.Add(Me.Btn_ok)
        Me.Pnl_msg.Controls.Add(Me.PictureBox1)
        Me.Pnl_msg.Controls.Add(Me.Lb_msg_confirmation)
        Me.Pnl_msg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Pnl_msg.Location = New System.Drawing.Point(0, 0)
        Me.Pnl_msg.Margin = New System.Windows.Forms.Padding(4)
        Me.Pnl_msg.Name = "Pnl_msg"
        Me.Pnl_msg.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Pnl_msg.Size = New System.Drawing.Size(501, 202)
        Me.Pnl_msg.TabIndex = 1
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = Global.LanbeLio.My.Resources.Resources.Information
        Me.PictureBox1.Location = New System.Drawing.Point(13, 39)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(81, 69)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 4
        Me.PictureBox1.TabStop = False
        '
        'Lb_msg_confirmation
        '
        Me.Lb_msg_confirmation.AutoSize = True
        Me.Lb_msg_confirmation.Location = New System.Drawing.Point(102, 54)
        Me.Lb_msg_confirmation.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Lb_msg_confirmation.Name = "Lb_msg_confirmation"
        Me.Lb_msg_confirmation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lb_msg_confirmation.Size = New System.Drawing.Size(45, 15)
        Me.Lb_msg_confirmation.TabIndex = 3
        Me.Lb_msg_confirmation.Text = "Label1"
        Me.Lb_msg_confirmation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Btn_ok
        '
        Me.Btn_ok.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_ok.Location = New System.Drawing.Point(181, 148)
        Me.Btn_ok.Margin = New System.Windows.Forms.Padding(2)
        Me.Btn_ok.Name = "Btn_ok"
        Me.Btn_ok.Size = New System.Drawing.Size(129, 43)
        Me.Btn_ok.TabIndex = 10
        Me.Btn_ok.Text = "Ok"
        Me.Btn_ok.UseVisualStyleBackColor = True
        '
        'IHM_Confirmation
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(501, 202)
        Me.ControlBox = False
        Me.Controls.Add(Me.Pnl_msg)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "IHM_Confirmation"
        Me.ShowIcon = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "IHM_Confirmation"
        Me.TopMost = True
        Me.Pnl_msg.ResumeLayout(False)
        Me.Pnl_msg.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Pnl_msg As System.Windows.Forms.Panel
    Friend WithEvents Lb_msg_confirmation As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Btn_ok As System.Windows.Forms.Button
End Class
