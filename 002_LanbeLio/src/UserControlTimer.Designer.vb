<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlTimer
    Inherits System.Windows.Forms.UserControl

    'Lo indica el Diseñador de componentes
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de componentes necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de componentes.  
    'No lo modifique con el editor de código.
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

    'NOTA: el Diseñador de componentes necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de componentes.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserControlTimer))
        Me.Gb_timer = New System.Windows.Forms.GroupBox()
        Me.B_30 = New System.Windows.Forms.Button()
        Me.B_25 = New System.Windows.Forms.Button()
        Me.Bt_2 = New System.Windows.Forms.Button()
        Me.Bt_20 = New System.Windows.Forms.Button()
        Me.Bt_10 = New System.Windows.Forms.Button()
        Me.Bt_15 = New System.Windows.Forms.Button()
        Me.Bt_5 = New System.Windows.Forms.Button()
        Me.Gb_timer.SuspendLayout()
        Me.SuspendLayout()
        '
        'Gb_timer
        '
        Me.Gb_timer.Controls.Add(Me.B_30)
        Me.Gb_timer.Controls.Add(Me.B_25)
        Me.Gb_timer.Controls.Add(Me.Bt_2)
        Me.Gb_timer.Controls.Add(Me.Bt_20)
        Me.Gb_timer.Controls.Add(Me.Bt_10)
        Me.Gb_timer.Controls.Add(Me.Bt_15)
        Me.Gb_timer.Controls.Add(Me.Bt_5)
        resources.ApplyResources(Me.Gb_timer, "Gb_timer")
        Me.Gb_timer.Name = "Gb_timer"
        Me.Gb_timer.TabStop = False
        '
        'B_30
        '
        resources.ApplyResources(Me.B_30, "B_30")
        Me.B_30.Name = "B_30"
        Me.B_30.UseVisualStyleBackColor = True
        '
        'B_25
        '
        resources.ApplyResources(Me.B_25, "B_25")
        Me.B_25.Name = "B_25"
        Me.B_25.UseVisualStyleBackColor = True
        '
        'Bt_2
        '
        resources.ApplyResources(Me.Bt_2, "Bt_2")
        Me.Bt_2.Name = "Bt_2"
        Me.Bt_2.UseVisualStyleBackColor = True
        '
        'Bt_20
        '
        resources.ApplyResources(Me.Bt_20, "Bt_20")
        Me.Bt_20.Name = "Bt_20"
        Me.Bt_20.UseVisualStyleBackColor = True
        '
        'Bt_10
        '
        resources.ApplyResources(Me.Bt_10, "Bt_10")
        Me.Bt_10.Name = "Bt_10"
        Me.Bt_10.UseVisualStyleBackColor = True
        '
        'Bt_15
        '
        resources.ApplyResources(Me.Bt_15, "Bt_15")
        Me.Bt_15.Name = "Bt_15"
        Me.Bt_15.UseVisualStyleBackColor = True
        '
        'Bt_5
        '
        resources.ApplyResources(Me.Bt_5, "Bt_5")
        Me.Bt_5.Name = "Bt_5"
        Me.Bt_5.UseVisualStyleBackColor = True
        '
        'UserControlTimer
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.Gb_timer)
        Me.Name = "UserControlTimer"
        Me.Gb_timer.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Gb_timer As GroupBox
    Friend WithEvents Bt_2 As Button
    Friend WithEvents Bt_20 As Button
    Friend WithEvents Bt_10 As Button
    Friend WithEvents Bt_15 As Button
    Friend WithEvents Bt_5 As Button
    Friend WithEvents B_30 As Button
    Friend WithEvents B_25 As Button
End Class
