<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SplashScreen1
    Inherits System.Windows.Forms.Form

    Friend WithEvents ApplicationTitle As Label
    Friend WithEvents Version As Label
    Friend WithEvents Copyright As Label
    Friend WithEvents MainLayoutPanel As TableLayoutPanel
    Friend WithEvents DetailsLayoutPanel As TableLayoutPanel

    'Form 重写 Dispose，以清理组件列表。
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SplashScreen1))
        MainLayoutPanel = New TableLayoutPanel()
        DetailsLayoutPanel = New TableLayoutPanel()
        Version = New Label()
        Copyright = New Label()
        PB_Initialisation = New ProgressBar()
        InitLabel = New Label()
        ApplicationTitle = New Label()
        PictureBox1 = New PictureBox()
        MainLayoutPanel.SuspendLayout()
        DetailsLayoutPanel.SuspendLayout()
        CType(PictureBox1, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' MainLayoutPanel
        ' 
        resources.ApplyResources(MainLayoutPanel, "MainLayoutPanel")
        MainLayoutPanel.Controls.Add(DetailsLayoutPanel, 1, 1)
        MainLayoutPanel.Controls.Add(PB_Initialisation, 0, 2)
        MainLayoutPanel.Controls.Add(InitLabel, 0, 1)
        MainLayoutPanel.Controls.Add(ApplicationTitle, 1, 0)
        MainLayoutPanel.Controls.Add(PictureBox1, 0, 0)
        MainLayoutPanel.Name = "MainLayoutPanel"
        ' 
        ' DetailsLayoutPanel
        ' 
        resources.ApplyResources(DetailsLayoutPanel, "DetailsLayoutPanel")
        DetailsLayoutPanel.BackColor = Color.Transparent
        DetailsLayoutPanel.Controls.Add(Version, 0, 0)
        DetailsLayoutPanel.Controls.Add(Copyright, 0, 1)
        DetailsLayoutPanel.Name = "DetailsLayoutPanel"
        ' 
        ' Version
        ' 
        resources.ApplyResources(Version, "Version")
        Version.BackColor = Color.Transparent
        Version.Name = "Version"
        ' 
        ' Copyright
        ' 
        resources.ApplyResources(Copyright, "Copyright")
        Copyright.BackColor = Color.Transparent
        Copyright.Name = "Copyright"
        ' 
        ' PB_Initialisation
        ' 
        MainLayoutPanel.SetColumnSpan(PB_Initialisation, 2)
        resources.ApplyResources(PB_Initialisation, "PB_Initialisation")
        PB_Initialisation.ForeColor = Color.Blue
        PB_Initialisation.Name = "PB_Initialisation"
        ' 
        ' InitLabel
        ' 
        resources.ApplyResources(InitLabel, "InitLabel")
        InitLabel.BackColor = Color.Transparent
        InitLabel.Name = "InitLabel"
        ' 
        ' ApplicationTitle
        ' 
        resources.ApplyResources(ApplicationTitle, "ApplicationTitle")
        ApplicationTitle.BackColor = Color.Transparent
        ApplicationTitle.Name = "ApplicationTitle"
        ' 
        ' PictureBox1
        ' 
        PictureBox1.BackColor = Color.Transparent
        resources.ApplyResources(PictureBox1, "PictureBox1")
        PictureBox1.Name = "PictureBox1"
        PictureBox1.TabStop = False
        ' 
        ' SplashScreen1
        ' 
        resources.ApplyResources(Me, "$this")
        AutoScaleMode = AutoScaleMode.Dpi
        ControlBox = False
        Controls.Add(MainLayoutPanel)
        FormBorderStyle = FormBorderStyle.FixedSingle
        MaximizeBox = False
        MinimizeBox = False
        Name = "SplashScreen1"
        ShowInTaskbar = False
        TopMost = True
        MainLayoutPanel.ResumeLayout(False)
        MainLayoutPanel.PerformLayout()
        DetailsLayoutPanel.ResumeLayout(False)
        DetailsLayoutPanel.PerformLayout()
        CType(PictureBox1, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)

    End Sub
    Friend WithEvents PB_Initialisation As ProgressBar
    Friend WithEvents InitLabel As Label
    Friend WithEvents PictureBox1 As PictureBox

End Class
