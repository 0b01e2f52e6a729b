<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class UserControlCalibrationAutomatiqueContainer
    Inherits System.Windows.Forms.UserControl

    'UserControle remplace la méthode Dispose pour nettoyer la liste des composants.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserControlCalibrationAutomatiqueContainer))
        Me.Lbl_Ancienne_Calibration = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Lbl_Rotation = New System.Windows.Forms.Label()
        Me.Lbl_Tilt = New System.Windows.Forms.Label()
        Me.Lbl_Translation = New System.Windows.Forms.Label()
        Me.GB_Tete = New System.Windows.Forms.GroupBox()
        Me.RTB_fildeleau = New System.Windows.Forms.RichTextBox()
        Me.graph = New ZedGraph.ZedGraphControl()
        Me.GB_Motors = New System.Windows.Forms.GroupBox()
        Me.TB_PosMoteur1 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.L_PosMoteur1 = New System.Windows.Forms.Label()
        Me.TB_PosMoteur3 = New System.Windows.Forms.TextBox()
        Me.TB_PosMoteur2 = New System.Windows.Forms.TextBox()
        Me.L_PosMoteur2 = New System.Windows.Forms.Label()
        Me.GB_Calibration = New System.Windows.Forms.GroupBox()
        Me.CB_DisableGREEN = New System.Windows.Forms.CheckBox()
        Me.CB_DisableRED = New System.Windows.Forms.CheckBox()
        Me.B_SaveCalibration = New System.Windows.Forms.Button()
        Me.B_Quitter = New System.Windows.Forms.Button()
        Me.GB_Tete.SuspendLayout()
        Me.GB_Motors.SuspendLayout()
        Me.GB_Calibration.SuspendLayout()
        Me.SuspendLayout()
        '
        'Lbl_Ancienne_Calibration
        '
        resources.ApplyResources(Me.Lbl_Ancienne_Calibration, "Lbl_Ancienne_Calibration")
        Me.Lbl_Ancienne_Calibration.Name = "Lbl_Ancienne_Calibration"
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
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Lbl_Rotation
        '
        resources.ApplyResources(Me.Lbl_Rotation, "Lbl_Rotation")
        Me.Lbl_Rotation.Name = "Lbl_Rotation"
        '
        'Lbl_Tilt
        '
        resources.ApplyResources(Me.Lbl_Tilt, "Lbl_Tilt")
        Me.Lbl_Tilt.Name = "Lbl_Tilt"
        '
        'Lbl_Translation
        '
        resources.ApplyResources(Me.Lbl_Translation, "Lbl_Translation")
        Me.Lbl_Translation.Name = "Lbl_Translation"
        '
        'GB_Tete
        '
        Me.GB_Tete.Controls.Add(Me.RTB_fildeleau)
        Me.GB_Tete.Controls.Add(Me.graph)
        resources.ApplyResources(Me.GB_Tete, "GB_Tete")
        Me.GB_Tete.Name = "GB_Tete"
        Me.GB_Tete.TabStop = False
        '
        'RTB_fildeleau
        '
        resources.ApplyResources(Me.RTB_fildeleau, "RTB_fildeleau")
        Me.RTB_fildeleau.Name = "RTB_fildeleau"
        '
        'graph
        '
        resources.ApplyResources(Me.graph, "graph")
        Me.graph.CausesValidation = False
        Me.graph.EditButtons = System.Windows.Forms.MouseButtons.None
        Me.graph.IsAntiAlias = True
        Me.graph.IsAutoScrollRange = True
        Me.graph.IsEnableHPan = False
        Me.graph.IsEnableHZoom = False
        Me.graph.IsEnableVPan = False
        Me.graph.IsEnableVZoom = False
        Me.graph.IsEnableWheelZoom = False
        Me.graph.IsShowContextMenu = False
        Me.graph.IsShowCopyMessage = False
        Me.graph.LinkButtons = System.Windows.Forms.MouseButtons.None
        Me.graph.LinkModifierKeys = CType(0, System.Windows.Forms.Keys)
        Me.graph.Name = "graph"
        Me.graph.PanButtons = System.Windows.Forms.MouseButtons.None
        Me.graph.PanButtons2 = System.Windows.Forms.MouseButtons.None
        Me.graph.PanModifierKeys = CType(0, System.Windows.Forms.Keys)
        Me.graph.ScrollGrace = 0.0R
        Me.graph.ScrollMaxX = 0.0R
        Me.graph.ScrollMaxY = 0.0R
        Me.graph.ScrollMaxY2 = 0.0R
        Me.graph.ScrollMinX = 0.0R
        Me.graph.ScrollMinY = 0.0R
        Me.graph.ScrollMinY2 = 0.0R
        Me.graph.SelectButtons = System.Windows.Forms.MouseButtons.None
        Me.graph.UseExtendedPrintDialog = True
        Me.graph.ZoomButtons = System.Windows.Forms.MouseButtons.None
        '
        'GB_Motors
        '
        Me.GB_Motors.Controls.Add(Me.TB_PosMoteur1)
        Me.GB_Motors.Controls.Add(Me.Label5)
        Me.GB_Motors.Controls.Add(Me.L_PosMoteur1)
        Me.GB_Motors.Controls.Add(Me.TB_PosMoteur3)
        Me.GB_Motors.Controls.Add(Me.TB_PosMoteur2)
        Me.GB_Motors.Controls.Add(Me.L_PosMoteur2)
        resources.ApplyResources(Me.GB_Motors, "GB_Motors")
        Me.GB_Motors.Name = "GB_Motors"
        Me.GB_Motors.TabStop = False
        '
        'TB_PosMoteur1
        '
        resources.ApplyResources(Me.TB_PosMoteur1, "TB_PosMoteur1")
        Me.TB_PosMoteur1.BackColor = System.Drawing.SystemColors.Window
        Me.TB_PosMoteur1.Name = "TB_PosMoteur1"
        Me.TB_PosMoteur1.ReadOnly = True
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'L_PosMoteur1
        '
        resources.ApplyResources(Me.L_PosMoteur1, "L_PosMoteur1")
        Me.L_PosMoteur1.Name = "L_PosMoteur1"
        '
        'TB_PosMoteur3
        '
        resources.ApplyResources(Me.TB_PosMoteur3, "TB_PosMoteur3")
        Me.TB_PosMoteur3.BackColor = System.Drawing.SystemColors.Window
        Me.TB_PosMoteur3.Name = "TB_PosMoteur3"
        Me.TB_PosMoteur3.ReadOnly = True
        '
        'TB_PosMoteur2
        '
        resources.ApplyResources(Me.TB_PosMoteur2, "TB_PosMoteur2")
        Me.TB_PosMoteur2.BackColor = System.Drawing.SystemColors.Window
        Me.TB_PosMoteur2.Name = "TB_PosMoteur2"
        Me.TB_PosMoteur2.ReadOnly = True
        '
        'L_PosMoteur2
        '
        resources.ApplyResources(Me.L_PosMoteur2, "L_PosMoteur2")
        Me.L_PosMoteur2.Name = "L_PosMoteur2"
        '
        'GB_Calibration
        '
        resources.ApplyResources(Me.GB_Calibration, "GB_Calibration")
        Me.GB_Calibration.Controls.Add(Me.CB_DisableGREEN)
        Me.GB_Calibration.Controls.Add(Me.Label1)
        Me.GB_Calibration.Controls.Add(Me.CB_DisableRED)
        Me.GB_Calibration.Controls.Add(Me.Lbl_Ancienne_Calibration)
        Me.GB_Calibration.Controls.Add(Me.Label2)
        Me.GB_Calibration.Controls.Add(Me.Lbl_Translation)
        Me.GB_Calibration.Controls.Add(Me.Label3)
        Me.GB_Calibration.Controls.Add(Me.Lbl_Tilt)
        Me.GB_Calibration.Controls.Add(Me.Label4)
        Me.GB_Calibration.Controls.Add(Me.Lbl_Rotation)
        Me.GB_Calibration.Name = "GB_Calibration"
        Me.GB_Calibration.TabStop = False
        '
        'CB_DisableGREEN
        '
        resources.ApplyResources(Me.CB_DisableGREEN, "CB_DisableGREEN")
        Me.CB_DisableGREEN.ForeColor = System.Drawing.Color.Green
        Me.CB_DisableGREEN.Name = "CB_DisableGREEN"
        Me.CB_DisableGREEN.UseVisualStyleBackColor = True
        '
        'CB_DisableRED
        '
        resources.ApplyResources(Me.CB_DisableRED, "CB_DisableRED")
        Me.CB_DisableRED.ForeColor = System.Drawing.Color.Red
        Me.CB_DisableRED.Name = "CB_DisableRED"
        Me.CB_DisableRED.UseVisualStyleBackColor = True
        '
        'B_SaveCalibration
        '
        resources.ApplyResources(Me.B_SaveCalibration, "B_SaveCalibration")
        Me.B_SaveCalibration.BackColor = System.Drawing.Color.Transparent
        Me.B_SaveCalibration.Name = "B_SaveCalibration"
        Me.B_SaveCalibration.UseVisualStyleBackColor = False
        '
        'B_Quitter
        '
        resources.ApplyResources(Me.B_Quitter, "B_Quitter")
        Me.B_Quitter.BackColor = System.Drawing.Color.Transparent
        Me.B_Quitter.Name = "B_Quitter"
        Me.B_Quitter.UseVisualStyleBackColor = False
        '
        'UserControlCalibrationAutomatiqueContainer
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GB_Motors)
        Me.Controls.Add(Me.GB_Calibration)
        Me.Controls.Add(Me.GB_Tete)
        Me.Controls.Add(Me.B_SaveCalibration)
        Me.Controls.Add(Me.B_Quitter)
        Me.DoubleBuffered = True
        Me.Name = "UserControlCalibrationAutomatiqueContainer"
        Me.GB_Tete.ResumeLayout(False)
        Me.GB_Motors.ResumeLayout(False)
        Me.GB_Motors.PerformLayout()
        Me.GB_Calibration.ResumeLayout(False)
        Me.GB_Calibration.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Lbl_Ancienne_Calibration As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents B_SaveCalibration As Button
    Friend WithEvents B_Quitter As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Lbl_Rotation As Label
    Friend WithEvents Lbl_Tilt As Label
    Friend WithEvents Lbl_Translation As Label
    Friend WithEvents GB_Tete As GroupBox
    Friend WithEvents graph As ZedGraph.ZedGraphControl
    Friend WithEvents L_PosMoteur2 As Label
    Friend WithEvents L_PosMoteur1 As Label
    Friend WithEvents TB_PosMoteur2 As TextBox
    Friend WithEvents TB_PosMoteur1 As TextBox
    Friend WithEvents GB_Calibration As GroupBox
    Friend WithEvents GB_Motors As GroupBox
    Friend WithEvents TB_PosMoteur3 As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents RTB_fildeleau As RichTextBox
    Friend WithEvents CB_DisableRED As CheckBox
    Friend WithEvents CB_DisableGREEN As CheckBox
End Class
