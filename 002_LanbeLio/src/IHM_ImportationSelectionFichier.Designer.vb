<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IHM_ImportationSelectionFichier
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(IHM_ImportationSelectionFichier))
        Me.LV_TpsFiles = New System.Windows.Forms.ListView()
        Me.CHName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.CHDateModified = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.CHSize = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.LB_SourceTPS = New System.Windows.Forms.Label()
        Me.LBox_TPS = New System.Windows.Forms.ListBox()
        Me.CBox_AllFiles = New System.Windows.Forms.CheckBox()
        Me.BT_Refresh = New System.Windows.Forms.Button()
        Me.TB_Source = New System.Windows.Forms.TextBox()
        Me.LB_Fichier = New System.Windows.Forms.Label()
        Me.TB_Fichier = New System.Windows.Forms.TextBox()
        Me.BT_Annuler = New System.Windows.Forms.Button()
        Me.BT_Ouvrir = New System.Windows.Forms.Button()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'LV_TpsFiles
        '
        resources.ApplyResources(Me.LV_TpsFiles, "LV_TpsFiles")
        Me.LV_TpsFiles.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CHName, Me.CHDateModified, Me.CHSize})
        Me.LV_TpsFiles.MultiSelect = False
        Me.LV_TpsFiles.Name = "LV_TpsFiles"
        Me.LV_TpsFiles.UseCompatibleStateImageBehavior = False
        Me.LV_TpsFiles.View = System.Windows.Forms.View.Details
        '
        'CHName
        '
        resources.ApplyResources(Me.CHName, "CHName")
        '
        'CHDateModified
        '
        resources.ApplyResources(Me.CHDateModified, "CHDateModified")
        '
        'CHSize
        '
        resources.ApplyResources(Me.CHSize, "CHSize")
        '
        'SplitContainer1
        '
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.LB_SourceTPS)
        Me.SplitContainer1.Panel1.Controls.Add(Me.LBox_TPS)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.CBox_AllFiles)
        Me.SplitContainer1.Panel2.Controls.Add(Me.BT_Refresh)
        Me.SplitContainer1.Panel2.Controls.Add(Me.TB_Source)
        Me.SplitContainer1.Panel2.Controls.Add(Me.LB_Fichier)
        Me.SplitContainer1.Panel2.Controls.Add(Me.TB_Fichier)
        Me.SplitContainer1.Panel2.Controls.Add(Me.BT_Annuler)
        Me.SplitContainer1.Panel2.Controls.Add(Me.BT_Ouvrir)
        Me.SplitContainer1.Panel2.Controls.Add(Me.LV_TpsFiles)
        '
        'LB_SourceTPS
        '
        resources.ApplyResources(Me.LB_SourceTPS, "LB_SourceTPS")
        Me.LB_SourceTPS.Name = "LB_SourceTPS"
        '
        'LBox_TPS
        '
        Me.LBox_TPS.FormattingEnabled = True
        resources.ApplyResources(Me.LBox_TPS, "LBox_TPS")
        Me.LBox_TPS.Name = "LBox_TPS"
        '
        'CBox_AllFiles
        '
        resources.ApplyResources(Me.CBox_AllFiles, "CBox_AllFiles")
        Me.CBox_AllFiles.Name = "CBox_AllFiles"
        Me.CBox_AllFiles.UseVisualStyleBackColor = True
        '
        'BT_Refresh
        '
        resources.ApplyResources(Me.BT_Refresh, "BT_Refresh")
        Me.BT_Refresh.Name = "BT_Refresh"
        Me.BT_Refresh.UseVisualStyleBackColor = True
        '
        'TB_Source
        '
        resources.ApplyResources(Me.TB_Source, "TB_Source")
        Me.TB_Source.Name = "TB_Source"
        Me.TB_Source.ReadOnly = True
        '
        'LB_Fichier
        '
        resources.ApplyResources(Me.LB_Fichier, "LB_Fichier")
        Me.LB_Fichier.Name = "LB_Fichier"
        '
        'TB_Fichier
        '
        resources.ApplyResources(Me.TB_Fichier, "TB_Fichier")
        Me.TB_Fichier.Name = "TB_Fichier"
        '
        'BT_Annuler
        '
        resources.ApplyResources(Me.BT_Annuler, "BT_Annuler")
        Me.BT_Annuler.Name = "BT_Annuler"
        Me.BT_Annuler.UseVisualStyleBackColor = True
        '
        'BT_Ouvrir
        '
        resources.ApplyResources(Me.BT_Ouvrir, "BT_Ouvrir")
        Me.BT_Ouvrir.Name = "BT_Ouvrir"
        Me.BT_Ouvrir.UseVisualStyleBackColor = True
        '
        'IHM_ImportationSelectionFichier
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ControlBox = False
        Me.Controls.Add(Me.SplitContainer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "IHM_ImportationSelectionFichier"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LV_TpsFiles As ListView
    Friend WithEvents CHName As ColumnHeader
    Friend WithEvents CHDateModified As ColumnHeader
    Friend WithEvents CHSize As ColumnHeader
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents LB_SourceTPS As Label
    Friend WithEvents LBox_TPS As ListBox
    Friend WithEvents LB_Fichier As Label
    Friend WithEvents TB_Fichier As TextBox
    Friend WithEvents BT_Annuler As Button
    Friend WithEvents BT_Ouvrir As Button
    Friend WithEvents BT_Refresh As Button
    Friend WithEvents TB_Source As TextBox
    Friend WithEvents CBox_AllFiles As CheckBox
End Class
