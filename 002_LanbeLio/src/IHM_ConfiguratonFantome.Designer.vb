<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IHM_ConfiguratonFantome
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
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(IHM_ConfiguratonFantome))
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle22 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle24 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle23 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        DGV_Tetes = New System.Windows.Forms.DataGridView()
        Tete = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Moteur = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Cellule1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Cellule2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        GainRailRouge = New System.Windows.Forms.DataGridViewTextBoxColumn()
        GainTiltRouge = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Spacer = New System.Windows.Forms.DataGridViewTextBoxColumn()
        LaserYaw = New System.Windows.Forms.DataGridViewTextBoxColumn()
        FocusDist = New System.Windows.Forms.DataGridViewTextBoxColumn()
        GB_Cells = New System.Windows.Forms.GroupBox()
        DGV_Cellules = New System.Windows.Forms.DataGridView()
        Cellules1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Cellules1Inv = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Cellules2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Cellules2Inv = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Cellules3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Cellules3Inv = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Cellules4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Cellules4Inv = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        GB_Tetes = New System.Windows.Forms.GroupBox()
        GB_parametresGlobaux = New System.Windows.Forms.GroupBox()
        T_TargetRadius = New System.Windows.Forms.TextBox()
        Label3 = New System.Windows.Forms.Label()
        T_Samples = New System.Windows.Forms.TextBox()
        L_Samples = New System.Windows.Forms.Label()
        B_Save = New System.Windows.Forms.Button()
        B_Quitter = New System.Windows.Forms.Button()
        CType(DGV_Tetes, System.ComponentModel.ISupportInitialize).BeginInit()
        GB_Cells.SuspendLayout()
        CType(DGV_Cellules, System.ComponentModel.ISupportInitialize).BeginInit()
        GB_Tetes.SuspendLayout()
        GB_parametresGlobaux.SuspendLayout()
        SuspendLayout()
        ' 
        ' DGV_Tetes
        ' 
        DGV_Tetes.AllowUserToAddRows = False
        DGV_Tetes.AllowUserToDeleteRows = False
        DGV_Tetes.AllowUserToResizeColumns = False
        DGV_Tetes.AllowUserToResizeRows = False
        DGV_Tetes.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        DGV_Tetes.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DGV_Tetes.Columns.AddRange(New DataGridViewColumn() {Tete, Moteur, Cellule1, Cellule2, GainRailRouge, GainTiltRouge, Spacer, LaserYaw, FocusDist})
        DGV_Tetes.EditMode = DataGridViewEditMode.EditOnEnter
        resources.ApplyResources(DGV_Tetes, "DGV_Tetes")
        DGV_Tetes.MultiSelect = False
        DGV_Tetes.Name = "DGV_Tetes"
        DGV_Tetes.RowHeadersVisible = False
        DGV_Tetes.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
        ' 
        ' Tete
        ' 
        Tete.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle13.BackColor = Color.FromArgb(CByte(224), CByte(224), CByte(224))
        Tete.DefaultCellStyle = DataGridViewCellStyle13
        resources.ApplyResources(Tete, "Tete")
        Tete.Name = "Tete"
        Tete.ReadOnly = True
        Tete.SortMode = DataGridViewColumnSortMode.NotSortable
        ' 
        ' Moteur
        ' 
        Moteur.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle14.BackColor = Color.FromArgb(CByte(224), CByte(224), CByte(224))
        Moteur.DefaultCellStyle = DataGridViewCellStyle14
        resources.ApplyResources(Moteur, "Moteur")
        Moteur.Name = "Moteur"
        Moteur.ReadOnly = True
        Moteur.SortMode = DataGridViewColumnSortMode.NotSortable
        ' 
        ' Cellule1
        ' 
        Cellule1.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle16.BackColor = Color.Cyan
        Cellule1.DefaultCellStyle = DataGridViewCellStyle16
        resources.ApplyResources(Cellule1, "Cellule1")
        Cellule1.Name = "Cellule1"
        Cellule1.SortMode = DataGridViewColumnSortMode.NotSortable
        ' 
        ' Cellule2
        ' 
        Cellule2.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle18.BackColor = Color.Cyan
        Cellule2.DefaultCellStyle = DataGridViewCellStyle18
        resources.ApplyResources(Cellule2, "Cellule2")
        Cellule2.Name = "Cellule2"
        Cellule2.SortMode = DataGridViewColumnSortMode.NotSortable
        ' 
        ' GainRailRouge
        ' 
        GainRailRouge.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle20.BackColor = Color.Cyan
        GainRailRouge.DefaultCellStyle = DataGridViewCellStyle20
        resources.ApplyResources(GainRailRouge, "GainRailRouge")
        GainRailRouge.Name = "GainRailRouge"
        GainRailRouge.SortMode = DataGridViewColumnSortMode.NotSortable
        ' 
        ' GainTiltRouge
        ' 
        GainTiltRouge.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle22.BackColor = Color.Cyan
        GainTiltRouge.DefaultCellStyle = DataGridViewCellStyle22
        resources.ApplyResources(GainTiltRouge, "GainTiltRouge")
        GainTiltRouge.Name = "GainTiltRouge"
        GainTiltRouge.SortMode = DataGridViewColumnSortMode.NotSortable
        ' 
        ' Spacer
        ' 
        DataGridViewCellStyle24.BackColor = Color.Gray
        Spacer.DefaultCellStyle = DataGridViewCellStyle24
        Spacer.Name = "Spacer"
        Spacer.SortMode = DataGridViewColumnSortMode.NotSortable
        ' 
        ' LaserYaw
        ' 
        LaserYaw.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle4.BackColor = Color.LightYellow
        LaserYaw.DefaultCellStyle = DataGridViewCellStyle4
        resources.ApplyResources(LaserYaw, "LaserYaw")
        LaserYaw.Name = "LaserYaw"
        LaserYaw.SortMode = DataGridViewColumnSortMode.NotSortable
        ' 
        ' FocusDist
        ' 
        DataGridViewCellStyle15.BackColor = Color.LightYellow
        FocusDist.DefaultCellStyle = DataGridViewCellStyle15
        resources.ApplyResources(FocusDist, "FocusDist")
        FocusDist.Name = "FocusDist"
        ' 
        ' GB_Cells
        ' 
        GB_Cells.Controls.Add(DGV_Cellules)
        resources.ApplyResources(GB_Cells, "GB_Cells")
        GB_Cells.Name = "GB_Cells"
        GB_Cells.TabStop = False
        ' 
        ' DGV_Cellules
        ' 
        DGV_Cellules.AllowUserToAddRows = False
        DGV_Cellules.AllowUserToDeleteRows = False
        DGV_Cellules.AllowUserToResizeColumns = False
        DGV_Cellules.AllowUserToResizeRows = False
        DGV_Cellules.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        DGV_Cellules.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DGV_Cellules.Columns.AddRange(New DataGridViewColumn() {Cellules1, Cellules1Inv, Cellules2, Cellules2Inv, Cellules3, Cellules3Inv, Cellules4, Cellules4Inv})
        resources.ApplyResources(DGV_Cellules, "DGV_Cellules")
        DGV_Cellules.MultiSelect = False
        DGV_Cellules.Name = "DGV_Cellules"
        DGV_Cellules.RowHeadersVisible = False
        DGV_Cellules.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
        ' 
        ' Cellules1
        ' 
        Cellules1.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle17.BackColor = Color.FromArgb(CByte(224), CByte(224), CByte(224))
        Cellules1.DefaultCellStyle = DataGridViewCellStyle17
        resources.ApplyResources(Cellules1, "Cellules1")
        Cellules1.Name = "Cellules1"
        Cellules1.ReadOnly = True
        Cellules1.Resizable = DataGridViewTriState.False
        Cellules1.SortMode = DataGridViewColumnSortMode.NotSortable
        ' 
        ' Cellules1Inv
        ' 
        Cellules1Inv.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle19.Alignment = DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle19.BackColor = Color.FromArgb(CByte(224), CByte(224), CByte(224))
        DataGridViewCellStyle19.NullValue = False
        Cellules1Inv.DefaultCellStyle = DataGridViewCellStyle19
        resources.ApplyResources(Cellules1Inv, "Cellules1Inv")
        Cellules1Inv.Name = "Cellules1Inv"
        Cellules1Inv.Resizable = DataGridViewTriState.False
        ' 
        ' Cellules2
        ' 
        Cellules2.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle21.Alignment = DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle21.BackColor = Color.FromArgb(CByte(192), CByte(192), CByte(255))
        Cellules2.DefaultCellStyle = DataGridViewCellStyle21
        resources.ApplyResources(Cellules2, "Cellules2")
        Cellules2.Name = "Cellules2"
        Cellules2.ReadOnly = True
        Cellules2.Resizable = DataGridViewTriState.False
        Cellules2.SortMode = DataGridViewColumnSortMode.NotSortable
        ' 
        ' Cellules2Inv
        ' 
        Cellules2Inv.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle23.Alignment = DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle23.BackColor = Color.FromArgb(CByte(192), CByte(192), CByte(255))
        DataGridViewCellStyle23.NullValue = False
        Cellules2Inv.DefaultCellStyle = DataGridViewCellStyle23
        resources.ApplyResources(Cellules2Inv, "Cellules2Inv")
        Cellules2Inv.Name = "Cellules2Inv"
        Cellules2Inv.Resizable = DataGridViewTriState.False
        ' 
        ' Cellules3
        ' 
        Cellules3.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle1.Alignment = DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = Color.FromArgb(CByte(224), CByte(224), CByte(224))
        Cellules3.DefaultCellStyle = DataGridViewCellStyle1
        resources.ApplyResources(Cellules3, "Cellules3")
        Cellules3.Name = "Cellules3"
        Cellules3.ReadOnly = True
        Cellules3.Resizable = DataGridViewTriState.False
        Cellules3.SortMode = DataGridViewColumnSortMode.NotSortable
        ' 
        ' Cellules3Inv
        ' 
        Cellules3Inv.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle2.Alignment = DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = Color.FromArgb(CByte(224), CByte(224), CByte(224))
        DataGridViewCellStyle2.NullValue = False
        Cellules3Inv.DefaultCellStyle = DataGridViewCellStyle2
        resources.ApplyResources(Cellules3Inv, "Cellules3Inv")
        Cellules3Inv.Name = "Cellules3Inv"
        Cellules3Inv.Resizable = DataGridViewTriState.False
        ' 
        ' Cellules4
        ' 
        Cellules4.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle3.Alignment = DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = Color.FromArgb(CByte(192), CByte(192), CByte(255))
        Cellules4.DefaultCellStyle = DataGridViewCellStyle3
        resources.ApplyResources(Cellules4, "Cellules4")
        Cellules4.Name = "Cellules4"
        Cellules4.ReadOnly = True
        Cellules4.Resizable = DataGridViewTriState.False
        Cellules4.SortMode = DataGridViewColumnSortMode.NotSortable
        ' 
        ' Cellules4Inv
        ' 
        Cellules4Inv.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle5.Alignment = DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = Color.FromArgb(CByte(192), CByte(192), CByte(255))
        DataGridViewCellStyle5.NullValue = False
        Cellules4Inv.DefaultCellStyle = DataGridViewCellStyle5
        resources.ApplyResources(Cellules4Inv, "Cellules4Inv")
        Cellules4Inv.Name = "Cellules4Inv"
        Cellules4Inv.Resizable = DataGridViewTriState.False
        ' 
        ' GB_Tetes
        ' 
        GB_Tetes.Controls.Add(DGV_Tetes)
        resources.ApplyResources(GB_Tetes, "GB_Tetes")
        GB_Tetes.Name = "GB_Tetes"
        GB_Tetes.TabStop = False
        ' 
        ' GB_parametresGlobaux
        ' 
        GB_parametresGlobaux.Controls.Add(T_TargetRadius)
        GB_parametresGlobaux.Controls.Add(Label3)
        GB_parametresGlobaux.Controls.Add(T_Samples)
        GB_parametresGlobaux.Controls.Add(L_Samples)
        resources.ApplyResources(GB_parametresGlobaux, "GB_parametresGlobaux")
        GB_parametresGlobaux.Name = "GB_parametresGlobaux"
        GB_parametresGlobaux.TabStop = False
        ' 
        ' T_TargetRadius
        ' 
        resources.ApplyResources(T_TargetRadius, "T_TargetRadius")
        T_TargetRadius.Name = "T_TargetRadius"
        ' 
        ' Label3
        ' 
        resources.ApplyResources(Label3, "Label3")
        Label3.Name = "Label3"
        ' 
        ' T_Samples
        ' 
        resources.ApplyResources(T_Samples, "T_Samples")
        T_Samples.Name = "T_Samples"
        ' 
        ' L_Samples
        ' 
        resources.ApplyResources(L_Samples, "L_Samples")
        L_Samples.Name = "L_Samples"
        ' 
        ' B_Save
        ' 
        resources.ApplyResources(B_Save, "B_Save")
        B_Save.BackColor = Color.Transparent
        B_Save.Name = "B_Save"
        B_Save.UseVisualStyleBackColor = False
        ' 
        ' B_Quitter
        ' 
        resources.ApplyResources(B_Quitter, "B_Quitter")
        B_Quitter.BackColor = Color.Transparent
        B_Quitter.Name = "B_Quitter"
        B_Quitter.UseVisualStyleBackColor = False
        ' 
        ' IHM_ConfiguratonFantome
        ' 
        resources.ApplyResources(Me, "$this")
        AutoScaleMode = AutoScaleMode.Dpi
        ControlBox = False
        Controls.Add(B_Save)
        Controls.Add(B_Quitter)
        Controls.Add(GB_parametresGlobaux)
        Controls.Add(GB_Tetes)
        Controls.Add(GB_Cells)
        FormBorderStyle = FormBorderStyle.FixedSingle
        MaximizeBox = False
        MinimizeBox = False
        Name = "IHM_ConfiguratonFantome"
        TopMost = True
        CType(DGV_Tetes, System.ComponentModel.ISupportInitialize).EndInit()
        GB_Cells.ResumeLayout(False)
        CType(DGV_Cellules, System.ComponentModel.ISupportInitialize).EndInit()
        GB_Tetes.ResumeLayout(False)
        GB_parametresGlobaux.ResumeLayout(False)
        GB_parametresGlobaux.PerformLayout()
        ResumeLayout(False)
    End Sub

    Friend WithEvents DGV_Tetes As DataGridView
    Friend WithEvents GB_Cells As GroupBox
    Friend WithEvents DGV_Cellules As DataGridView
    Friend WithEvents GB_Tetes As GroupBox
    Friend WithEvents GB_parametresGlobaux As GroupBox
    Friend WithEvents T_Samples As TextBox
    Friend WithEvents L_Samples As Label
    Friend WithEvents B_Save As Button
    Friend WithEvents B_Quitter As Button
    Friend WithEvents Tete As DataGridViewTextBoxColumn
    Friend WithEvents Moteur As DataGridViewTextBoxColumn
    Friend WithEvents Cellule1 As DataGridViewTextBoxColumn
    Friend WithEvents Cellule2 As DataGridViewTextBoxColumn
    Friend WithEvents GainRailRouge As DataGridViewTextBoxColumn
    Friend WithEvents GainTiltRouge As DataGridViewTextBoxColumn
    Friend WithEvents Spacer As DataGridViewTextBoxColumn
    Friend WithEvents LaserYaw As DataGridViewTextBoxColumn
    Friend WithEvents FocusDist As DataGridViewTextBoxColumn
    Friend WithEvents Cellules1 As DataGridViewTextBoxColumn
    Friend WithEvents Cellules1Inv As DataGridViewCheckBoxColumn
    Friend WithEvents Cellules2 As DataGridViewTextBoxColumn
    Friend WithEvents Cellules2Inv As DataGridViewCheckBoxColumn
    Friend WithEvents Cellules3 As DataGridViewTextBoxColumn
    Friend WithEvents Cellules3Inv As DataGridViewCheckBoxColumn
    Friend WithEvents Cellules4 As DataGridViewTextBoxColumn
    Friend WithEvents Cellules4Inv As DataGridViewCheckBoxColumn
    Friend WithEvents Label3 As Label
    Friend WithEvents T_TargetRadius As TextBox
End Class
