<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IHM_AjouterEtalonnage
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(IHM_AjouterEtalonnage))
        Me.B_Annuler = New System.Windows.Forms.Button()
        Me.L_CurrentPoint = New System.Windows.Forms.Label()
        Me.B_Validation = New System.Windows.Forms.Button()
        Me.TB_NB_Points = New System.Windows.Forms.TextBox()
        Me.Lbl_NB_Points = New System.Windows.Forms.Label()
        Me.B_Etalonner = New System.Windows.Forms.Button()
        Me.B_ArreterEtalonner = New System.Windows.Forms.Button()
        Me.PB_Etalonner = New System.Windows.Forms.ProgressBar()
        Me.graph = New ZedGraph.ZedGraphControl()
        Me.B_Sauvegarder = New System.Windows.Forms.Button()
        Me.B_Reset = New System.Windows.Forms.Button()
        Me.TB_MinError = New System.Windows.Forms.TextBox()
        Me.TB_MaxError = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'B_Annuler
        '
        resources.ApplyResources(Me.B_Annuler, "B_Annuler")
        Me.B_Annuler.Name = "B_Annuler"
        Me.B_Annuler.UseVisualStyleBackColor = True
        '
        'L_CurrentPoint
        '
        resources.ApplyResources(Me.L_CurrentPoint, "L_CurrentPoint")
        Me.L_CurrentPoint.Name = "L_CurrentPoint"
        '
        'B_Validation
        '
        resources.ApplyResources(Me.B_Validation, "B_Validation")
        Me.B_Validation.Name = "B_Validation"
        Me.B_Validation.UseVisualStyleBackColor = True
        '
        'TB_NB_Points
        '
        resources.ApplyResources(Me.TB_NB_Points, "TB_NB_Points")
        Me.TB_NB_Points.Name = "TB_NB_Points"
        '
        'Lbl_NB_Points
        '
        resources.ApplyResources(Me.Lbl_NB_Points, "Lbl_NB_Points")
        Me.Lbl_NB_Points.Name = "Lbl_NB_Points"
        '
        'B_Etalonner
        '
        resources.ApplyResources(Me.B_Etalonner, "B_Etalonner")
        Me.B_Etalonner.Name = "B_Etalonner"
        Me.B_Etalonner.UseVisualStyleBackColor = True
        '
        'B_ArreterEtalonner
        '
        resources.ApplyResources(Me.B_ArreterEtalonner, "B_ArreterEtalonner")
        Me.B_ArreterEtalonner.Name = "B_ArreterEtalonner"
        Me.B_ArreterEtalonner.UseVisualStyleBackColor = True
        '
        'PB_Etalonner
        '
        resources.ApplyResources(Me.PB_Etalonner, "PB_Etalonner")
        Me.PB_Etalonner.Name = "PB_Etalonner"
        '
        'graph
        '
        resources.ApplyResources(Me.graph, "graph")
        Me.graph.CausesValidation = False
        Me.graph.EditButtons = CType(0, System.Windows.Forms.MouseButtons)
        Me.graph.IsAntiAlias = True
        Me.graph.IsAutoScrollRange = True
        Me.graph.IsEnableHPan = False
        Me.graph.IsEnableHZoom = False
        Me.graph.IsEnableVPan = False
        Me.graph.IsEnableVZoom = False
        Me.graph.IsEnableWheelZoom = False
        Me.graph.IsShowContextMenu = False
        Me.graph.IsShowCopyMessage = False
        Me.graph.LinkButtons = CType(0, System.Windows.Forms.MouseButtons)
        Me.graph.LinkModifierKeys = CType(0, System.Windows.Forms.Keys)
        Me.graph.Name = "graph"
        Me.graph.PanButtons = CType(0, System.Windows.Forms.MouseButtons)
        Me.graph.PanButtons2 = CType(0, System.Windows.Forms.MouseButtons)
        Me.graph.PanModifierKeys = CType(0, System.Windows.Forms.Keys)
        Me.graph.ScrollGrace = 0R
        Me.graph.ScrollMaxX = 0R
        Me.graph.ScrollMaxY = 0R
        Me.graph.ScrollMaxY2 = 0R
        Me.graph.ScrollMinX = 0R
        Me.graph.ScrollMinY = 0R
        Me.graph.ScrollMinY2 = 0R
        Me.graph.SelectButtons = CType(0, System.Windows.Forms.MouseButtons)
        Me.graph.UseExtendedPrintDialog = True
        Me.graph.ZoomButtons = CType(0, System.Windows.Forms.MouseButtons)
        '
        'B_Sauvegarder
        '
        resources.ApplyResources(Me.B_Sauvegarder, "B_Sauvegarder")
        Me.B_Sauvegarder.Name = "B_Sauvegarder"
        Me.B_Sauvegarder.UseVisualStyleBackColor = True
        '
        'B_Reset
        '
        resources.ApplyResources(Me.B_Reset, "B_Reset")
        Me.B_Reset.Name = "B_Reset"
        Me.B_Reset.UseVisualStyleBackColor = True
        '
        'TB_MinError
        '
        resources.ApplyResources(Me.TB_MinError, "TB_MinError")
        Me.TB_MinError.Name = "TB_MinError"
        '
        'TB_MaxError
        '
        resources.ApplyResources(Me.TB_MaxError, "TB_MaxError")
        Me.TB_MaxError.Name = "TB_MaxError"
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
        'IHM_AjouterEtalonnage
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TB_MaxError)
        Me.Controls.Add(Me.TB_MinError)
        Me.Controls.Add(Me.L_CurrentPoint)
        Me.Controls.Add(Me.B_Reset)
        Me.Controls.Add(Me.PB_Etalonner)
        Me.Controls.Add(Me.B_ArreterEtalonner)
        Me.Controls.Add(Me.B_Validation)
        Me.Controls.Add(Me.B_Sauvegarder)
        Me.Controls.Add(Me.B_Etalonner)
        Me.Controls.Add(Me.TB_NB_Points)
        Me.Controls.Add(Me.B_Annuler)
        Me.Controls.Add(Me.Lbl_NB_Points)
        Me.Controls.Add(Me.graph)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "IHM_AjouterEtalonnage"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents B_Annuler As System.Windows.Forms.Button
    Friend WithEvents B_Etalonner As System.Windows.Forms.Button
    Friend WithEvents B_ArreterEtalonner As System.Windows.Forms.Button
    Friend WithEvents PB_Etalonner As System.Windows.Forms.ProgressBar
    Friend WithEvents TB_NB_Points As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_NB_Points As System.Windows.Forms.Label
    Friend WithEvents graph As ZedGraph.ZedGraphControl
    Friend WithEvents B_Validation As System.Windows.Forms.Button
    Friend WithEvents B_Sauvegarder As System.Windows.Forms.Button
    Friend WithEvents L_CurrentPoint As System.Windows.Forms.Label
    Friend WithEvents B_Reset As System.Windows.Forms.Button
    Friend WithEvents TB_MinError As System.Windows.Forms.TextBox
    Friend WithEvents TB_MaxError As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
