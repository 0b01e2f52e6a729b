<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class UserControlCalibrationManuelle
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(UserControlCalibrationManuelle))
        NomLaser = New Label()
        minTranslation = New Label()
        maxTranslation = New Label()
        maxTilt = New Label()
        minTilt = New Label()
        maxRotation = New Label()
        minRotation = New Label()
        ToolTip1 = New ToolTip(components)
        ReinitialisationCalibration = New Button()
        ButtonCalibrationUsine = New Button()
        PosActuelTranslation = New Button()
        PosActuelTilt = New Button()
        PosActuelRotation = New Button()
        ImageLaser = New PictureBox()
        UserControlAutoTestButtons1 = New UserControlAutoTestButtons()
        BTManualAdjust = New Button()
        CType(ImageLaser, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' NomLaser
        ' 
        resources.ApplyResources(NomLaser, "NomLaser")
        NomLaser.Name = "NomLaser"
        ' 
        ' minTranslation
        ' 
        resources.ApplyResources(minTranslation, "minTranslation")
        minTranslation.Name = "minTranslation"
        ' 
        ' maxTranslation
        ' 
        resources.ApplyResources(maxTranslation, "maxTranslation")
        maxTranslation.Name = "maxTranslation"
        ' 
        ' maxTilt
        ' 
        resources.ApplyResources(maxTilt, "maxTilt")
        maxTilt.Name = "maxTilt"
        ' 
        ' minTilt
        ' 
        resources.ApplyResources(minTilt, "minTilt")
        minTilt.Name = "minTilt"
        ' 
        ' maxRotation
        ' 
        resources.ApplyResources(maxRotation, "maxRotation")
        maxRotation.Name = "maxRotation"
        ' 
        ' minRotation
        ' 
        resources.ApplyResources(minRotation, "minRotation")
        minRotation.Name = "minRotation"
        ' 
        ' ReinitialisationCalibration
        ' 
        ReinitialisationCalibration.BackColor = Color.Transparent
        resources.ApplyResources(ReinitialisationCalibration, "ReinitialisationCalibration")
        ReinitialisationCalibration.Name = "ReinitialisationCalibration"
        ToolTip1.SetToolTip(ReinitialisationCalibration, resources.GetString("ReinitialisationCalibration.ToolTip"))
        ReinitialisationCalibration.UseVisualStyleBackColor = False
        ' 
        ' ButtonCalibrationUsine
        ' 
        ButtonCalibrationUsine.BackColor = Color.Transparent
        resources.ApplyResources(ButtonCalibrationUsine, "ButtonCalibrationUsine")
        ButtonCalibrationUsine.Name = "ButtonCalibrationUsine"
        ToolTip1.SetToolTip(ButtonCalibrationUsine, resources.GetString("ButtonCalibrationUsine.ToolTip"))
        ButtonCalibrationUsine.UseVisualStyleBackColor = False
        ' 
        ' PosActuelTranslation
        ' 
        resources.ApplyResources(PosActuelTranslation, "PosActuelTranslation")
        PosActuelTranslation.Name = "PosActuelTranslation"
        PosActuelTranslation.UseVisualStyleBackColor = True
        ' 
        ' PosActuelTilt
        ' 
        resources.ApplyResources(PosActuelTilt, "PosActuelTilt")
        PosActuelTilt.Name = "PosActuelTilt"
        PosActuelTilt.UseVisualStyleBackColor = True
        ' 
        ' PosActuelRotation
        ' 
        resources.ApplyResources(PosActuelRotation, "PosActuelRotation")
        PosActuelRotation.Name = "PosActuelRotation"
        PosActuelRotation.UseVisualStyleBackColor = True
        ' 
        ' ImageLaser
        ' 
        resources.ApplyResources(ImageLaser, "ImageLaser")
        ImageLaser.BackColor = Color.Transparent
        ImageLaser.Name = "ImageLaser"
        ImageLaser.TabStop = False
        ' 
        ' UserControlAutoTestButtons1
        ' 
        resources.ApplyResources(UserControlAutoTestButtons1, "UserControlAutoTestButtons1")
        UserControlAutoTestButtons1.Name = "UserControlAutoTestButtons1"
        ' 
        ' BTManualAdjust
        ' 
        BTManualAdjust.BackColor = Color.Transparent
        resources.ApplyResources(BTManualAdjust, "BTManualAdjust")
        BTManualAdjust.Name = "BTManualAdjust"
        ToolTip1.SetToolTip(BTManualAdjust, resources.GetString("BTManualAdjust.ToolTip"))
        BTManualAdjust.UseVisualStyleBackColor = False
        ' 
        ' UserControlCalibrationManuelle
        ' 
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        BackColor = SystemColors.Control
        Controls.Add(BTManualAdjust)
        Controls.Add(UserControlAutoTestButtons1)
        Controls.Add(PosActuelRotation)
        Controls.Add(PosActuelTilt)
        Controls.Add(PosActuelTranslation)
        Controls.Add(ReinitialisationCalibration)
        Controls.Add(ButtonCalibrationUsine)
        Controls.Add(ImageLaser)
        Controls.Add(maxRotation)
        Controls.Add(minRotation)
        Controls.Add(maxTilt)
        Controls.Add(minTilt)
        Controls.Add(maxTranslation)
        Controls.Add(minTranslation)
        Controls.Add(NomLaser)
        DoubleBuffered = True
        Name = "UserControlCalibrationManuelle"
        CType(ImageLaser, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Friend WithEvents NomLaser As Label
    Friend WithEvents minTranslation As Label
    Friend WithEvents maxTranslation As Label
    Friend WithEvents maxTilt As Label
    Friend WithEvents minTilt As Label
    Friend WithEvents maxRotation As Label
    Friend WithEvents minRotation As Label
    Friend WithEvents ImageLaser As PictureBox
    Friend WithEvents ButtonCalibrationUsine As Button
    Friend WithEvents ReinitialisationCalibration As Button
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents PosActuelTranslation As Button
    Friend WithEvents PosActuelTilt As Button
    Friend WithEvents PosActuelRotation As Button
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents UserControlAutoTestButtons1 As UserControlAutoTestButtons
    Friend WithEvents BTManualAdjust As Button
End Class
