<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IHM_AjouterUtilisateur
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(IHM_AjouterUtilisateur))
        Me.B_Valider = New System.Windows.Forms.Button()
        Me.CB_Profil = New System.Windows.Forms.ComboBox()
        Me.TB_Prenom = New System.Windows.Forms.TextBox()
        Me.TB_Nom = New System.Windows.Forms.TextBox()
        Me.TB_Confirmation = New System.Windows.Forms.TextBox()
        Me.TB_Password = New System.Windows.Forms.TextBox()
        Me.TB_Username = New System.Windows.Forms.TextBox()
        Me.Lbl_ChampsObligatoires = New System.Windows.Forms.Label()
        Me.Lbl_Profil = New System.Windows.Forms.Label()
        Me.Lbl_Prenom = New System.Windows.Forms.Label()
        Me.Lbl_Nom = New System.Windows.Forms.Label()
        Me.Lbl_Confirmation = New System.Windows.Forms.Label()
        Me.Lbl_Password = New System.Windows.Forms.Label()
        Me.Lbl_Username = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'B_Valider
        '
        resources.ApplyResources(Me.B_Valider, "B_Valider")
        Me.B_Valider.Name = "B_Valider"
        Me.B_Valider.UseVisualStyleBackColor = True
        '
        'CB_Profil
        '
        Me.CB_Profil.BackColor = System.Drawing.Color.White
        Me.CB_Profil.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB_Profil.FormattingEnabled = True
        resources.ApplyResources(Me.CB_Profil, "CB_Profil")
        Me.CB_Profil.Name = "CB_Profil"
        '
        'TB_Prenom
        '
        Me.TB_Prenom.BackColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Me.TB_Prenom, "TB_Prenom")
        Me.TB_Prenom.Name = "TB_Prenom"
        '
        'TB_Nom
        '
        Me.TB_Nom.BackColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Me.TB_Nom, "TB_Nom")
        Me.TB_Nom.Name = "TB_Nom"
        '
        'TB_Confirmation
        '
        Me.TB_Confirmation.BackColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Me.TB_Confirmation, "TB_Confirmation")
        Me.TB_Confirmation.Name = "TB_Confirmation"
        '
        'TB_Password
        '
        Me.TB_Password.BackColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Me.TB_Password, "TB_Password")
        Me.TB_Password.Name = "TB_Password"
        '
        'TB_Username
        '
        Me.TB_Username.BackColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Me.TB_Username, "TB_Username")
        Me.TB_Username.Name = "TB_Username"
        '
        'Lbl_ChampsObligatoires
        '
        resources.ApplyResources(Me.Lbl_ChampsObligatoires, "Lbl_ChampsObligatoires")
        Me.Lbl_ChampsObligatoires.Name = "Lbl_ChampsObligatoires"
        '
        'Lbl_Profil
        '
        resources.ApplyResources(Me.Lbl_Profil, "Lbl_Profil")
        Me.Lbl_Profil.Name = "Lbl_Profil"
        '
        'Lbl_Prenom
        '
        resources.ApplyResources(Me.Lbl_Prenom, "Lbl_Prenom")
        Me.Lbl_Prenom.Name = "Lbl_Prenom"
        '
        'Lbl_Nom
        '
        resources.ApplyResources(Me.Lbl_Nom, "Lbl_Nom")
        Me.Lbl_Nom.Name = "Lbl_Nom"
        '
        'Lbl_Confirmation
        '
        resources.ApplyResources(Me.Lbl_Confirmation, "Lbl_Confirmation")
        Me.Lbl_Confirmation.Name = "Lbl_Confirmation"
        '
        'Lbl_Password
        '
        resources.ApplyResources(Me.Lbl_Password, "Lbl_Password")
        Me.Lbl_Password.Name = "Lbl_Password"
        '
        'Lbl_Username
        '
        resources.ApplyResources(Me.Lbl_Username, "Lbl_Username")
        Me.Lbl_Username.Name = "Lbl_Username"
        '
        'IHM_AjouterUtilisateur
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.CB_Profil)
        Me.Controls.Add(Me.TB_Prenom)
        Me.Controls.Add(Me.TB_Nom)
        Me.Controls.Add(Me.TB_Confirmation)
        Me.Controls.Add(Me.TB_Password)
        Me.Controls.Add(Me.TB_Username)
        Me.Controls.Add(Me.Lbl_ChampsObligatoires)
        Me.Controls.Add(Me.Lbl_Profil)
        Me.Controls.Add(Me.Lbl_Prenom)
        Me.Controls.Add(Me.Lbl_Nom)
        Me.Controls.Add(Me.Lbl_Confirmation)
        Me.Controls.Add(Me.Lbl_Password)
        Me.Controls.Add(Me.Lbl_Username)
        Me.Controls.Add(Me.B_Valider)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "IHM_AjouterUtilisateur"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents B_Valider As Button
    Friend WithEvents CB_Profil As ComboBox
    Friend WithEvents TB_Prenom As TextBox
    Friend WithEvents TB_Nom As TextBox
    Friend WithEvents TB_Confirmation As TextBox
    Friend WithEvents TB_Password As TextBox
    Friend WithEvents TB_Username As TextBox
    Friend WithEvents Lbl_ChampsObligatoires As Label
    Friend WithEvents Lbl_Profil As Label
    Friend WithEvents Lbl_Prenom As Label
    Friend WithEvents Lbl_Nom As Label
    Friend WithEvents Lbl_Confirmation As Label
    Friend WithEvents Lbl_Password As Label
    Friend WithEvents Lbl_Username As Label
End Class
