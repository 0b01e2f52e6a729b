<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class IHM_EtalonnageManuel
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
        components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(IHM_EtalonnageManuel))
        graph = New ZedGraph.ZedGraphControl()
        LBL_NbrePoint = New Label()
        TB_nbrePoint = New TextBox()
        Btn_end = New Button()
        Btn_next = New Button()
        Btn_previous = New Button()
        Btn_start = New Button()
        TB_positionMesure = New TextBox()
        Lbl_positionMesure = New Label()
        TB_positionAxe = New TextBox()
        Lbl_positionAxe = New Label()
        TB_positionIndex = New TextBox()
        Lbl_ordrePoint = New Label()
        Btn_Sauvegarder = New Button()
        Btn_Annuler = New Button()
        SuspendLayout()
        ' 
        ' graph
        ' 
        resources.ApplyResources(graph, "graph")
        graph.CausesValidation = False
        graph.EditButtons = CType(0, Windows.Forms.MouseButtons)
        graph.IsAntiAlias = True
        graph.IsAutoScrollRange = True
        graph.IsEnableHPan = False
        graph.IsEnableHZoom = False
        graph.IsEnableVPan = False
        graph.IsEnableVZoom = False
        graph.IsEnableWheelZoom = False
        graph.IsShowContextMenu = False
        graph.IsShowCopyMessage = False
        graph.LinkButtons = CType(0, Windows.Forms.MouseButtons)
        graph.LinkModifierKeys = Keys.None
        graph.Name = "graph"
        graph.PanButtons = CType(0, Windows.Forms.MouseButtons)
        graph.PanButtons2 = CType(0, Windows.Forms.MouseButtons)
        graph.PanModifierKeys = Keys.None
        graph.ScrollGrace = 0R
        graph.ScrollMaxX = 0R
        graph.ScrollMaxY = 0R
        graph.ScrollMaxY2 = 0R
        graph.ScrollMinX = 0R
        graph.ScrollMinY = 0R
        graph.ScrollMinY2 = 0R
        graph.SelectButtons = CType(0, Windows.Forms.MouseButtons)
        graph.UseExtendedPrintDialog = True
        graph.ZoomButtons = CType(0, Windows.Forms.MouseButtons)
        ' 
        ' LBL_NbrePoint
        ' 
        resources.ApplyResources(LBL_NbrePoint, "LBL_NbrePoint")
        LBL_NbrePoint.Name = "LBL_NbrePoint"
        ' 
        ' TB_nbrePoint
        ' 
        resources.ApplyResources(TB_nbrePoint, "TB_nbrePoint")
        TB_nbrePoint.Name = "TB_nbrePoint"
        ' 
        ' Btn_end
        ' 
        resources.ApplyResources(Btn_end, "Btn_end")
        Btn_end.Name = "Btn_end"
        Btn_end.UseVisualStyleBackColor = True
        ' 
        ' Btn_next
        ' 
        resources.ApplyResources(Btn_next, "Btn_next")
        Btn_next.Name = "Btn_next"
        Btn_next.UseVisualStyleBackColor = True
        ' 
        ' Btn_previous
        ' 
        resources.ApplyResources(Btn_previous, "Btn_previous")
        Btn_previous.Name = "Btn_previous"
        Btn_previous.UseVisualStyleBackColor = True
        ' 
        ' Btn_start
        ' 
        resources.ApplyResources(Btn_start, "Btn_start")
        Btn_start.Name = "Btn_start"
        Btn_start.UseVisualStyleBackColor = True
        ' 
        ' TB_positionMesure
        ' 
        resources.ApplyResources(TB_positionMesure, "TB_positionMesure")
        TB_positionMesure.Name = "TB_positionMesure"
        ' 
        ' Lbl_positionMesure
        ' 
        resources.ApplyResources(Lbl_positionMesure, "Lbl_positionMesure")
        Lbl_positionMesure.Name = "Lbl_positionMesure"
        ' 
        ' TB_positionAxe
        ' 
        resources.ApplyResources(TB_positionAxe, "TB_positionAxe")
        TB_positionAxe.Name = "TB_positionAxe"
        TB_positionAxe.ReadOnly = True
        ' 
        ' Lbl_positionAxe
        ' 
        resources.ApplyResources(Lbl_positionAxe, "Lbl_positionAxe")
        Lbl_positionAxe.Name = "Lbl_positionAxe"
        ' 
        ' TB_positionIndex
        ' 
        resources.ApplyResources(TB_positionIndex, "TB_positionIndex")
        TB_positionIndex.Name = "TB_positionIndex"
        TB_positionIndex.ReadOnly = True
        ' 
        ' Lbl_ordrePoint
        ' 
        resources.ApplyResources(Lbl_ordrePoint, "Lbl_ordrePoint")
        Lbl_ordrePoint.Name = "Lbl_ordrePoint"
        ' 
        ' Btn_Sauvegarder
        ' 
        resources.ApplyResources(Btn_Sauvegarder, "Btn_Sauvegarder")
        Btn_Sauvegarder.Name = "Btn_Sauvegarder"
        Btn_Sauvegarder.UseVisualStyleBackColor = True
        ' 
        ' Btn_Annuler
        ' 
        resources.ApplyResources(Btn_Annuler, "Btn_Annuler")
        Btn_Annuler.Name = "Btn_Annuler"
        Btn_Annuler.UseVisualStyleBackColor = True
        ' 
        ' IHM_EtalonnageManuel
        ' 
        resources.ApplyResources(Me, "$this")
        AutoScaleMode = AutoScaleMode.Font
        ControlBox = False
        Controls.Add(Btn_end)
        Controls.Add(Btn_Sauvegarder)
        Controls.Add(Btn_next)
        Controls.Add(Btn_Annuler)
        Controls.Add(Btn_previous)
        Controls.Add(Btn_start)
        Controls.Add(graph)
        Controls.Add(TB_positionMesure)
        Controls.Add(TB_nbrePoint)
        Controls.Add(Lbl_positionMesure)
        Controls.Add(LBL_NbrePoint)
        Controls.Add(TB_positionAxe)
        Controls.Add(Lbl_positionAxe)
        Controls.Add(Lbl_ordrePoint)
        Controls.Add(TB_positionIndex)
        Name = "IHM_EtalonnageManuel"
        ShowIcon = False
        ShowInTaskbar = False
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents graph As ZedGraph.ZedGraphControl
    Friend WithEvents LBL_NbrePoint As Label
    Friend WithEvents TB_nbrePoint As TextBox
    Friend WithEvents Btn_Sauvegarder As Button
    Friend WithEvents Btn_Annuler As Button
    Friend WithEvents Btn_end As Button
    Friend WithEvents Btn_next As Button
    Friend WithEvents Btn_previous As Button
    Friend WithEvents Btn_start As Button
    Friend WithEvents TB_positionMesure As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_positionMesure As System.Windows.Forms.Label
    Friend WithEvents TB_positionAxe As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_positionAxe As System.Windows.Forms.Label
    Friend WithEvents TB_positionIndex As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_ordrePoint As System.Windows.Forms.Label
End Class
