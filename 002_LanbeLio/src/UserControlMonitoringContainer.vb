' Builds one monitoring control per laser head, stacks them vertically in a group box and
' alternates their background colours. Start runs a loop on the UI thread that pings every head
' and refreshes its control. The loop pumps messages so that clicking Stop or Quit can set the
' shared stopping flag that ends it. Application-wide surveillance is suspended while the loop
' runs and restarted when it exits. Quit also raises CloseUserControl for the owner to handle.
Imports WelviMex.Hardware
Imports Log4net
Imports MidaTra

Public Class UserControlMonitoringContainer
    Public Delegate Sub CloseUserControlEventHandler()

    Private ReadOnly log As ILog = LogManager.GetLogger(GetType(UserControlMonitoringContainer))
    Public Event CloseUserControl As CloseUserControlEventHandler

    Private _objectTete As IList(Of ILaserHead)
    Private _panelContainer As Panel
    Private _previousPoint As Point
    Private ReadOnly _userControlMonitoring As New List(Of UserControlMonitoring)

    ''' <summary>
    ''' The loop in B_Start_Click reads this flag, and the Stop and Quit handlers set it. Those
    ''' handlers can only run during the loop because of the DoEvents call in it.
    ''' </summary>
    Private _stopping As Boolean

    Public Sub RaiseCloseUserControl()
        RaiseEvent CloseUserControl()
    End Sub

    Public Sub New(ByVal objectTete As IList(Of ILaserHead))
        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me._objectTete = objectTete
    End Sub

    Private Sub UserControlMonitoringLoad(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' The first control is placed at (10, 50). Each InitControl call returns the point just
        ' below the control it added, and that point becomes the position of the next one.
        Dim positionInitialeNomTypeTete As New Point(10, 50)

        If Me._objectTete IsNot Nothing Then
            ' This toggle gives the rows LightGray, White, LightGray and so on, in list order.
            Dim withLightGray = True
            For Each laserHead In Me._objectTete
                ' alternance de couleur
                If withLightGray Then
                    positionInitialeNomTypeTete = Me.InitControl(laserHead, positionInitialeNomTypeTete, Color.LightGray)
                    withLightGray = False
                Else
                    positionInitialeNomTypeTete = Me.InitControl(laserHead, positionInitialeNomTypeTete, Color.White)
                    withLightGray = True
                End If
            Next
        End If

        B_Start.Enabled = True
        B_Stop.Enabled = False
    End Sub

    ''' <summary>
    ''' The control is filled once before it is shown. For a control at (10, 50) with a height of
    ''' 120, the function returns (10, 170).
    ''' </summary>
    Public Function InitControl(ByVal laserHead As ILaserHead, ByVal position As Point, ByVal backColor As Color) As Point
        Dim userControl As New UserControlMonitoring(laserHead)
        userControl.NomLaser.Text = laserHead.TypeTete
        userControl.Location = position
        userControl.BackColor = backColor
        userControl.FillMetrics()

        GB_Installation.Controls.Add(userControl)
        Me._userControlMonitoring.Add(userControl)
        Return New Point(userControl.Location.X, userControl.Location.Y + userControl.Height)
    End Function

    Public Property Panel As Panel
        Get
            Return Me._panelContainer
        End Get
        Set(ByVal value As Panel)
            Me._panelContainer = value
        End Set
    End Property

    Public Property ListUserControl As List(Of UserControlMonitoring)
        Get
            Return Me._userControlMonitoring
        End Get
        Set(ByVal value As List(Of UserControlMonitoring))

        End Set
    End Property

    Private Sub Quitter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles B_Quitter.Click
        ' The flag is set before the event is raised, so a running Start loop exits at its next
        ' check.
        Me._stopping = True
        RaiseCloseUserControl()
    End Sub

    Private Sub B_Start_Click(ByVal sender As Object, ByVal e As EventArgs) Handles B_Start.Click
        ' Surveillance stays off for the whole loop. The Finally block restarts it whether the
        ' loop ends through Stop, Quit or an exception.
        Form01_appli.SurveillanceStop()
        B_Start.Enabled = False
        B_Stop.Enabled = True
        Try
            Me._stopping = False
            While Not Me._stopping
                For Each userControl In Me._userControlMonitoring
                    userControl.LaserHeadSelect.Translation.Ping()
                    userControl.FillMetrics()
                Next
                ' DoEvents lets pending clicks and repaints run, including the Stop handler. The
                ' 20 ms sleep spaces out the passes over all heads.
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            End While
        Catch ex As Exception
            Me.log.Error(ex)
            MsgBox(My.Resources.Messages.Alert_testException & Environment.NewLine & ex.Message, MsgBoxStyle.Critical)
            Me._stopping = True
        Finally
            Form01_appli.SurveillanceStart()
            B_Start.Enabled = True
            B_Stop.Enabled = False
        End Try
    End Sub

    Private Sub B_Stop_Click(ByVal sender As Object, ByVal e As EventArgs) Handles B_Stop.Click
        Me._stopping = True
    End Sub
End Class
