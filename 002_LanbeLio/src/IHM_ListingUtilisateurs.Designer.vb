<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class IHM_ListingUtilisateurs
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(IHM_ListingUtilisateurs))
        B_AjouterUtilisateur = New Button()
        DGV_Utilisateurs = New DataGridView()
        Btn_modify = New Button()
        Btn_remove = New Button()
        Btn_OK = New Button()
        CType(DGV_Utilisateurs, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' B_AjouterUtilisateur
        ' 
        resources.ApplyResources(B_AjouterUtilisateur, "B_AjouterUtilisateur")
        B_AjouterUtilisateur.Name = "B_AjouterUtilisateur"
        B_AjouterUtilisateur.UseVisualStyleBackColor = True
        ' 
        ' DGV_Utilisateurs
        ' 
        DGV_Utilisateurs.AllowUserToAddRows = False
        DGV_Utilisateurs.AllowUserToDeleteRows = False
        DGV_Utilisateurs.BackgroundColor = SystemColors.Control
        DGV_Utilisateurs.BorderStyle = BorderStyle.None
        DGV_Utilisateurs.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        resources.ApplyResources(DGV_Utilisateurs, "DGV_Utilisateurs")
        DGV_Utilisateurs.MultiSelect = False
        DGV_Utilisateurs.Name = "DGV_Utilisateurs"
        DGV_Utilisateurs.ReadOnly = True
        DGV_Utilisateurs.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        ' 
        ' Btn_modify
        ' 
        resources.ApplyResources(Btn_modify, "Btn_modify")
        Btn_modify.Name = "Btn_modify"
        Btn_modify.UseVisualStyleBackColor = True
        ' 
        ' Btn_remove
        ' 
        resources.ApplyResources(Btn_remove, "Btn_remove")
        Btn_remove.Name = "Btn_remove"
        Btn_remove.UseVisualStyleBackColor = True
        ' 
        ' Btn_OK
        ' 
        resources.ApplyResources(Btn_OK, "Btn_OK")
        Btn_OK.Name = "Btn_OK"
        Btn_OK.UseVisualStyleBackColor = True
        ' 
        ' IHM_ListingUtilisateurs
        ' 
        AcceptButton = Btn_OK
        resources.ApplyResources(Me, "$this")
        AutoScaleMode = AutoScaleMode.Font
        Controls.Add(Btn_modify)
        Controls.Add(Btn_remove)
        Controls.Add(Btn_OK)
        Controls.Add(B_AjouterUtilisateur)
        Controls.Add(DGV_Utilisateurs)
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        MaximizeBox = False
        MinimizeBox = False
        Name = "IHM_ListingUtilisateurs"
        ShowIcon = False
        ShowInTaskbar = False
        TopMost = True
        CType(DGV_Utilisateurs, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
    End Sub

    Friend WithEvents B_AjouterUtilisateur As Button
    Friend WithEvents DGV_Utilisateurs As DataGridView
    Friend WithEvents Btn_modify As Button
    Friend WithEvents Btn_remove As Button
    Friend WithEvents Btn_OK As Button
End Class
