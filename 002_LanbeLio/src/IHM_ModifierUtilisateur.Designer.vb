<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IHM_ModifierUtilisateur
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
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(IHM_ModifierUtilisateur))
        B_Valider = New Button()
        CB_Profil = New ComboBox()
        TB_Prenom = New TextBox()
        TB_Nom = New TextBox()
        TB_Confirmation = New TextBox()
        TB_Password = New TextBox()
        TB_Username = New TextBox()
        Lbl_ChampsObligatoires = New Label()
        Lbl_Profil = New Label()
        Lbl_Prenom = New Label()
        Lbl_Nom = New Label()
        Lbl_Confirmation = New Label()
        Lbl_Password = New Label()
        Lbl_Username = New Label()
        B_Annuler = New Button()
        SuspendLayout()
        ' 
        ' B_Valider
        ' 
        resources.ApplyResources(B_Valider, "B_Valider")
        B_Valider.Name = "B_Valider"
        B_Valider.UseVisualStyleBackColor = True
        ' 
        ' CB_Profil
        ' 
        CB_Profil.BackColor = Color.White
        CB_Profil.DropDownStyle = ComboBoxStyle.DropDownList
        CB_Profil.FormattingEnabled = True
        resources.ApplyResources(CB_Profil, "CB_Profil")
        CB_Profil.Name = "CB_Profil"
        ' 
        ' TB_Prenom
        ' 
        TB_Prenom.BackColor = SystemColors.Window
        resources.ApplyResources(TB_Prenom, "TB_Prenom")
        TB_Prenom.Name = "TB_Prenom"
        ' 
        ' TB_Nom
        ' 
        TB_Nom.BackColor = SystemColors.Window
        resources.ApplyResources(TB_Nom, "TB_Nom")
        TB_Nom.Name = "TB_Nom"
        ' 
        ' TB_Confirmation
        ' 
        TB_Confirmation.BackColor = SystemColors.Window
        resources.ApplyResources(TB_Confirmation, "TB_Confirmation")
        TB_Confirmation.Name = "TB_Confirmation"
        ' 
        ' TB_Password
        ' 
        TB_Password.BackColor = SystemColors.Window
        resources.ApplyResources(TB_Password, "TB_Password")
        TB_Password.Name = "TB_Password"
        ' 
        ' TB_Username
        ' 
        TB_Username.BackColor = SystemColors.Window
        resources.ApplyResources(TB_Username, "TB_Username")
        TB_Username.Name = "TB_Username"
        ' 
        ' Lbl_ChampsObligatoires
        ' 
        resources.ApplyResources(Lbl_ChampsObligatoires, "Lbl_ChampsObligatoires")
        Lbl_ChampsObligatoires.Name = "Lbl_ChampsObligatoires"
        ' 
        ' Lbl_Profil
        ' 
        resources.ApplyResources(Lbl_Profil, "Lbl_Profil")
        Lbl_Profil.Name = "Lbl_Profil"
        ' 
        ' Lbl_Prenom
        ' 
        resources.ApplyResources(Lbl_Prenom, "Lbl_Prenom")
        Lbl_Prenom.Name = "Lbl_Prenom"
        ' 
        ' Lbl_Nom
        ' 
        resources.ApplyResources(Lbl_Nom, "Lbl_Nom")
        Lbl_Nom.Name = "Lbl_Nom"
        ' 
        ' Lbl_Confirmation
        ' 
        resources.ApplyResources(Lbl_Confirmation, "Lbl_Confirmation")
        Lbl_Confirmation.Name = "Lbl_Confirmation"
        ' 
        ' Lbl_Password
        ' 
        resources.ApplyResources(Lbl_Password, "Lbl_Password")
        Lbl_Password.Name = "Lbl_Password"
        ' 
        ' Lbl_Username
        ' 
        resources.ApplyResources(Lbl_Username, "Lbl_Username")
        Lbl_Username.Name = "Lbl_Username"
        ' 
        ' B_Annuler
        ' 
        resources.ApplyResources(B_Annuler, "B_Annuler")
        B_Annuler.Name = "B_Annuler"
        B_Annuler.UseVisualStyleBackColor = True
        ' 
        ' IHM_ModifierUtilisateur
        ' 
        resources.ApplyResources(Me, "$this")
        AutoScaleMode = AutoScaleMode.Font
        ControlBox = False
        Controls.Add(B_Annuler)
        Controls.Add(B_Valider)
        Controls.Add(CB_Profil)
        Controls.Add(TB_Prenom)
        Controls.Add(TB_Nom)
        Controls.Add(TB_Confirmation)
        Controls.Add(TB_Password)
        Controls.Add(TB_Username)
        Controls.Add(Lbl_ChampsObligatoires)
        Controls.Add(Lbl_Profil)
        Controls.Add(Lbl_Prenom)
        Controls.Add(Lbl_Nom)
        Controls.Add(Lbl_Confirmation)
        Controls.Add(Lbl_Password)
        Controls.Add(Lbl_Username)
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        MaximizeBox = False
        MinimizeBox = False
        Name = "IHM_ModifierUtilisateur"
        ShowIcon = False
        ShowInTaskbar = False
        TopMost = True
        ResumeLayout(False)
        PerformLayout()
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
    Friend WithEvents B_Annuler As Button
End Class
