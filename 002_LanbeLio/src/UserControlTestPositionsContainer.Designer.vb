<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlTestPositionsContainer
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserControlTestPositionsContainer))
        Me.GB_position = New System.Windows.Forms.GroupBox()
        Me.L_StatusValue = New System.Windows.Forms.Label()
        Me.L_Status = New System.Windows.Forms.Label()
        Me.lb_ref = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LB_currentPos = New System.Windows.Forms.Label()
        Me.LB_consigneMax = New System.Windows.Forms.Label()
        Me.LB_consigneMin = New System.Windows.Forms.Label()
        Me.lb_consigne = New System.Windows.Forms.Label()
        Me.TB_progress = New System.Windows.Forms.TrackBar()
        Me.Gb_axes = New System.Windows.Forms.GroupBox()
        Me.B_stop = New System.Windows.Forms.Button()
        Me.B_start = New System.Windows.Forms.Button()
        Me.Gb_SelectionAxes = New System.Windows.Forms.GroupBox()
        Me.lb_activeHead = New System.Windows.Forms.Label()
        Me.Ck_z = New System.Windows.Forms.CheckBox()
        Me.TB_teteactives = New System.Windows.Forms.TextBox()
        Me.Ck_y = New System.Windows.Forms.CheckBox()
        Me.Ck_x = New System.Windows.Forms.CheckBox()
        Me.B_Quitter = New System.Windows.Forms.Button()
        Me.UcTimer = New LanbeLio.UserControlTimer()
        Me.GB_position.SuspendLayout()
        CType(Me.TB_progress, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Gb_axes.SuspendLayout()
        Me.Gb_SelectionAxes.SuspendLayout()
        Me.SuspendLayout()
        '
        'GB_position
        '
        Me.GB_position.BackColor = System.Drawing.Color.White
        Me.GB_position.Controls.Add(Me.L_StatusValue)
        Me.GB_position.Controls.Add(Me.L_Status)
        Me.GB_position.Controls.Add(Me.lb_ref)
        Me.GB_position.Controls.Add(Me.Label1)
        Me.GB_position.Controls.Add(Me.LB_currentPos)
        Me.GB_position.Controls.Add(Me.LB_consigneMax)
        Me.GB_position.Controls.Add(Me.LB_consigneMin)
        Me.GB_position.Controls.Add(Me.lb_consigne)
        Me.GB_position.Controls.Add(Me.TB_progress)
        resources.ApplyResources(Me.GB_position, "GB_position")
        Me.GB_position.Name = "GB_position"
        Me.GB_position.TabStop = False
        '
        'L_StatusValue
        '
        Me.L_StatusValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.L_StatusValue, "L_StatusValue")
        Me.L_StatusValue.Name = "L_StatusValue"
        '
        'L_Status
        '
        resources.ApplyResources(Me.L_Status, "L_Status")
        Me.L_Status.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.L_Status.Name = "L_Status"
        '
        'lb_ref
        '
        resources.ApplyResources(Me.lb_ref, "lb_ref")
        Me.lb_ref.Name = "lb_ref"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'LB_currentPos
        '
        resources.ApplyResources(Me.LB_currentPos, "LB_currentPos")
        Me.LB_currentPos.Name = "LB_currentPos"
        '
        'LB_consigneMax
        '
        resources.ApplyResources(Me.LB_consigneMax, "LB_consigneMax")
        Me.LB_consigneMax.Name = "LB_consigneMax"
        '
        'LB_consigneMin
        '
        resources.ApplyResources(Me.LB_consigneMin, "LB_consigneMin")
        Me.LB_consigneMin.Name = "LB_consigneMin"
        '
        'lb_consigne
        '
        resources.ApplyResources(Me.lb_consigne, "lb_consigne")
        Me.lb_consigne.Name = "lb_consigne"
        '
        'TB_progress
        '
        resources.ApplyResources(Me.TB_progress, "TB_progress")
        Me.TB_progress.Name = "TB_progress"
        '
        'Gb_axes
        '
        Me.Gb_axes.Controls.Add(Me.UcTimer)
        Me.Gb_axes.Controls.Add(Me.B_stop)
        Me.Gb_axes.Controls.Add(Me.B_start)
        resources.ApplyResources(Me.Gb_axes, "Gb_axes")
        Me.Gb_axes.Name = "Gb_axes"
        Me.Gb_axes.TabStop = False
        '
        'B_stop
        '
        resources.ApplyResources(Me.B_stop, "B_stop")
        Me.B_stop.Name = "B_stop"
        Me.B_stop.UseVisualStyleBackColor = True
        '
        'B_start
        '
        resources.ApplyResources(Me.B_start, "B_start")
        Me.B_start.Name = "B_start"
        Me.B_start.UseVisualStyleBackColor = True
        '
        'Gb_SelectionAxes
        '
        Me.Gb_SelectionAxes.Controls.Add(Me.lb_activeHead)
        Me.Gb_SelectionAxes.Controls.Add(Me.Ck_z)
        Me.Gb_SelectionAxes.Controls.Add(Me.TB_teteactives)
        Me.Gb_SelectionAxes.Controls.Add(Me.Ck_y)
        Me.Gb_SelectionAxes.Controls.Add(Me.Ck_x)
        resources.ApplyResources(Me.Gb_SelectionAxes, "Gb_SelectionAxes")
        Me.Gb_SelectionAxes.Name = "Gb_SelectionAxes"
        Me.Gb_SelectionAxes.TabStop = False
        '
        'lb_activeHead
        '
        resources.ApplyResources(Me.lb_activeHead, "lb_activeHead")
        Me.lb_activeHead.Name = "lb_activeHead"
        '
        'Ck_z
        '
        resources.ApplyResources(Me.Ck_z, "Ck_z")
        Me.Ck_z.Name = "Ck_z"
        Me.Ck_z.UseVisualStyleBackColor = True
        '
        'TB_teteactives
        '
        Me.TB_teteactives.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.TB_teteactives, "TB_teteactives")
        Me.TB_teteactives.Name = "TB_teteactives"
        '
        'Ck_y
        '
        resources.ApplyResources(Me.Ck_y, "Ck_y")
        Me.Ck_y.Name = "Ck_y"
        Me.Ck_y.UseVisualStyleBackColor = True
        '
        'Ck_x
        '
        resources.ApplyResources(Me.Ck_x, "Ck_x")
        Me.Ck_x.Name = "Ck_x"
        Me.Ck_x.UseVisualStyleBackColor = True
        '
        'B_Quitter
        '
        resources.ApplyResources(Me.B_Quitter, "B_Quitter")
        Me.B_Quitter.BackColor = System.Drawing.Color.Transparent
        Me.B_Quitter.BackgroundImage = My.Resources.Resources.sortir_session_icone_6247_48
        Me.B_Quitter.Name = "B_Quitter"
        Me.B_Quitter.UseVisualStyleBackColor = True
        '
        'UcTimer
        '
        Me.UcTimer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.UcTimer, "UcTimer")
        Me.UcTimer.Name = "UcTimer"
        '
        'UserControlTestPositionsContainer
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.Controls.Add(Me.GB_position)
        Me.Controls.Add(Me.Gb_axes)
        Me.Controls.Add(Me.Gb_SelectionAxes)
        Me.Controls.Add(Me.B_Quitter)
        Me.Name = "UserControlTestPositionsContainer"
        resources.ApplyResources(Me, "$this")
        Me.GB_position.ResumeLayout(False)
        Me.GB_position.PerformLayout()
        CType(Me.TB_progress, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Gb_axes.ResumeLayout(False)
        Me.Gb_SelectionAxes.ResumeLayout(False)
        Me.Gb_SelectionAxes.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GB_position As GroupBox
    Friend WithEvents LB_currentPos As Label
    Friend WithEvents LB_consigneMax As Label
    Friend WithEvents LB_consigneMin As Label
    Friend WithEvents lb_consigne As Label
    Friend WithEvents TB_progress As TrackBar
    Friend WithEvents Gb_axes As GroupBox
    Friend WithEvents B_stop As Button
    Friend WithEvents B_start As Button
    Friend WithEvents Gb_SelectionAxes As GroupBox
    Friend WithEvents lb_activeHead As Label
    Friend WithEvents Ck_z As CheckBox
    Friend WithEvents TB_teteactives As TextBox
    Friend WithEvents Ck_y As CheckBox
    Friend WithEvents Ck_x As CheckBox
    Friend WithEvents B_Quitter As Button
    Friend WithEvents lb_ref As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents L_StatusValue As Label
    Friend WithEvents L_Status As Label
    Friend WithEvents UcTimer As UserControlTimer
End Class
