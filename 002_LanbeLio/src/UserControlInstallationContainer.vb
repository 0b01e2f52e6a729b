' Shows one installation row per laser head and restores the heads' colours on exit. On load, a
' wait popup is shown while each head is sent to mechanical zero and given a
' UserControlInstallation stacked below the previous one, and every row is kept in a list. The
' quit button uses that list to set each head back to its initial colour, then calls
' GoToCalibration and raises CloseUserControl.
Imports System.Threading
Imports log4net
Imports WelviMex.Hardware

Public Class UserControlInstallationContainer
    Inherits UserControl

    Private ReadOnly log As ILog = LogManager.GetLogger(GetType(UserControlInstallationContainer))

    ' Déclaration de l'événement
    Public Event CloseUserControl()
    ' Créer une méthode pour déclencher l'événement
    Public Sub RaiseCloseUserControl()
        RaiseEvent CloseUserControl()
    End Sub

    Private _objectTete As IList(Of ILaserHead)
    Private _panelContainer As Panel
    Private _previousPoint As Point
    ''' <summary>
    ''' Filled by InitControl; Quitter_Click walks this list to restore each head, so every row must
    ''' be added here.
    ''' </summary>
    Private _userControlInstallation As List(Of UserControlInstallation) = New List(Of UserControlInstallation)
    Private _stopping As Boolean

    Public Sub New(objectTete As IList(Of ILaserHead))
        InitializeComponent()
        Me._objectTete = objectTete
    End Sub

    Private Sub UserControlInstallationLoad(sender As Object, e As EventArgs) Handles Me.Load
        Dim nextPoint As Point

        Try

            PopupAttente.Message = My.Resources.Messages.Alert_Posdestetesauzeromaterielencours
            PopupAttente.Show()
            ' Refresh paints the popup at once, since the UI thread stays busy with the head moves
            ' until the Finally block.
            PopupAttente.Refresh()

            nextPoint = New Point(10, 50)

            If (Me._objectTete IsNot Nothing) Then
                Dim firstItem As Boolean = True

                For Each tete As ILaserHead In Me._objectTete
                    tete.moveToMechanicalZero(False)

                    ' Toggling firstItem alternates row colours: the first row is LightGray, the
                    ' second White, the third LightGray again.
                    If (firstItem) Then
                        nextPoint = InitControl(tete, nextPoint, Color.LightGray)
                        firstItem = False
                    Else
                        nextPoint = InitControl(tete, nextPoint, Color.White)
                        firstItem = True
                    End If
                Next
            End If

        Finally
            ' Runs even if a move or InitControl throws, so the popup stays up three more seconds
            ' before it is hidden. There is no Catch, so any exception still leaves Load
            ' afterwards.
            Thread.Sleep(3000)
            PopupAttente.Hide()
            PopupAttente.Refresh()
        End Try

    End Sub

    Public Function InitControl(laserHead As ILaserHead, position As Point, backColor As Color) As Point
        Dim installationControl As New UserControlInstallation(laserHead)
        installationControl.NomLaser.Text = laserHead.TypeTete
        installationControl.Location = position
        installationControl.BackColor = backColor
        installationControl.InitRadioButtons()
        Me.GB_Installation.Controls.Add(installationControl)
        Me._userControlInstallation.Add(installationControl)

        ' The next position is straight below this row; for example, a row at (10, 50) with Height
        ' 80 gives (10, 130).
        Return New Point(installationControl.Location.X, installationControl.Location.Y + installationControl.Height)
    End Function

    Public Property Panel As Panel
        Get
            Return Me._panelContainer
        End Get
        Set(value As Panel)
            _panelContainer = value
        End Set
    End Property

    Public Property ListUserControl() As List(Of UserControlInstallation)
        Get
            Return Me._userControlInstallation
        End Get
        Set(ByVal value As List(Of UserControlInstallation))
        End Set
    End Property

    Private Sub Quitter_Click(sender As Object, e As EventArgs) Handles B_Quitter.Click
        Try
            ' If any step throws, the remaining steps are skipped, the error is logged and shown,
            ' and CloseUserControl is not raised.
            For Each installationControl In Me.ListUserControl
                installationControl.LaserHeadSelect.ChangementCouleur(installationControl.LaserHeadSelect.LaserActifInitial)
            Next

            WelviMex.Hardware.HitSystem.Instance.GoToCalibration()
            RaiseCloseUserControl()
        Catch ex As Exception
            log.ErrorFormat("Quitter_Click: {0}", ex.Message())
            MsgBox(ex.Message(), MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        End Try

    End Sub
End Class
