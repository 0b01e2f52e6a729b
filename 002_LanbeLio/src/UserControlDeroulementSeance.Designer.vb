<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlDeroulementSeance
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserControlDeroulementSeance))
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.B_Arreter = New System.Windows.Forms.Button()
        Me.GB_SemiAutomatique = New System.Windows.Forms.GroupBox()
        Me.B_Precedent = New System.Windows.Forms.Button()
        Me.B_Suivant = New System.Windows.Forms.Button()
        Me.B_DemarrerSemiAutomatique = New System.Windows.Forms.Button()
        Me.Lbl_Journal = New System.Windows.Forms.Label()
        Me.GB_Automatique = New System.Windows.Forms.GroupBox()
        Me.UcTimer = New LanbeLio.UserControlTimer()
        Me.B_DemarrerAutomatique = New System.Windows.Forms.Button()
        Me.Lbl_ChampsPoints = New System.Windows.Forms.Label()
        Me.Lbl_lastname = New System.Windows.Forms.Label()
        Me.Quitter = New System.Windows.Forms.Button()
        Me.Lbl_SystemeDep = New System.Windows.Forms.Label()
        Me.B_Reset = New System.Windows.Forms.Button()
        Me.DGV_Journal = New System.Windows.Forms.DataGridView()
        Me.PositionDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PositionType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.XVal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.YVal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ZVal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ChampsTreeView = New ZalvariaUtil.NewTreeView()
        Me.Lbl_idTps = New System.Windows.Forms.Label()
        Me.Lbl_firstname = New System.Windows.Forms.Label()
        Me.Lbl_lastnameValue = New System.Windows.Forms.Label()
        Me.Lbl_firstnameValue = New System.Windows.Forms.Label()
        Me.Lbl_idTpsValue = New System.Windows.Forms.Label()
        Me.Lbl_seance = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Lbl_sessionComment = New System.Windows.Forms.Label()
        Me.Lbl_SessionDate = New System.Windows.Forms.Label()
        Me.Lbl_referentiel = New System.Windows.Forms.Label()
        Me.slectAllPoints = New System.Windows.Forms.CheckBox()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.GB_SemiAutomatique.SuspendLayout()
        Me.GB_Automatique.SuspendLayout()
        CType(Me.DGV_Journal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'B_Arreter
        '
        resources.ApplyResources(Me.B_Arreter, "B_Arreter")
        Me.B_Arreter.Name = "B_Arreter"
        Me.B_Arreter.UseVisualStyleBackColor = True
        '
        'GB_SemiAutomatique
        '
        Me.GB_SemiAutomatique.Controls.Add(Me.B_Precedent)
        Me.GB_SemiAutomatique.Controls.Add(Me.B_Suivant)
        Me.GB_SemiAutomatique.Controls.Add(Me.B_DemarrerSemiAutomatique)
        resources.ApplyResources(Me.GB_SemiAutomatique, "GB_SemiAutomatique")
        Me.GB_SemiAutomatique.Name = "GB_SemiAutomatique"
        Me.GB_SemiAutomatique.TabStop = False
        '
        'B_Precedent
        '
        resources.ApplyResources(Me.B_Precedent, "B_Precedent")
        Me.B_Precedent.Name = "B_Precedent"
        Me.B_Precedent.UseVisualStyleBackColor = True
        '
        'B_Suivant
        '
        resources.ApplyResources(Me.B_Suivant, "B_Suivant")
        Me.B_Suivant.Name = "B_Suivant"
        Me.B_Suivant.UseVisualStyleBackColor = True
        '
        'B_DemarrerSemiAutomatique
        '
        resources.ApplyResources(Me.B_DemarrerSemiAutomatique, "B_DemarrerSemiAutomatique")
        Me.B_DemarrerSemiAutomatique.Name = "B_DemarrerSemiAutomatique"
        Me.B_DemarrerSemiAutomatique.UseVisualStyleBackColor = True
        '
        'Lbl_Journal
        '
        resources.ApplyResources(Me.Lbl_Journal, "Lbl_Journal")
        Me.Lbl_Journal.Name = "Lbl_Journal"
        '
        'GB_Automatique
        '
        Me.GB_Automatique.Controls.Add(Me.UcTimer)
        Me.GB_Automatique.Controls.Add(Me.B_DemarrerAutomatique)
        resources.ApplyResources(Me.GB_Automatique, "GB_Automatique")
        Me.GB_Automatique.Name = "GB_Automatique"
        Me.GB_Automatique.TabStop = False
        '
        'UcTimer
        '
        Me.UcTimer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.UcTimer, "UcTimer")
        Me.UcTimer.Name = "UcTimer"
        '
        'B_DemarrerAutomatique
        '
        resources.ApplyResources(Me.B_DemarrerAutomatique, "B_DemarrerAutomatique")
        Me.B_DemarrerAutomatique.Name = "B_DemarrerAutomatique"
        Me.B_DemarrerAutomatique.UseVisualStyleBackColor = True
        '
        'Lbl_ChampsPoints
        '
        resources.ApplyResources(Me.Lbl_ChampsPoints, "Lbl_ChampsPoints")
        Me.Lbl_ChampsPoints.ForeColor = System.Drawing.Color.Red
        Me.Lbl_ChampsPoints.Name = "Lbl_ChampsPoints"
        '
        'Lbl_lastname
        '
        resources.ApplyResources(Me.Lbl_lastname, "Lbl_lastname")
        Me.Lbl_lastname.Name = "Lbl_lastname"
        '
        'Quitter
        '
        resources.ApplyResources(Me.Quitter, "Quitter")
        Me.Quitter.BackColor = System.Drawing.Color.Transparent
        Me.Quitter.Name = "Quitter"
        Me.Quitter.UseVisualStyleBackColor = False
        '
        'Lbl_SystemeDep
        '
        resources.ApplyResources(Me.Lbl_SystemeDep, "Lbl_SystemeDep")
        Me.Lbl_SystemeDep.Name = "Lbl_SystemeDep"
        '
        'B_Reset
        '
        resources.ApplyResources(Me.B_Reset, "B_Reset")
        Me.B_Reset.Name = "B_Reset"
        Me.B_Reset.UseVisualStyleBackColor = True
        '
        'DGV_Journal
        '
        Me.DGV_Journal.AllowUserToAddRows = False
        Me.DGV_Journal.AllowUserToDeleteRows = False
        Me.DGV_Journal.AllowUserToResizeColumns = False
        Me.DGV_Journal.AllowUserToResizeRows = False
        Me.DGV_Journal.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCells
        Me.DGV_Journal.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCells
        Me.DGV_Journal.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Journal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DGV_Journal.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.Padding = New System.Windows.Forms.Padding(4, 0, 4, 0)
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGV_Journal.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.DGV_Journal.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Journal.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PositionDate, Me.PositionType, Me.XVal, Me.YVal, Me.ZVal})
        Me.DGV_Journal.GridColor = System.Drawing.Color.LightGray
        resources.ApplyResources(Me.DGV_Journal, "DGV_Journal")
        Me.DGV_Journal.MultiSelect = False
        Me.DGV_Journal.Name = "DGV_Journal"
        Me.DGV_Journal.ReadOnly = True
        Me.DGV_Journal.RowHeadersVisible = False
        Me.DGV_Journal.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DGV_Journal.RowTemplate.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DGV_Journal.RowTemplate.DefaultCellStyle.Padding = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.DGV_Journal.RowTemplate.Height = 24
        Me.DGV_Journal.RowTemplate.ReadOnly = True
        Me.DGV_Journal.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGV_Journal.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'PositionDate
        '
        Me.PositionDate.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        resources.ApplyResources(Me.PositionDate, "PositionDate")
        Me.PositionDate.Name = "PositionDate"
        Me.PositionDate.ReadOnly = True
        Me.PositionDate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PositionDate.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'PositionType
        '
        Me.PositionType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.PositionType.DefaultCellStyle = DataGridViewCellStyle4
        resources.ApplyResources(Me.PositionType, "PositionType")
        Me.PositionType.Name = "PositionType"
        Me.PositionType.ReadOnly = True
        Me.PositionType.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PositionType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'XVal
        '
        Me.XVal.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.XVal.DefaultCellStyle = DataGridViewCellStyle5
        resources.ApplyResources(Me.XVal, "XVal")
        Me.XVal.Name = "XVal"
        Me.XVal.ReadOnly = True
        Me.XVal.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.XVal.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'YVal
        '
        Me.YVal.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.YVal.DefaultCellStyle = DataGridViewCellStyle6
        resources.ApplyResources(Me.YVal, "YVal")
        Me.YVal.Name = "YVal"
        Me.YVal.ReadOnly = True
        Me.YVal.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.YVal.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ZVal
        '
        Me.ZVal.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.ZVal.DefaultCellStyle = DataGridViewCellStyle7
        resources.ApplyResources(Me.ZVal, "ZVal")
        Me.ZVal.Name = "ZVal"
        Me.ZVal.ReadOnly = True
        Me.ZVal.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ZVal.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ChampsTreeView
        '
        Me.ChampsTreeView.CheckBoxes = True
        resources.ApplyResources(Me.ChampsTreeView, "ChampsTreeView")
        Me.ChampsTreeView.Name = "ChampsTreeView"
        '
        'Lbl_idTps
        '
        resources.ApplyResources(Me.Lbl_idTps, "Lbl_idTps")
        Me.Lbl_idTps.Name = "Lbl_idTps"
        '
        'Lbl_firstname
        '
        resources.ApplyResources(Me.Lbl_firstname, "Lbl_firstname")
        Me.Lbl_firstname.Name = "Lbl_firstname"
        '
        'Lbl_lastnameValue
        '
        resources.ApplyResources(Me.Lbl_lastnameValue, "Lbl_lastnameValue")
        Me.Lbl_lastnameValue.ForeColor = System.Drawing.Color.Red
        Me.Lbl_lastnameValue.Name = "Lbl_lastnameValue"
        '
        'Lbl_firstnameValue
        '
        resources.ApplyResources(Me.Lbl_firstnameValue, "Lbl_firstnameValue")
        Me.Lbl_firstnameValue.ForeColor = System.Drawing.Color.Red
        Me.Lbl_firstnameValue.Name = "Lbl_firstnameValue"
        '
        'Lbl_idTpsValue
        '
        resources.ApplyResources(Me.Lbl_idTpsValue, "Lbl_idTpsValue")
        Me.Lbl_idTpsValue.Name = "Lbl_idTpsValue"
        '
        'Lbl_seance
        '
        resources.ApplyResources(Me.Lbl_seance, "Lbl_seance")
        Me.Lbl_seance.Name = "Lbl_seance"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Lbl_sessionComment
        '
        resources.ApplyResources(Me.Lbl_sessionComment, "Lbl_sessionComment")
        Me.Lbl_sessionComment.Name = "Lbl_sessionComment"
        '
        'Lbl_SessionDate
        '
        resources.ApplyResources(Me.Lbl_SessionDate, "Lbl_SessionDate")
        Me.Lbl_SessionDate.Name = "Lbl_SessionDate"
        '
        'Lbl_referentiel
        '
        resources.ApplyResources(Me.Lbl_referentiel, "Lbl_referentiel")
        Me.Lbl_referentiel.Name = "Lbl_referentiel"
        '
        'slectAllPoints
        '
        resources.ApplyResources(Me.slectAllPoints, "slectAllPoints")
        Me.slectAllPoints.Checked = True
        Me.slectAllPoints.CheckState = System.Windows.Forms.CheckState.Checked
        Me.slectAllPoints.Name = "slectAllPoints"
        Me.slectAllPoints.UseVisualStyleBackColor = True
        '
        'BackgroundWorker1
        '
        '
        'UserControlDeroulementSeance
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.slectAllPoints)
        Me.Controls.Add(Me.Lbl_referentiel)
        Me.Controls.Add(Me.Lbl_SessionDate)
        Me.Controls.Add(Me.Lbl_sessionComment)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Lbl_seance)
        Me.Controls.Add(Me.Lbl_idTpsValue)
        Me.Controls.Add(Me.Lbl_firstnameValue)
        Me.Controls.Add(Me.Lbl_lastnameValue)
        Me.Controls.Add(Me.Lbl_firstname)
        Me.Controls.Add(Me.Lbl_idTps)
        Me.Controls.Add(Me.DGV_Journal)
        Me.Controls.Add(Me.B_Reset)
        Me.Controls.Add(Me.Lbl_SystemeDep)
        Me.Controls.Add(Me.Quitter)
        Me.Controls.Add(Me.ChampsTreeView)
        Me.Controls.Add(Me.Lbl_lastname)
        Me.Controls.Add(Me.B_Arreter)
        Me.Controls.Add(Me.GB_SemiAutomatique)
        Me.Controls.Add(Me.Lbl_Journal)
        Me.Controls.Add(Me.GB_Automatique)
        Me.Controls.Add(Me.Lbl_ChampsPoints)
        Me.DoubleBuffered = True
        Me.Name = "UserControlDeroulementSeance"
        Me.GB_SemiAutomatique.ResumeLayout(False)
        Me.GB_Automatique.ResumeLayout(False)
        CType(Me.DGV_Journal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents B_Arreter As Button
    Friend WithEvents GB_SemiAutomatique As GroupBox
    Friend WithEvents B_Precedent As Button
    Friend WithEvents B_Suivant As Button
    Friend WithEvents B_DemarrerSemiAutomatique As Button
    Friend WithEvents Lbl_Journal As Label
    Friend WithEvents GB_Automatique As GroupBox
    Friend WithEvents B_DemarrerAutomatique As Button
    Friend WithEvents Lbl_ChampsPoints As Label
    Friend WithEvents Lbl_lastname As Label
    Friend WithEvents ChampsTreeView As ZalvariaUtil.NewTreeView

    Friend WithEvents Quitter As Button
    Friend WithEvents Lbl_SystemeDep As Label

    Friend WithEvents B_Reset As Button

    Friend WithEvents DGV_Journal As DataGridView

    Friend WithEvents UcTimer As UserControlTimer
    Friend WithEvents Lbl_idTps As Label
    Friend WithEvents Lbl_firstname As Label
    Friend WithEvents Lbl_lastnameValue As Label
    Friend WithEvents Lbl_firstnameValue As Label
    Friend WithEvents Lbl_idTpsValue As Label
    Friend WithEvents Lbl_seance As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Lbl_sessionComment As System.Windows.Forms.Label
    Friend WithEvents Lbl_SessionDate As System.Windows.Forms.Label
    Friend WithEvents Lbl_referentiel As System.Windows.Forms.Label
    Friend WithEvents slectAllPoints As System.Windows.Forms.CheckBox
    Friend WithEvents PositionDate As DataGridViewTextBoxColumn
    Friend WithEvents PositionType As DataGridViewTextBoxColumn
    Friend WithEvents XVal As DataGridViewTextBoxColumn
    Friend WithEvents YVal As DataGridViewTextBoxColumn
    Friend WithEvents ZVal As DataGridViewTextBoxColumn
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
End Class
