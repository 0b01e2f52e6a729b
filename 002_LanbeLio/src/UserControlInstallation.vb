' Binds one laser head to four radio buttons and a modulation check box. The checked radio button
' writes its colour to the head's LaserActif, and the check box turns modulation on or off.
' InitRadioButtons, called after construction, shows the head's current colour.
Imports log4net
Imports WelviMex
Imports WelviMex.Hardware

Public Class UserControlInstallation
    Private Shared log As ILog = LogManager.GetLogger(GetType(UserControlInstallation))

    Private _laserHeadSelected As ILaserHead

    Public Sub New(laserHead As ILaserHead)
        InitializeComponent()
        _laserHeadSelected = laserHead
    End Sub


    Public Property LaserHeadSelect() As ILaserHead
        Get
            Return _laserHeadSelected
        End Get
        Set(ByVal value As ILaserHead)
        End Set
    End Property

    Private Sub RB_Rouge_CheckedChanged(sender As Object, e As EventArgs) Handles RB_Rouge.CheckedChanged
        If RB_Rouge.Checked Then LaserHeadSelect.LaserActif = CouleurLaser.ROUGE
    End Sub

    Private Sub RB_Vert_CheckedChanged(sender As Object, e As EventArgs) Handles RB_Vert.CheckedChanged
        If RB_Vert.Checked Then LaserHeadSelect.LaserActif = CouleurLaser.VERT
    End Sub

    Private Sub RB_RougeVert_CheckedChanged(sender As Object, e As EventArgs) Handles RB_RougeVert.CheckedChanged
        ' InitRadioButtons tests for this same value 6, so both places must change together.
        If RB_RougeVert.Checked Then LaserHeadSelect.LaserActif = 6
    End Sub

    Private Sub RB_Eteint_CheckedChanged(sender As Object, e As EventArgs) Handles RB_Eteint.CheckedChanged
        If RB_Eteint.Checked Then LaserHeadSelect.LaserActif = CouleurLaser.ETEINT
    End Sub

    ''' <summary>
    ''' Checking a button raises its CheckedChanged handler, which writes the same value back to the
    ''' head. Any unrecognised value falls to RB_Eteint, whose handler then sets the head to ETEINT
    ''' unless that button was already checked.
    ''' </summary>
    Public Sub InitRadioButtons()
        If (LaserHeadSelect.LaserActif = CouleurLaser.ROUGE) Then
            RB_Rouge.Checked = True
        ElseIf (LaserHeadSelect.LaserActif = CouleurLaser.VERT) Then
            RB_Vert.Checked = True
        ElseIf (LaserHeadSelect.LaserActif = 6) Then
            RB_RougeVert.Checked = True
        Else
            RB_Eteint.Checked = True
        End If
    End Sub

    Private Sub CB_modulation_CheckedChanged(sender As Object, e As EventArgs) Handles CB_modulation.CheckedChanged
        If (CB_modulation.Checked) Then
            LaserHeadSelect.ModulationOn()
        Else
            LaserHeadSelect.ModulationOff()
        End If
    End Sub
End Class
