' Main application window. After login it scales fonts and icons to the screen DPI, shows a
' centred logo home screen, and builds a side menu with a System entry plus one entry per laser
' head, whose status icons follow HitSystem events and a surveillance timer. Each menu action
' clears PanelBase and shows one user control, kept in UserContainer, while the menus are
' disabled. The control's CloseUserControl event reaches CloseUc, which re-enables the menus and
' rebuilds the home screen. Colour, calibration and reinit items carry either one head or the
' whole head collection in their Tag, and the handlers branch on that. Closing the window shuts
' HitSystem down after an optional confirmation, unless a session close returned to the login
' form.
Imports System.IO.Compression
Imports WelviMex
Imports WelviMex.BObjects
Imports WelviMex.Hardware
Imports WelviMex.Hardware.Impl
Imports WelviMex.Services
Imports ZalvariaUtil
Imports log4net
Imports System.Reflection
Imports System.IO

Public Class Form01_appli

    ''' <summary>
    ''' Reference width at 96 DPI for the home logo. InitialiseAccueilImage scales it and makes the
    ''' logo panel a third of the result.
    ''' </summary>
    Private Const WidthMax As Integer = 800
    Private Const HeightMax As Integer = 500

    Private controleQualite As IControleQualiteService = ServiceFactory.Instance.CreateControleQualiteService()
    ''' <summary>
    ''' Backing field for UserContainer. PanelBase_Resize and CloseUc read it directly, so it must
    ''' hold the control currently inside PanelBase, or Nothing on the home screen.
    ''' </summary>
    Private userControlContainer As UserControl

    ' Variables de l'image du menu a l'ouverture de l'application
    Private panelImageAccueil As Panel
    Private labelVersion As Label
    ''' <summary>
    ''' Snapshot of the TetesMap values taken once at load. It sets the number of side-menu rows and
    ''' their order, and later changes to TetesMap do not reach it.
    ''' </summary>
    Private listeTete As List(Of ILaserHead)
    ''' <summary>
    ''' Replaced in Load by a DPI-scaled font before InitializeMenus runs. Both format helpers read
    ''' this field, so menus built earlier would keep the unscaled 12 pt size.
    ''' </summary>
    Private menuFont As Font = New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))

    'controle doublage Deplacement
    Private deplacementPos As UserControlAutoDeplacementPosition

    Private ReadOnly log As ILog = LogManager.GetLogger("Form01_appli")

    ''' <summary>
    ''' Defaults to False and is set True only in Load. CloseSessionToolStripMenuItem_Click clears
    ''' it again so FormClosing skips the shutdown path.
    ''' </summary>
    Private ShutdownOnClose As Boolean

#Region "New Form Stuff"

    Public Sub New()
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Public so other code can pause the monitoring timer. Here it brackets each tick and each
    ''' colour change, so MonitorAll does not run while a head command is in progress.
    ''' </summary>
    Public Sub SurveillanceStop()
        Me.Timer_Surveillance.Stop()
    End Sub

    Public Sub SurveillanceStart()
        Me.Timer_Surveillance.Start()
    End Sub

    ''' <summary>
    ''' Stays 1.0 until CalculateDpiScale runs in Load, so ScaleValue returns its input unchanged
    ''' before then.
    ''' </summary>
    Private currentDpiScale As Single = 1.0F
    Private baseDpi As Single = 96.0F

    ' Calcule l'échelle DPI actuelle par rapport à une référence de 96 DPI
    Private Sub CalculateDpiScale()
        ' Utilise la résolution horizontale (DpiX) de la surface
        currentDpiScale = Me.CreateGraphics().DpiX / baseDpi
    End Sub

    ' Convertit une valeur basée sur 96 DPI vers la taille actuelle du DPI
    Private Function ScaleValue(value As Integer) As Integer
        ' CInt rounds to the nearest integer, with halves going to the even value. Example: 30 at
        ' scale 1.25 is 37.5, which becomes 38.
        Return CInt(value * currentDpiScale)
    End Function

    ' Convertit une valeur de type Single vers la taille actuelle du DPI
    Private Function ScaleValueF(value As Single) As Single
        ' No rounding is applied, so font sizes keep fractional points. Example: 12 at scale 1.25
        ' gives 15.
        Return value * currentDpiScale
    End Function

    ' Crée une nouvelle font à la taille actuelle du DPI
    Private Function CreateScaledFont(fontFamily As String, baseSize As Single, style As FontStyle) As Font
        Return New Font(fontFamily, ScaleValueF(baseSize), style, GraphicsUnit.Point)
    End Function

    ' Fonction de qualité supérieure pour redimensionner des images
    Private Function ResizeImageHighQuality(source As Image, targetSize As Size) As Bitmap
        ' Copying the source resolution keeps the DPI metadata of the new bitmap equal to the
        ' original's.
        Dim resizedImage As New Bitmap(targetSize.Width, targetSize.Height)
        resizedImage.SetResolution(source.HorizontalResolution, source.VerticalResolution)

        Using g As Graphics = Graphics.FromImage(resizedImage)
            ' Paramètres de haute qualité pour le redimensionnement
            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

            ' Utiliser la méthode DrawImage avec un rectangle cible
            g.DrawImage(source, New Rectangle(0, 0, targetSize.Width, targetSize.Height))
        End Using

        Return resizedImage
    End Function

    ' Redimensionne uniquement les icônes d'un ToolStrip
    Private Sub ApplyHighQualityIconScaling(strip As ToolStrip, targetSize As Size)
        ' Only the strip's own items and their drop-down trees are visited. Each visit resamples
        ' whatever image the item holds at that moment.
        For Each item As ToolStripItem In strip.Items
            ' Redimensionner l'icône si elle existe
            If item.Image IsNot Nothing Then
                item.Image = ResizeImageHighQuality(item.Image, targetSize)
                ' S'assurer que l'image n'est plus mise à l'échelle automatiquement
                item.ImageScaling = ToolStripItemImageScaling.None
            End If

            ' Auto-size pour permettre l'agrandissement du menu
            item.AutoSize = True

            ' Traiter récursivement les éléments enfants
            If TypeOf item Is ToolStripMenuItem Then
                ' Recursion depth follows the nesting of the menus. Every ToolStripMenuItem is
                ' descended, including those without children.
                ApplyHighQualityIconScalingToDropDown(DirectCast(item, ToolStripMenuItem), targetSize)
            End If
        Next
    End Sub

    ' Traitement récursif des sous-menus
    Private Sub ApplyHighQualityIconScalingToDropDown(menuItem As ToolStripMenuItem, targetSize As Size)
        For Each subItem As ToolStripItem In menuItem.DropDownItems
            ' Redimensionner l'icône si elle existe
            If subItem.Image IsNot Nothing Then
                subItem.Image = ResizeImageHighQuality(subItem.Image, targetSize)
                subItem.ImageScaling = ToolStripItemImageScaling.None
            End If

            ' Traiter récursivement les sous-menus imbriqués
            If TypeOf subItem Is ToolStripMenuItem Then
                ApplyHighQualityIconScalingToDropDown(DirectCast(subItem, ToolStripMenuItem), targetSize)
            End If
        Next
    End Sub

#End Region

#Region "Main Form Stuff"

    ''' <summary>
    ''' Order matters here. The DPI scale must exist before the font and button sizes are computed.
    ''' listeTete must be filled before InitializeMenus, which sizes its layout and builds one row
    ''' per head. The timer starts last, after the menus it updates exist.
    ''' </summary>
    Private Sub Form01_appli_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Calcule l'échelle DPI actuelle
        CalculateDpiScale()

        ' Adapte la taille de la police du menu
        menuFont = CreateScaledFont("Arial", 12, FontStyle.Bold)

        ' Taille cible pour les boutons (basée sur 30x30 à 96 DPI)
        Dim targetButtonSize As New Size(ScaleValue(30), ScaleValue(30))

        ' Appliquer une mise à l'échelle de haute qualité au Toolstrip
        ApplyHighQualityIconScaling(Me.Fichier, targetButtonSize)
        ' Fichier and MenuB_quitter are the two tool strips whose icons get resampled to 30x30 at
        ' 96 DPI, for example 38x38 at scale 1.25.
        ApplyHighQualityIconScaling(Me.MenuB_quitter, targetButtonSize)


        ShutdownOnClose = True
        Me.WindowState = FormWindowState.Maximized

        InitialiseAccueilImage()

        Me.Text = String.Format(My.Resources.Messages.WinTitleMain, GlobalConfiguration.Instance.HitVersion)

        ' Init message d'accueil
        listeTete = Me.getTeteList

        InitializeMenus()

        ' Init Icon Etat tete
        For Each itemMenu As ILaserHead In HitSystem.Instance.TetesMap.Values
            AffichageLogoEtat(itemMenu)
        Next
        ' No user control is shown yet, so PanelBase_Resize only re-centres the home logo.
        UserContainer = Nothing
        Timer_Surveillance.Enabled = True
        Timer_Surveillance.Start()

    End Sub

    ''' <summary>
    ''' Registered with HitSystem in InitializeMenus and removed when the session closes. The sender
    ''' is the head whose status changed. DoEvents lets the menu repaint before control returns to
    ''' the caller.
    ''' </summary>
    Public Sub SystemeStatutTeteChangeEventHandler(sender As Object)
        AffichageLogoEtat(CType(sender, ILaserHead))
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Finds the side-menu item whose Tag is this head and sets an icon from its status. The System
    ''' item has a Nothing Tag and is never matched. The global warning picture is then recomputed
    ''' over all heads.
    ''' </summary>
    Friend Sub AffichageLogoEtat(laserHead As ILaserHead)
        Dim State As StatutTeteEnum = laserHead.StatutTete

        For Each Smi As ToolStripMenuItem In MenuEtatTete.Items
            If Smi.Tag IsNot Nothing AndAlso Smi.Tag.Equals(laserHead) Then
                If State = StatutTeteEnum.Online Then
                    ' LaserActif is masked with 6 before the comparison. A masked value that
                    ' matches no Case leaves the current image unchanged.
                    Select Case laserHead.LaserActif And 6
                        Case CouleurLaser.ETEINT
                            Smi.Image = My.Resources.AcceptBlack
                        Case CouleurLaser.ROUGE
                            Smi.Image = My.Resources.AcceptRed
                        Case CouleurLaser.VERT
                            Smi.Image = My.Resources.accepter_icone_3895_32
                        Case 6
                            Smi.Image = My.Resources.AcceptRedGreen
                    End Select

                ElseIf State = StatutTeteEnum.InError Then
                    Smi.Image = My.Resources.fermer_croix_supprimer

                ElseIf laserHead.StatutTete = StatutTeteEnum.Offline Then
                    Smi.Image = My.Resources.Important1

                ElseIf State = StatutTeteEnum.Recovering Then
                    Smi.Image = My.Resources.icone_sablier

                Else
                    Smi.Image = My.Resources.help
                End If
                ' Only the first item tagged with this head is updated.
                Exit For
            End If
        Next
        MenuEtatTete.Refresh()

        ' Checks every head, not just the one passed in. Example: with three heads, one of them
        ' Offline, the warning stays visible even after another head comes back Online.
        Dim needWarningIcon = False
        For Each lh In HitSystem.Instance.TetesMap.Values.ToList
            If lh.StatutTete <> StatutTeteEnum.Online Then
                needWarningIcon = True
            End If
        Next
        Pict_Warning.Visible = needWarningIcon
    End Sub

    ''' <summary>
    ''' The timer is stopped while MonitorAll runs, so a slow monitoring pass cannot overlap the
    ''' next tick. It restarts the interval afterwards.
    ''' </summary>
    Private Sub Timer_Surveillance_Tick(sender As Object, e As EventArgs) Handles Timer_Surveillance.Tick
        SurveillanceStop()
        HitSystem.Instance.MonitorAll()
        SurveillanceStart()
    End Sub

    ''' <summary>
    ''' Attached through DropDownItems.Add in InitializeMenus and createMenuTete. The Tag is one
    ''' head, or the TetesMap.Values collection on the System item, and the calibration screen picks
    ''' its heads from that.
    ''' </summary>
    Private Sub CalibrationSemiAutomatiqueToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Dim Item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        AfficheEcranCalibrationAutomatique(Item.Tag)
    End Sub

    Private Sub EtalonnageAutomatiqueToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Dim item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        ' These items are only created under a head entry, so the Tag is always a single head.
        AfficheEcranEtalonnageAuto(CType(item.Tag, ILaserHead))
    End Sub

    Private Sub EtalonnageManuelToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Dim item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        AfficheEcranEtalonnageManuel(CType(item.Tag, ILaserHead))
    End Sub

    ''' <summary>
    ''' The item's text is a key of CouleurLaser.ColorValues, because addColorItems used kvp.Key as
    ''' the text, so the lookup returns that colour's byte. A head Tag changes only that head. A
    ''' collection Tag sets LaserUser on every online head and then calls GoToCalibration. Errors
    ''' are logged and shown, and the Finally block always resumes monitoring and resets the cursor.
    ''' </summary>
    Public Sub ColorSubMenu_Click(sender As Object, e As EventArgs)
        Dim menuStripItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)

        SurveillanceStop()
        Cursor = Cursors.WaitCursor
        Try
            '' get color byte
            Dim couleur As Byte = CouleurLaser.ColorValues(menuStripItem.Text)

            If TypeOf menuStripItem.Tag Is ILaserHead Then
                CType(menuStripItem.Tag, ILaserHead).ChangementCouleur(couleur)
            Else
                ' parcoureur tete et changer couleurUser
                For Each itemMenu As ILaserHead In HitSystem.Instance.TetesOnline
                    itemMenu.LaserUser = couleur
                Next
                HitSystem.Instance.GoToCalibration()
            End If

            ' Repaints any open screen so it reflects the new colour.
            If UserContainer IsNot Nothing Then
                UserContainer.Refresh()
            End If
        Catch ex As Exception
            log.ErrorFormat("ColorSubMenu_Click: {0}", ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        Finally
            SurveillanceStart()
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub UtilisateursToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UtilisateursToolStripMenuItem.Click
        ' Uses the default form instance, shown modally.
        IHM_ListingUtilisateurs.ShowDialog()
    End Sub

    Private Sub EquipementTestToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EquipementTestToolStripMenuItem.Click
        ' Passing Nothing makes the auto-test screen use every online head.
        AfficheEcranAutoTest(Nothing)
    End Sub

    Private Sub PositionTestToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles PositionTestToolStripMenuItem1.Click
        AfficheEcranPositionTest()
    End Sub

    Private Sub PhantomConfigurationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PhantomConfigurationToolStripMenuItem.Click
        IHM_ConfiguratonFantome.ShowDialog()
    End Sub

    Private Sub HeadsPositionningToolStripMenuItem_Click_1(sender As Object, e As EventArgs)
        AfficheEcranDeplacementPosition()
    End Sub

    ''' <summary>
    ''' A head Tag reinitialises only that head. A collection Tag, from the System item, restarts
    ''' the whole system through HitSystem.Start. Failures only show a message, and the head message
    ''' includes its TypeTete.
    ''' </summary>
    Private Sub ReinitItem_Click(sender As Object, e As EventArgs)
        Dim menuStripItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)

        If TypeOf menuStripItem.Tag Is ILaserHead Then
            Dim tete As ILaserHead = CType(menuStripItem.Tag, ILaserHead)
            Try
                HitSystem.Instance.ReInitialisationTete(Nothing, tete, False)
            Catch erreur As Exception
                MsgBox(String.Format(My.Resources.Messages.Alert_ErrorReInitTete, tete.TypeTete), MsgBoxStyle.Critical, Nothing)
            End Try
        Else
            ' Reinit general de toutes les tetes
            Try
                HitSystem.Instance.Start(Nothing, False, False)
            Catch erreur As Exception
                MsgBox(My.Resources.Messages.Alert_ErrorReInitToutesTetes, MsgBoxStyle.Critical, Nothing)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The Tag is a single head or the head collection, and AfficheEcranCalibrationManuelle uses
    ''' all heads in the collection case.
    ''' </summary>
    Private Sub CalibrationManueleToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Dim Item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        AfficheEcranCalibrationManuelle(Item.Tag)
    End Sub

    Private Sub CloseSessionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CloseSessionToolStripMenuItem.Click
        ' With this False, FormClosing returns at once, so there is no confirmation and no
        ' HitSystem.Shutdown. The login form is shown before this form closes, and the next login's
        ' window registers its own status handler.
        ShutdownOnClose = False
        HitSystem.Instance.RemoveHeadStatusChangeHandler(AddressOf SystemeStatutTeteChangeEventHandler)
        LoginForm1.Show()

        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Application.Exit raises FormClosing on open forms, so the confirmation and
    ''' HitSystem.Shutdown below still run.
    ''' </summary>
    Private Sub M_quitter_Click(sender As Object, e As EventArgs) Handles M_quitter.Click
        Application.Exit()
    End Sub

    Private Sub Form01_appli_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not Me.ShutdownOnClose Then
            Return
        End If

        ' Closing proceeds without a prompt unless ConfirmExit is set in the configuration.
        Dim shutdown As Boolean = True
        If GlobalConfiguration.Instance.ConfirmExit Then
            shutdown = (MessageBox.Show(My.Resources.Messages.Alert_Voulezvousvraimentquitterlapplication, My.Resources.Messages.Alert_Quitter, MessageBoxButtons.YesNo) = DialogResult.Yes)
        End If

        If shutdown Then
            Try
                ' If Shutdown throws, the error is logged and shown, but e.Cancel stays False, so
                ' the window still closes.
                HitSystem.Instance.Shutdown()
            Catch ex As Exception
                log.ErrorFormat("M_quitter_Click: {0}", ex.Message)
                MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
            End Try
        Else
            ' Answering No keeps the window open and leaves the system running.
            e.Cancel = True
        End If
    End Sub

#End Region

#Region "Affichages UserControls"

    ''' <summary>
    ''' Same sequence as the other screens: clear PanelBase, which removes the home logo, then build
    ''' the container and route CloseUserControl to CloseUc. After that, disable the menus, store
    ''' the control in UserContainer, add it, and size it through PanelBase_Resize. A non-head Tag
    ''' means every head in TetesMap.
    ''' </summary>
    Private Sub AfficheEcranCalibrationManuelle(itemTag As Object)
        PanelBase.Controls.Clear()

        Dim listeTetes As IList(Of ILaserHead)

        If Not (TypeOf (itemTag) Is ILaserHead) Then
            listeTetes = HitSystem.Instance.TetesMap.Values.ToList()
        Else
            listeTetes = New List(Of ILaserHead)
            listeTetes.Add(itemTag)
        End If

        Dim uc As New UserControlCalibrationManuelleContainer(listeTetes)
        AddHandler uc.CloseUserControl, AddressOf CloseUc
        DesactiveMenu(False)

        UserContainer = uc
        PanelBase.Controls.Add(UserContainer)
        PanelBase_Resize(Me, Nothing)
        PanelBase.Visible = True

    End Sub

    Private Sub AfficheEcranCalibrationAutomatique(itemTag As Object)

        Dim listeTetes As IList(Of ILaserHead)

        If Not (TypeOf (itemTag) Is ILaserHead) Then
            ' In the collection case, only the heads HitSystem reports as auto-calibrable are
            ' passed in, not all heads.
            listeTetes = HitSystem.Instance.TetesCalibrableAuto
        Else
            listeTetes = New List(Of ILaserHead)
            listeTetes.Add(itemTag)
        End If

        Dim uc As New UserControlCalibrationAutomatiqueContainer(listeTetes)
        AddHandler uc.CloseUserControl, AddressOf CloseUc


        '' affichage du container
        PanelBase.Controls.Clear()
        DesactiveMenu(False)
        UserContainer = uc
        PanelBase.Controls.Add(UserContainer)
        PanelBase_Resize(Me, Nothing)
        PanelBase.Visible = True

    End Sub

    ''' <summary>
    ''' Wired directly from the menu and always given all online heads.
    ''' </summary>
    Private Sub AfficheEcranInstallationTetes(sender As Object, e As EventArgs) Handles InstallationToolStripMenuItem.Click
        PanelBase.Controls.Clear()
        DesactiveMenu(False)

        Dim uc As New UserControlInstallationContainer(HitSystem.Instance.TetesOnline)
        AddHandler uc.CloseUserControl, AddressOf CloseUc

        UserContainer = uc
        PanelBase.Controls.Add(UserContainer)
        PanelBase_Resize(Me, Nothing)
        PanelBase.Visible = True
        Me.Refresh()
    End Sub

    Private Sub AfficheEcranMonitoringTetes(sender As Object, e As EventArgs) Handles MonitoringToolStripMenuItem.Click
        PanelBase.Controls.Clear()

        Dim uc As New UserControlMonitoringContainer(HitSystem.Instance.TetesOnline)
        AddHandler uc.CloseUserControl, AddressOf CloseUc
        DesactiveMenu(False)

        UserContainer = uc
        PanelBase.Controls.Add(UserContainer)
        PanelBase_Resize(Me, Nothing)
        PanelBase.Visible = True
        Me.Refresh()

    End Sub


    ''' <summary>
    ''' Public entry point used after a session is imported. ActiverMenu applies its first argument
    ''' to every menu, so this call disables them all, just as the other screens do.
    ''' </summary>
    Public Sub AfficheEcranDeroulementSeance(seance As RtPlan)
        ' affichage du container
        PanelBase.Controls.Clear()
        Dim uc As New UserControlDeroulementSeance(seance)
        AddHandler uc.CloseUserControl, AddressOf CloseUc
        ActiverMenu(False, True, True)
        UserContainer = uc
        PanelBase.Controls.Add(UserContainer)
        PanelBase_Resize(Me, Nothing)
        PanelBase.Visible = True
        Me.Refresh()
    End Sub


    ''' <summary>
    ''' Same screen sequence. The auto-test control also receives a reference to PanelBase through
    ''' its Panel property.
    ''' </summary>
    Private Sub AfficheEcranAutoTest(itemTag As Object)
        PanelBase.Controls.Clear()
        Dim listeTetes As IList(Of ILaserHead)

        If Not (TypeOf (itemTag) Is ILaserHead) Then
            listeTetes = HitSystem.Instance.TetesOnline
        Else
            listeTetes = New List(Of ILaserHead)
            listeTetes.Add(itemTag)
        End If

        Dim uc As New UserControlAutoTestContainer(listeTetes)
        AddHandler uc.CloseUserControl, AddressOf CloseUc
        DesactiveMenu(False)
        uc.Panel = Me.PanelBase

        UserContainer = uc
        PanelBase.Controls.Add(UserContainer)
        PanelBase_Resize(Me, Nothing)
        PanelBase.Visible = True
        Me.Refresh()

    End Sub

    ''' <summary>
    ''' The position test takes no head list. PanelBase is made visible before the control is added,
    ''' which differs from the other screens only in order.
    ''' </summary>
    Private Sub AfficheEcranPositionTest()
        PanelBase.Controls.Clear()

        PanelBase.Visible = True

        Dim uc As New UserControlTestPositionsContainer()
        AddHandler uc.CloseUserControl, AddressOf CloseUc

        DesactiveMenu(False)

        UserContainer = uc
        PanelBase.Controls.Add(UserContainer)
        PanelBase_Resize(Me, Nothing)
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' The head is set on the default form instance before ShowDialog. That instance keeps the
    ''' value between calls.
    ''' </summary>
    Private Sub AfficheEcranEtalonnageAuto(laserHead As ILaserHead)
        IHM_AjouterEtalonnage.LaserHeadAssocie = laserHead
        IHM_AjouterEtalonnage.ShowDialog()
    End Sub

    Private Sub AfficheEcranEtalonnageManuel(laserHead As ILaserHead)
        IHM_EtalonnageManuel.LaserHeadAssocie = laserHead
        IHM_EtalonnageManuel.ShowDialog()
    End Sub

    ''' <summary>
    ''' Used by the Manu menu. It disables the menus through ActiverMenu(False, ...) like the other
    ''' screens.
    ''' </summary>
    Private Sub AfficheEcranDeplacementPosition()
        PanelBase.Controls.Clear()

        PanelBase.Visible = True

        Dim uc As New UserControlAutoDeplacementPosition
        AddHandler uc.CloseUserControl, AddressOf CloseUc

        ActiverMenu(False, False, True)

        UserContainer = uc
        PanelBase.Controls.Add(UserContainer)
        PanelBase_Resize(Me, Nothing)
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Clears PanelBase and builds a new logo panel and version label, then stores both references
    ''' for PanelBase_Resize. The panel is a third of the DPI-scaled WidthMax wide, and its height
    ''' follows the logo's aspect ratio.
    ''' </summary>
    Private Sub InitialiseAccueilImage()
        PanelBase.Controls.Clear()

        Dim logo As Image = My.Resources.logo

        If logo IsNot Nothing Then
            Dim pa As Panel = New Panel()
            panelImageAccueil = pa

            pa.AutoSize = False
            pa.BorderStyle = BorderStyle.None
            pa.BackgroundImage = logo
            pa.BackgroundImageLayout = ImageLayout.Zoom
            Dim scaledWidth As Integer = ScaleValue(WidthMax)
            ' Integer division plus one. At 96 DPI: 800 \ 3 + 1 = 267.
            pa.Width = scaledWidth \ 3 + 1 ' + 1 image plus petite d'un pixeleventuellement
            ' Example: a 400x200 logo at width 267 gives 267 * 200 \ 400 = 133, plus 1, which is
            ' 134.
            pa.Height = (pa.Width * logo.Height \ logo.Width) + 1


            ' Centres the panel in PanelBase's current size. PanelBase_Resize repeats this
            ' calculation whenever the panel size changes.
            Dim left As Integer = (PanelBase.Width \ 2) - (pa.Width \ 2)
            Dim top As Integer = (PanelBase.Height \ 2) - (pa.Height \ 2)

            pa.Location = New Point(left, top)

            ' Label pour la versio
            Dim ver As Label = New Label()
            ver.TextAlign = ContentAlignment.TopCenter
            ' Three lines joined with vbNewLine, ending with the version from
            ' Tools.GetApplicationVersionStr. TopCenter centres each line within the label.
            ver.Text = $"12 avenue de l'Exemple{vbNewLine}00000 Exempleville{vbNewLine}Version : {Tools.GetApplicationVersionStr()}"
            ver.AutoSize = True
            ' Places the label's centre under the logo's centre, using the measured text width,
            ' and puts it 10 pixels (at 96 DPI) below the logo.
            ver.Location = New Point(left + (pa.Width \ 2) - TextRenderer.MeasureText(ver.Text, ver.Font).Width \ 2, top + pa.Height + ScaleValue(10))

            labelVersion = ver
            PanelBase.Controls.Add(pa)
            PanelBase.Controls.Add(ver)
            PanelBase.Visible = True
        End If
    End Sub

#End Region

#Region "Menu Stuff"

    ''' <summary>
    ''' Gives every side item a fixed size so the column lines up. The width is the shared text
    ''' width plus 40 scaled pixels for the icon. The height is 24 scaled pixels plus the text
    ''' height, capped at 30 scaled pixels. Example at 96 DPI with maxw 120 and text 19 px tall: 160
    ''' x 43. The Tag, a head or Nothing for System, is what AffichageLogoEtat and the handlers
    ''' match on.
    ''' </summary>
    Private Sub formatSideMenuItem(ByRef smi As ToolStripMenuItem, maxw As Integer, laserHead As ILaserHead)
        With smi
            .TextImageRelation = TextImageRelation.TextBeforeImage
            .Font = menuFont
            .BackColor = Color.Transparent
            .AutoSize = False
            .ImageScaling = ToolStripItemImageScaling.None
            .Alignment = ToolStripItemAlignment.Right
            .ImageAlign = ContentAlignment.MiddleRight

            .TextAlign = ContentAlignment.MiddleRight
            .DropDownDirection = ToolStripDropDownDirection.Left

            ' Adapte la largeur et padding à l'échelle actuelle
            .Width = ScaleValue(40) + maxw
            .Height = ScaleValue(24) + Math.Min(ScaleValue(30), TextRenderer.MeasureText(smi.Text, menuFont).Height)
            .Padding = New Padding(0, ScaleValue(12), 0, ScaleValue(12))
            .Margin = New Padding(0, 1, 0, 0)
            .Tag = laserHead

        End With
    End Sub


    ''' <summary>
    ''' The Tag may be a single head or the head collection, and the click handlers branch on its
    ''' type. An image is set only when one is passed, so a Nothing argument keeps any existing
    ''' image.
    ''' </summary>
    Private Sub formatSideDropDownItem(ByRef smi As ToolStripMenuItem, tete As Object, Optional img As Image = Nothing)
        With smi
            If Not IsNothing(img) Then
                .Image = img
            End If

            .Font = menuFont
            .BackColor = Color.Transparent
            .AutoSize = True
            .ImageScaling = ToolStripItemImageScaling.None
            .Alignment = ToolStripItemAlignment.Right
            .ImageAlign = ContentAlignment.MiddleRight
            .TextAlign = ContentAlignment.MiddleRight

            .Padding = New Padding(0, ScaleValue(5), 0, ScaleValue(5))
            .Margin = New Padding(0, 0, 0, 1)
            .Tag = tete
            .DropDownDirection = ToolStripDropDownDirection.Left
        End With
    End Sub


    ''' <summary>
    ''' The layout has one column and one row per head plus one for System. Menus are then hidden by
    ''' hardware (no X/Y/Z heads, no TPS source) and by user level. After that the System entry and
    ''' one entry per head are built, and the status handler is registered.
    ''' </summary>
    Private Sub InitializeMenus()
        Dim layout As TableLayoutSettings = CType((Me.MenuEtatTete.LayoutSettings), TableLayoutSettings)
        layout.ColumnCount = 1
        layout.RowCount = Me.listeTete.Count + 1

        ' With no X, Y or Z heads at all, the movement, import, position test, movement report and
        ' static phantom items are hidden.
        If HitSystem.Instance.TetesX.Count = 0 And HitSystem.Instance.TetesY.Count = 0 And HitSystem.Instance.TetesZ.Count = 0 Then
            ManuToolStripMenuItem.Visible = False
            Me.ImportToolStripMenuItem.Visible = False
            Me.PositionTestToolStripMenuItem1.Visible = False
            Me.MvtReportsToolStripMenuItem.Visible = False
            Me.StaticPhantomToolStripMenuItem.Visible = False
        End If

        If HitSystem.Instance.TpsSources.Count = 0 Then
            ImportToolStripMenuItem.Visible = False
        End If

        ' Disabled according to User level 
        If SystemUser.CurrentUserLevel < 1 Then
            Me.UtilisateursToolStripMenuItem.Visible = False
            If GlobalConfiguration.Instance.AllowStaticPhantomForClinical Then
                Me.PositionTestToolStripMenuItem1.Visible = False
                Me.CalibrationReportsToolStripMenuItem.Visible = False
                Me.MvtReportsToolStripMenuItem.Visible = False
            Else
                Me.QAToolStripMenuItem.Visible = False
            End If
        End If
        If SystemUser.CurrentUserLevel < 2 Then
            Me.MaterielToolStripMenuItem.Visible = False
        End If

        ' With no head configured the widest head label counts as 0, so the System label sets the width.
        Dim maxl = Me.listeTete.Select(Function(p) TextRenderer.MeasureText(p.TypeTete, menuFont).Width).DefaultIfEmpty().Max()

        ' One width is shared by every side item: the larger of the widest head label and the
        ' System label.
        Dim largeur As Integer = Math.Max(maxl, TextRenderer.MeasureText(My.Resources.MenuItems.MenuItem_System, menuFont).Width)
        Dim systemMenuItem As New ToolStripMenuItem(My.Resources.MenuItems.MenuItem_System)
        systemMenuItem.Image = My.Resources.fleches_interagir_recharger_mise_a_jour_icone_5225_32
        formatSideMenuItem(systemMenuItem, largeur, Nothing)

        '' couleurs
        addColorItems(systemMenuItem, HitSystem.Instance.TetesMap.Values)

        Dim subMenuItem As ToolStripMenuItem
        ' Calibration items need level 1 or more. Reinitialisation, below, needs level 2 or more.
        If SystemUser.CurrentUserLevel > 0 Then
            subMenuItem = systemMenuItem.DropDownItems.Add(My.Resources.MenuItems.MenuItem_ManuCalib, Nothing, AddressOf CalibrationManueleToolStripMenuItem_Click)
            ' The Tag is the TetesMap.Values collection, so the handlers treat this as "all heads"
            ' rather than one.
            formatSideDropDownItem(subMenuItem, HitSystem.Instance.TetesMap.Values, My.Resources.Icon_enginering)
            ' Smart calibration appears on the System entry only when at least one head is
            ' auto-calibrable.
            If HitSystem.Instance.TetesCalibrableAuto.Count > 0 Then
                subMenuItem = systemMenuItem.DropDownItems.Add(My.Resources.MenuItems.MenuItem_SmartCalib, Nothing, AddressOf CalibrationSemiAutomatiqueToolStripMenuItem_Click)
                formatSideDropDownItem(subMenuItem, HitSystem.Instance.TetesMap.Values, My.Resources.Icon_calibrationr)
            End If
        End If

        If SystemUser.CurrentUserLevel > 1 Then
            subMenuItem = systemMenuItem.DropDownItems.Add(My.Resources.MenuItems.MenuItem_ReInitTete, Nothing, AddressOf ReinitItem_Click)
            formatSideDropDownItem(subMenuItem, HitSystem.Instance.TetesMap.Values, My.Resources.reinit)
        End If

        MenuEtatTete.Items.Add(systemMenuItem)

        ' A 1-based loop that reads index i - 1, so the entries follow listeTete order, which is
        ' TetesMap enumeration order.
        For i As Integer = 1 To Me.listeTete.Count
            Dim msHead = New ToolStripMenuItem(Me.listeTete.Item(i - 1).TypeTete)
            formatSideMenuItem(msHead, largeur, Me.listeTete.Item(i - 1))
            ' Must follow formatSideMenuItem, because createMenuTete reads the head from the Tag
            ' it sets.
            createMenuTete(msHead)
            MenuEtatTete.Items.Add(msHead)
        Next

        ' Registered only after every head entry exists, so status events always find their menu
        ' item.
        HitSystem.Instance.AddHeadStatusChangeHandler(AddressOf SystemeStatutTeteChangeEventHandler)

        For Each Item As ILaserHead In Me.listeTete
            AffichageLogoEtat(Item)
        Next


    End Sub

    ''' <summary>
    ''' Builds a head's drop-down in this order: allowed colours, calibration (level 1 or more, with
    ''' smart calibration only for auto-calibrable heads), manual and automatic etalonnage (level 2
    ''' or more on mobile heads), then reinit (level 2 or more).
    ''' </summary>
    Private Sub createMenuTete(ByRef msSubitem As ToolStripMenuItem)
        ' Function pour le déclanchés des mini menus déroulant à gauche du menu horizontal de  l'etat des têtes.
        ' get the tete
        Dim laserHead As ILaserHead = CType(msSubitem.Tag, ILaserHead)

        addColorItems(msSubitem, laserHead)
        Dim subMenuItem As ToolStripMenuItem

        If SystemUser.CurrentUserLevel > 0 Then
            subMenuItem = msSubitem.DropDownItems.Add(My.Resources.MenuItems.MenuItem_ManuCalib, Nothing, AddressOf CalibrationManueleToolStripMenuItem_Click)
            formatSideDropDownItem(subMenuItem, laserHead, My.Resources.Icon_enginering)

            If laserHead.IsCalibrableAuto Then
                subMenuItem = msSubitem.DropDownItems.Add(My.Resources.MenuItems.MenuItem_SmartCalib, Nothing, AddressOf CalibrationSemiAutomatiqueToolStripMenuItem_Click)
                formatSideDropDownItem(subMenuItem, laserHead, My.Resources.Icon_calibrationr)
            End If
        End If

        ' Both sides of And are evaluated, so IsMobile is read even for low-level users.
        If SystemUser.CurrentUserLevel > 1 And laserHead.IsMobile Then
            subMenuItem = msSubitem.DropDownItems.Add(My.Resources.MenuItems.MenuItem_Manuel, Nothing, AddressOf EtalonnageManuelToolStripMenuItem_Click)
            formatSideDropDownItem(subMenuItem, laserHead, My.Resources.axcalman)

            subMenuItem = msSubitem.DropDownItems.Add(My.Resources.MenuItems.MenuItem_Automatique, Nothing, AddressOf EtalonnageAutomatiqueToolStripMenuItem_Click)
            formatSideDropDownItem(subMenuItem, laserHead, My.Resources.axcalauto)
        End If

        If SystemUser.CurrentUserLevel > 1 Then
            subMenuItem = msSubitem.DropDownItems.Add(My.Resources.MenuItems.MenuItem_ReInitTete, Nothing, AddressOf ReinitItem_Click)
            formatSideDropDownItem(subMenuItem, laserHead, My.Resources.reinit)
        End If
    End Sub

    ''' <summary>
    ''' Adds one item per ColorValues entry, in enumeration order. Entries whose value is 0 are
    ''' always added. Other entries are filtered by OnlyOneDiode on a single head, or on at least
    ''' one head of a collection. A Tag of any other type adds every entry. Each item gets the
    ''' shared colour click handler.
    ''' </summary>
    Private Sub addColorItems(item As ToolStripMenuItem, objectTag As Object)
        Dim colorItem As ToolStripMenuItem
        Dim anyHeadAllows As Boolean
        Dim colorPosition As Integer = 0

        For Each kvp As KeyValuePair(Of String, Byte) In CouleurLaser.ColorValues
            ' The counter advances before any filtering, so positions count every entry, including
            ' value-0 ones and those skipped.
            colorPosition = colorPosition + 1

            ' on teste la présence d'au moins un laser.
            If kvp.Value <> 0 Then
                If TypeOf objectTag Is ILaserHead Then
                    Dim head As ILaserHead = DirectCast(objectTag, ILaserHead)
                    ' OnlyOneDiode 0 means the head has no restriction. Otherwise it is a 1-based
                    ' position in the enumeration order of CouleurLaser.ColorValues, compared with
                    ' colorPosition. Example: OnlyOneDiode = 2 keeps only the second entry, plus any entry
                    ' whose value is 0. Reordering ColorValues changes which colour matches.
                    If head.OnlyOneDiode <> 0 AndAlso colorPosition <> head.OnlyOneDiode Then
                        Continue For
                    End If

                ElseIf TypeOf objectTag Is ICollection(Of ILaserHead) Then
                    ' si parmi la liste, au moins une tete a masque different de la couleur considérée --> aficcher
                    anyHeadAllows = False
                    ' On a collection, a colour is kept if at least one head is unrestricted or
                    ' restricted to this position. With an empty collection anyHeadAllows stays False, so
                    ' only value-0 entries appear.
                    For Each head As ILaserHead In DirectCast(objectTag, ICollection(Of ILaserHead))
                        If head.OnlyOneDiode = 0 Then
                            anyHeadAllows = True
                        ElseIf head.OnlyOneDiode = colorPosition Then
                            anyHeadAllows = True
                        End If
                    Next
                    If Not anyHeadAllows Then
                        Continue For
                    End If
                End If
            End If

            colorItem = item.DropDownItems.Add(kvp.Key)
            formatSideDropDownItem(colorItem, objectTag, Nothing)

            ' Only the ETEINT, ROUGE and VERT values get an icon. Any other value leaves the item
            ' without an image.
            Select Case kvp.Value
                Case CouleurLaser.ETEINT
                    colorItem.Image = My.Resources.LaserOff
                Case CouleurLaser.ROUGE
                    colorItem.Image = My.Resources.LaserRed
                Case CouleurLaser.VERT
                    colorItem.Image = My.Resources.LaserGreen
            End Select

            AddHandler colorItem.Click, AddressOf ColorSubMenu_Click

            ' formatSideDropDownItem already set this same Tag, and ColorSubMenu_Click relies on
            ' it being a head or a collection.
            colorItem.Tag = objectTag

        Next
    End Sub

#End Region

#Region "General Form Stuff"

    Private Sub AffectPanelAccueilToPanelBase()
        If panelImageAccueil IsNot Nothing Then
            PanelBase.Controls.Add(panelImageAccueil)
            If labelVersion IsNot Nothing Then
                PanelBase.Controls.Add(labelVersion)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each screen assigns it when shown, and CloseUc resets it to Nothing.
    ''' </summary>
    Public Property UserContainer As UserControl
        Get
            Return userControlContainer
        End Get
        Set(value As UserControl)
            userControlContainer = value
        End Set
    End Property

    ''' <summary>
    ''' Runs on real resizes and is also called directly after a screen is added, with sender Me and
    ''' e Nothing, neither of which is read. The current control is stretched to fill the panel, and
    ''' the logo and label are re-centred with the same formulas as InitialiseAccueilImage.
    ''' </summary>
    Private Sub PanelBase_Resize(sender As Object, e As EventArgs) Handles PanelBase.Resize
        If userControlContainer IsNot Nothing Then
            userControlContainer.Height = PanelBase.Size.Height
            userControlContainer.Width = PanelBase.Size.Width
        End If

        If panelImageAccueil IsNot Nothing Then
            Dim left As Integer = (PanelBase.Width \ 2) - (panelImageAccueil.Width \ 2)
            Dim top As Integer = (PanelBase.Height \ 2) - (panelImageAccueil.Height \ 2)

            panelImageAccueil.Location = New Point(left, top)

            If labelVersion IsNot Nothing Then
                labelVersion.Location = New Point(left + (panelImageAccueil.Width \ 2) - TextRenderer.MeasureText(labelVersion.Text, labelVersion.Font).Width \ 2,
                                                 top + panelImageAccueil.Height + ScaleValue(10))
            End If
        End If
    End Sub

    Private Sub closeDeplacement()
        InitialiseAccueilImage()
    End Sub

    ''' <summary>
    ''' Called through each screen's CloseUserControl event. It re-enables the menus, removes and
    ''' disposes the screen, and rebuilds the home screen, which clears PanelBase again.
    ''' </summary>
    Private Sub CloseUc()
        ActiverMenu(True, True, True)
        ' The closed control is disposed and its reference cleared, so later resizes no longer
        ' touch it.
        PanelBase.Controls.Remove(userControlContainer)
        userControlContainer?.Dispose()
        UserContainer = Nothing
        InitialiseAccueilImage()
    End Sub

    ''' <summary>
    ''' Only activer is applied, to every listed menu. The head status menu is also hidden while
    ''' disabled, so the side column disappears while a screen is open.
    ''' </summary>
    Private Sub ActiverMenu(activer As Boolean, actmanu As Boolean, actseance As Boolean)
        QAToolStripMenuItem.Enabled = activer
        ManuToolStripMenuItem.Enabled = activer
        ImportToolStripMenuItem.Enabled = activer
        AdministrationToolStripMenuItem.Enabled = activer

        MenuEtatTete.Enabled = activer
        MenuEtatTete.Visible = activer
        MaterielToolStripMenuItem.Enabled = activer

        MenuB_quitter.Enabled = activer

    End Sub

    ''' <summary>
    ''' Disables or enables all menus, then repaints at once so the change shows before a slow
    ''' screen is built.
    ''' </summary>
    Private Sub DesactiveMenu(state As Boolean)
        ActiverMenu(state, state, state)

        Me.Refresh()
    End Sub

#End Region

    ''' <summary>
    ''' Copies the values into a new list, so listeTete does not change when TetesMap changes later.
    ''' </summary>
    Private Function getTeteList() As List(Of ILaserHead)
        Dim tetes As New List(Of ILaserHead)

        For Each tete As ILaserHead In HitSystem.Instance.TetesMap.Values
            tetes.Add(tete)
        Next
        Return tetes
    End Function

    ''' <summary>
    ''' Opens the chosen report with the system's default handler. On Unix the path is quoted and
    ''' passed to xdg-open. Elsewhere the file is shell-executed directly. Any exception shows a
    ''' message naming the file.
    ''' </summary>
    Private Sub OpenReportDialog_FileOk(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles OpenQAReportDialog.FileOk
        Try
            ' Attempt to open the file in the default application (on Unix, through the desktop's opener xdg-open)
            If Environment.OSVersion.Platform = PlatformID.Unix Then
                Process.Start(New ProcessStartInfo("xdg-open", """" & OpenQAReportDialog.FileName & """") With {.UseShellExecute = False})
            Else
                Process.Start(New ProcessStartInfo(OpenQAReportDialog.FileName) With {.UseShellExecute = True})
            End If
        Catch
            MsgBox(String.Format(My.Resources.Messages.Alert_ErreurOuvertureFichier, OpenQAReportDialog.FileName), vbApplicationModal)
        End Try
    End Sub

    ''' <summary>
    ''' Configures the shared dialog for calibration PDFs. Clearing FileName drops the previous
    ''' selection, and the file is opened in the FileOk handler.
    ''' </summary>
    Private Sub CalibrationReportsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CalibrationReportsToolStripMenuItem.Click
        OpenQAReportDialog.Title = "Open calibration Report"
        OpenQAReportDialog.InitialDirectory = ServiceFactory.Instance.CreateArchivageService().GetQADirectory(ArchiveType.Calibration)
        OpenQAReportDialog.Filter = "PDF files|*.pdf"
        OpenQAReportDialog.FileName = String.Empty
        OpenQAReportDialog.ShowDialog()
    End Sub

    Private Sub MvtReportsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MvtReportsToolStripMenuItem.Click
        OpenQAReportDialog.Title = "Open movement Report"
        OpenQAReportDialog.InitialDirectory = ServiceFactory.Instance.CreateArchivageService().GetQADirectory(ArchiveType.Deplacement)
        ' Movement reports can be PDF or CSV, chosen through the filter list.
        OpenQAReportDialog.Filter = "PDF files|*.pdf|CSV files|*.csv"
        OpenQAReportDialog.FileName = String.Empty
        OpenQAReportDialog.ShowDialog()
    End Sub

    Private Sub ManuToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ManuToolStripMenuItem.Click
        AfficheEcranDeplacementPosition()
    End Sub

    ''' <summary>
    ''' ParsedSeance is reset so a session left over from an earlier import is not shown again. The
    ''' selection dialog appears when no direct TPS file is configured or when there is more than
    ''' one TPS source. Otherwise the configured file opens directly. A session is shown only if the
    ''' import produced one.
    ''' </summary>
    Private Sub ImportToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportToolStripMenuItem.Click
        IHM_ImportationSelectionFichier.ParsedSeance = Nothing
        If String.IsNullOrEmpty(ServiceFactory.Instance.GetConfigurationService().TpsDirectFile) OrElse HitSystem.Instance.TpsSources.Count > 1 Then
            IHM_ImportationSelectionFichier.ShowDialog()
        Else
            'Direct open TPD file
            IHM_ImportationSelectionFichier.Ouvrir_Direct(ServiceFactory.Instance.GetConfigurationService().TpsDirectFile)
        End If
        If IHM_ImportationSelectionFichier.ParsedSeance IsNot Nothing Then
            AfficheEcranDeroulementSeance(IHM_ImportationSelectionFichier.ParsedSeance)
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the import: reset, open the static phantom, and show the session only if one
    ''' was produced.
    ''' </summary>
    Private Sub StaticPhantomToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles StaticPhantomToolStripMenuItem.Click
        IHM_ImportationSelectionFichier.ParsedSeance = Nothing
        IHM_ImportationSelectionFichier.Ouvrir_StaticPhantom()
        If IHM_ImportationSelectionFichier.ParsedSeance IsNot Nothing Then
            AfficheEcranDeroulementSeance(IHM_ImportationSelectionFichier.ParsedSeance)
        End If
    End Sub

    ''' <summary>
    ''' Builds a support archive on the desktop, named after the assembly. It holds the log folder,
    ''' the Config folder and LasersSettings.config, each only if present. Success or failure is
    ''' reported by message box, and the cursor is always restored.
    ''' </summary>
    Private Sub CreateSupportFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CreateSupportFileToolStripMenuItem.Click
        Cursor = Cursors.WaitCursor
        Dim zipFilename As String = $"{My.Application.Info.AssemblyName}.zip"
        Dim zipFilePath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), zipFilename)

        Try
            ' Delete existing zip file
            If File.Exists(zipFilePath) Then
                ' ZipFile.Open in Create mode fails when the file already exists, so the previous
                ' archive is deleted first.
                File.Delete(zipFilePath)
            End If

            ' Create zip archive with files in root
            Using archive As ZipArchive = ZipFile.Open(zipFilePath, ZipArchiveMode.Create)
                Dim baseDir As String = AppDomain.CurrentDomain.BaseDirectory

                ' 1. Add log directory contents (root level)
                Dim logDir As String = Path.Combine(baseDir, "log")
                If Directory.Exists(logDir) Then
                    ' Each log file is copied to a temporary file and the entry is read from that
                    ' copy. The Finally block deletes the copy even when adding the entry throws.
                    Dim logFiles As String() = Directory.GetFiles(logDir, "*", SearchOption.AllDirectories)
                    For Each logFile In logFiles
                        ' Substring drops the log directory and its separator. Example:
                        ' <base>\log\sub\a.log becomes the entry log\sub\a.log.
                        Dim relativePath As String = Path.Combine("log", logFile.Substring(logDir.Length + 1))
                        Dim tempFilePath As String = Path.GetTempFileName()
                        Try
                            File.Copy(logFile, tempFilePath, True)
                            archive.CreateEntryFromFile(tempFilePath, relativePath)
                        Finally
                            File.Delete(tempFilePath)
                        End Try
                    Next
                End If

                ' 2. Add config directory contents (root level)
                Dim configDir As String = Path.Combine(baseDir, "Config")
                If Directory.Exists(configDir) Then
                    Dim configFiles As String() = Directory.GetFiles(configDir, "*", SearchOption.AllDirectories)
                    For Each configFile In configFiles
                        ' Entries go under a lower-case "config" folder, even though the source
                        ' folder is "Config".
                        Dim relativePath As String = Path.Combine("config", configFile.Substring(configDir.Length + 1))
                        archive.CreateEntryFromFile(configFile, relativePath)
                    Next
                End If

                ' 3. Add LasersSetting.config (root level)
                Dim lasersSettingFile As String = Path.Combine(baseDir, "LasersSettings.config")
                If File.Exists(lasersSettingFile) Then
                    archive.CreateEntryFromFile(lasersSettingFile, "LasersSettings.config")
                End If
            End Using

            ' The message names only the file name. The archive is always written to the desktop.
            MsgBox(String.Format(My.Resources.Messages.PackCreated, zipFilename), MsgBoxStyle.Information)
        Catch ex As Exception
            MsgBox(My.Resources.Messages.PackNotAvailable & ex.Message, MsgBoxStyle.Critical)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs)

    End Sub
End Class
