<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form01_appli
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form01_appli))
        Me.Fichier = New System.Windows.Forms.MenuStrip()
        Me.ManuToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.QAToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StaticPhantomToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PositionTestToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CalibrationReportsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MvtReportsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MaterielToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PhantomConfigurationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InstallationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EquipementTestToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MonitoringToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AdministrationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateSupportFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UtilisateursToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseSessionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Timer_Surveillance = New System.Windows.Forms.Timer(Me.components)
        Me.PanelBase = New System.Windows.Forms.Panel()
        Me.MenuPanel = New System.Windows.Forms.Panel()
        Me.MenuEtatTete = New System.Windows.Forms.MenuStrip()
        Me.MenuB_quitter = New System.Windows.Forms.MenuStrip()
        Me.M_quitter = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenQAReportDialog = New System.Windows.Forms.OpenFileDialog()
        Me.Pict_Warning = New System.Windows.Forms.PictureBox()
        Me.Fichier.SuspendLayout()
        Me.MenuB_quitter.SuspendLayout()
        CType(Me.Pict_Warning, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Fichier
        '
        Me.Fichier.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Fichier, "Fichier")
        Me.Fichier.ImageScalingSize = New System.Drawing.Size(30, 30)
        Me.Fichier.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ManuToolStripMenuItem, Me.ImportToolStripMenuItem, Me.QAToolStripMenuItem, Me.MaterielToolStripMenuItem, Me.AdministrationToolStripMenuItem})
        Me.Fichier.Name = "Fichier"
        Me.Fichier.Stretch = False
        '
        'ManuToolStripMenuItem
        '
        resources.ApplyResources(Me.ManuToolStripMenuItem, "ManuToolStripMenuItem")
        Me.ManuToolStripMenuItem.Name = "ManuToolStripMenuItem"
        '
        'ImportToolStripMenuItem
        '
        resources.ApplyResources(Me.ImportToolStripMenuItem, "ImportToolStripMenuItem")
        Me.ImportToolStripMenuItem.Name = "ImportToolStripMenuItem"
        '
        'QAToolStripMenuItem
        '
        resources.ApplyResources(Me.QAToolStripMenuItem, "QAToolStripMenuItem")
        Me.QAToolStripMenuItem.BackColor = System.Drawing.Color.Transparent
        Me.QAToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StaticPhantomToolStripMenuItem, Me.PositionTestToolStripMenuItem1, Me.CalibrationReportsToolStripMenuItem, Me.MvtReportsToolStripMenuItem})
        Me.QAToolStripMenuItem.Margin = New System.Windows.Forms.Padding(0, 0, 1, 0)
        Me.QAToolStripMenuItem.Name = "QAToolStripMenuItem"
        '
        'StaticPhantomToolStripMenuItem
        '
        Me.StaticPhantomToolStripMenuItem.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.StaticPhantomToolStripMenuItem, "StaticPhantomToolStripMenuItem")
        Me.StaticPhantomToolStripMenuItem.Name = "StaticPhantomToolStripMenuItem"
        '
        'PositionTestToolStripMenuItem1
        '
        Me.PositionTestToolStripMenuItem1.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.PositionTestToolStripMenuItem1, "PositionTestToolStripMenuItem1")
        Me.PositionTestToolStripMenuItem1.Margin = New System.Windows.Forms.Padding(0, 1, 0, 0)
        Me.PositionTestToolStripMenuItem1.Name = "PositionTestToolStripMenuItem1"
        Me.PositionTestToolStripMenuItem1.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        '
        'CalibrationReportsToolStripMenuItem
        '
        Me.CalibrationReportsToolStripMenuItem.BackColor = System.Drawing.Color.LightSteelBlue
        resources.ApplyResources(Me.CalibrationReportsToolStripMenuItem, "CalibrationReportsToolStripMenuItem")
        Me.CalibrationReportsToolStripMenuItem.Margin = New System.Windows.Forms.Padding(0, 1, 0, 0)
        Me.CalibrationReportsToolStripMenuItem.Name = "CalibrationReportsToolStripMenuItem"
        Me.CalibrationReportsToolStripMenuItem.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        '
        'MvtReportsToolStripMenuItem
        '
        Me.MvtReportsToolStripMenuItem.BackColor = System.Drawing.Color.LightSteelBlue
        resources.ApplyResources(Me.MvtReportsToolStripMenuItem, "MvtReportsToolStripMenuItem")
        Me.MvtReportsToolStripMenuItem.Margin = New System.Windows.Forms.Padding(0, 1, 0, 0)
        Me.MvtReportsToolStripMenuItem.Name = "MvtReportsToolStripMenuItem"
        Me.MvtReportsToolStripMenuItem.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        '
        'MaterielToolStripMenuItem
        '
        resources.ApplyResources(Me.MaterielToolStripMenuItem, "MaterielToolStripMenuItem")
        Me.MaterielToolStripMenuItem.BackColor = System.Drawing.Color.Transparent
        Me.MaterielToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PhantomConfigurationToolStripMenuItem, Me.InstallationToolStripMenuItem, Me.EquipementTestToolStripMenuItem, Me.MonitoringToolStripMenuItem})
        Me.MaterielToolStripMenuItem.Margin = New System.Windows.Forms.Padding(0, 0, 1, 0)
        Me.MaterielToolStripMenuItem.Name = "MaterielToolStripMenuItem"
        '
        'PhantomConfigurationToolStripMenuItem
        '
        resources.ApplyResources(Me.PhantomConfigurationToolStripMenuItem, "PhantomConfigurationToolStripMenuItem")
        Me.PhantomConfigurationToolStripMenuItem.Name = "PhantomConfigurationToolStripMenuItem"
        '
        'InstallationToolStripMenuItem
        '
        Me.InstallationToolStripMenuItem.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.InstallationToolStripMenuItem, "InstallationToolStripMenuItem")
        Me.InstallationToolStripMenuItem.Margin = New System.Windows.Forms.Padding(0, 1, 0, 0)
        Me.InstallationToolStripMenuItem.Name = "InstallationToolStripMenuItem"
        Me.InstallationToolStripMenuItem.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        '
        'EquipementTestToolStripMenuItem
        '
        Me.EquipementTestToolStripMenuItem.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.EquipementTestToolStripMenuItem, "EquipementTestToolStripMenuItem")
        Me.EquipementTestToolStripMenuItem.Margin = New System.Windows.Forms.Padding(0, 1, 0, 0)
        Me.EquipementTestToolStripMenuItem.Name = "EquipementTestToolStripMenuItem"
        Me.EquipementTestToolStripMenuItem.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        '
        'MonitoringToolStripMenuItem
        '
        Me.MonitoringToolStripMenuItem.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.MonitoringToolStripMenuItem, "MonitoringToolStripMenuItem")
        Me.MonitoringToolStripMenuItem.Margin = New System.Windows.Forms.Padding(0, 1, 0, 0)
        Me.MonitoringToolStripMenuItem.Name = "MonitoringToolStripMenuItem"
        Me.MonitoringToolStripMenuItem.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        '
        'AdministrationToolStripMenuItem
        '
        resources.ApplyResources(Me.AdministrationToolStripMenuItem, "AdministrationToolStripMenuItem")
        Me.AdministrationToolStripMenuItem.BackColor = System.Drawing.Color.Transparent
        Me.AdministrationToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CreateSupportFileToolStripMenuItem, Me.UtilisateursToolStripMenuItem, Me.CloseSessionToolStripMenuItem})
        Me.AdministrationToolStripMenuItem.Margin = New System.Windows.Forms.Padding(0, 0, 1, 0)
        Me.AdministrationToolStripMenuItem.Name = "AdministrationToolStripMenuItem"
        '
        'CreateSupportFileToolStripMenuItem
        '
        Me.CreateSupportFileToolStripMenuItem.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.CreateSupportFileToolStripMenuItem, "CreateSupportFileToolStripMenuItem")
        Me.CreateSupportFileToolStripMenuItem.Name = "CreateSupportFileToolStripMenuItem"
        '
        'UtilisateursToolStripMenuItem
        '
        Me.UtilisateursToolStripMenuItem.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.UtilisateursToolStripMenuItem, "UtilisateursToolStripMenuItem")
        Me.UtilisateursToolStripMenuItem.Margin = New System.Windows.Forms.Padding(0, 1, 0, 0)
        Me.UtilisateursToolStripMenuItem.Name = "UtilisateursToolStripMenuItem"
        Me.UtilisateursToolStripMenuItem.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        '
        'CloseSessionToolStripMenuItem
        '
        Me.CloseSessionToolStripMenuItem.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.CloseSessionToolStripMenuItem, "CloseSessionToolStripMenuItem")
        Me.CloseSessionToolStripMenuItem.Margin = New System.Windows.Forms.Padding(0, 1, 0, 0)
        Me.CloseSessionToolStripMenuItem.Name = "CloseSessionToolStripMenuItem"
        Me.CloseSessionToolStripMenuItem.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        '
        'Timer_Surveillance
        '
        Me.Timer_Surveillance.Interval = 10000
        '
        'PanelBase
        '
        resources.ApplyResources(Me.PanelBase, "PanelBase")
        Me.PanelBase.BackColor = System.Drawing.Color.White
        Me.PanelBase.Name = "PanelBase"
        '
        'MenuPanel
        '
        resources.ApplyResources(Me.MenuPanel, "MenuPanel")
        Me.MenuPanel.Name = "MenuPanel"
        '
        'MenuEtatTete
        '
        Me.MenuEtatTete.AllowMerge = False
        Me.MenuEtatTete.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.MenuEtatTete, "MenuEtatTete")
        Me.MenuEtatTete.ImageScalingSize = New System.Drawing.Size(0, 0)
        Me.MenuEtatTete.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Table
        Me.MenuEtatTete.Name = "MenuEtatTete"
        Me.MenuEtatTete.Stretch = False
        '
        'MenuB_quitter
        '
        Me.MenuB_quitter.AllowMerge = False
        resources.ApplyResources(Me.MenuB_quitter, "MenuB_quitter")
        Me.MenuB_quitter.BackColor = System.Drawing.Color.Transparent
        Me.MenuB_quitter.ImageScalingSize = New System.Drawing.Size(30, 30)
        Me.MenuB_quitter.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.M_quitter})
        Me.MenuB_quitter.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Table
        Me.MenuB_quitter.Name = "MenuB_quitter"
        Me.MenuB_quitter.Stretch = False
        '
        'M_quitter
        '
        resources.ApplyResources(Me.M_quitter, "M_quitter")
        Me.M_quitter.BackColor = System.Drawing.Color.Transparent
        Me.M_quitter.Name = "M_quitter"
        '
        'Pict_Warning
        '
        resources.ApplyResources(Me.Pict_Warning, "Pict_Warning")
        Me.Pict_Warning.BackColor = System.Drawing.Color.Transparent
        Me.Pict_Warning.Name = "Pict_Warning"
        Me.Pict_Warning.TabStop = False
        '
        'Form01_appli
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ControlBox = False
        Me.Controls.Add(Me.Pict_Warning)
        Me.Controls.Add(Me.MenuB_quitter)
        Me.Controls.Add(Me.MenuEtatTete)
        Me.Controls.Add(Me.PanelBase)
        Me.Controls.Add(Me.Fichier)
        Me.Controls.Add(Me.MenuPanel)
        Me.DoubleBuffered = True
        Me.MainMenuStrip = Me.Fichier
        Me.Name = "Form01_appli"
        Me.Fichier.ResumeLayout(False)
        Me.Fichier.PerformLayout()
        Me.MenuB_quitter.ResumeLayout(False)
        Me.MenuB_quitter.PerformLayout()
        CType(Me.Pict_Warning, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Fichier As MenuStrip
    Friend WithEvents Timer_Surveillance As Timer
    Friend WithEvents MaterielToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PanelBase As Panel
    Friend WithEvents MenuPanel As Panel
    Friend WithEvents AdministrationToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents UtilisateursToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MenuEtatTete As MenuStrip
    Friend WithEvents CloseSessionToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MenuB_quitter As MenuStrip
    Friend WithEvents M_quitter As ToolStripMenuItem
    Friend WithEvents EquipementTestToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents QAToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents OpenQAReportDialog As OpenFileDialog
    Friend WithEvents CalibrationReportsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MvtReportsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MonitoringToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents InstallationToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Pict_Warning As PictureBox
    Friend WithEvents ManuToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ImportToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PositionTestToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents StaticPhantomToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreateSupportFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PhantomConfigurationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
