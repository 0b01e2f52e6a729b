' A user control for jogging the X, Y and Z axes to typed target positions, with arrows drawn on
' PictureBox1 to show each axis's direction. On load it homes the axes to the origin, then fills
' the current positions and the per-axis limits that the TextChanged handlers check typed values
' against. Every move (start, reset, quit) is bracketed by PrepareToMove, which pauses
' surveillance and disables the buttons, and AfterMove, which refreshes and restores them.
' Quitting starts a history report on BackgroundWorker1, homes the axes and raises
' CloseUserControl.
Option Compare Text

Imports System.ComponentModel
Imports WelviMex
Imports WelviMex.Hardware
Imports WelviMex.Hardware.Impl
Imports WelviMex.BObjects
Imports WelviMex.Services
Imports System.Math
Imports System.Threading

Public Class UserControlAutoDeplacementPosition
    Private Shared log As log4net.ILog = log4net.LogManager.GetLogger(GetType(UserControlAutoDeplacementPosition))
    ''' <summary>
    ''' Read from configuration on load and used only to format the current-position labels.
    ''' </summary>
    Dim formatDecimal As String
    ''' <summary>
    ''' Limits filled by FillConsigneMinMax; if the service throws for an axis, the values that
    ''' weren't read stay at their previous value (0 at first).
    ''' </summary>
    Dim Ymin, Ymax As Double
    Dim Xmin, Xmax As Double
    Dim Zmin, Zmax As Double
    ''' <summary>
    ''' Last reading of each axis that was on line; when an axis reports AxisNotOnLine, the field
    ''' keeps its previous value.
    ''' </summary>
    Dim XCurrent, YCurrent As Double
    Dim Zcurrent As Double
    ''' <summary>
    ''' Targets parsed from the text boxes; an empty or unparseable box gives 0.
    ''' </summary>
    Dim ConsX, ConsY, ConsZ, ConsR As Double

    Dim DeplacementService As IDeplacementService = ServiceFactory.Instance.GetDeplacementService

    Public Event CloseUserControl()

    ''' <summary>
    ''' Filled on load. The magnitude of each coordinate picks that axis's arrow direction, and its
    ''' sign says whether the arrow is reversed.
    ''' </summary>
    Private refpos As Position

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Progress callback given to every Deplacement call; it pumps pending window messages so the
    ''' form keeps repainting during a blocking move, and it always returns False.
    ''' </summary>
    Private Function DeplacementProgress() As Boolean
        Application.DoEvents()
        return False
    End Function

    ''' <summary>
    ''' The arrow starts at the horizontal centre of PictureBox1, 40% of the way down; |ind| picks
    ''' the end offset and binv mirrors it. Example: ind = -2 with binv True gives the end point
    ''' (orx + 57, ory + 32). An |ind| outside 1..3 leaves both offsets at 0, so the label is drawn
    ''' on the origin.
    ''' </summary>
    Private Sub DrawArrow(e As PaintEventArgs, txt as String, ind as Integer, binv as Boolean)
        Dim offsx, offsy As Integer
        Select Case Abs(ind)
            Case 1
                offsx = 60
                offsy = -25
            Case 2
                offsx = -57
                offsy = -32
            Case 3
                offsx = 0
                offsy = -65
        End Select

        Dim p as New Pen(Color.Red, 5.0F)
        p.EndCap = Drawing2D.LineCap.ArrowAnchor
        p.StartCap = Drawing2D.LineCap.RoundAnchor
        Dim ft as new Font("Microsoft Sans Serif", 22, FontStyle.Bold)
        ' Integer division keeps the origin on whole pixels.
        Dim orx As Integer = Me.PictureBox1.ClientSize.Width\2
        Dim ory As Integer = ( Me.PictureBox1.ClientSize.Height *4)\10
        If binv Then
            e.Graphics.DrawLine(p, orx, ory, orx-offsx, ory-offsy)
            e.Graphics.DrawString(txt, ft, Brushes.Red, orx-offsx, ory-offsy)
        Else
            e.Graphics.DrawLine(p, orx, ory, orx+offsx, ory+offsy)
            e.Graphics.DrawString(txt, ft, Brushes.Red, orx+offsx, ory+offsy)
        End If
        p.Dispose()
        ft.Dispose()
    End Sub

    Private Sub PictureBox1_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        Dim bInv() as boolean = {false, false, false}
        ' Each refpos coordinate is expected to be +1, +2 or +3, possibly negated; a negative one
        ' marks that axis's arrow as reversed.
        If refpos.XCoordinate < 0 Then
            bInv(0) = True
        End If
        If refpos.YCoordinate < 0 Then
            bInv(1) = True
        End If
        If refpos.ZCoordinate < 0 Then
            bInv(2) = True
        End If
        ' CInt rounds, so the refpos coordinates are expected to be whole numbers.
        DrawArrow(e, "X", CInt(refpos.XCoordinate), bInv(0))
        DrawArrow(e, "Y", CInt(refpos.YCoordinate), bInv(1))
        DrawArrow(e, "Z", CInt(refpos.ZCoordinate), bInv(2))
    End Sub

    Private Sub IHM_DeplacementPosition_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        formatDecimal = GlobalConfiguration.Instance.CoordinatesFormat

        'Récupération des valeurs actuelles X,Y,Z
        ConsigneX.Clear()
        ConsigneY.Clear()
        ConsigneZ.Clear()
        ' Converting the vector (1,2,3) from the current coordinate system shows, through the
        ' magnitude and sign of each result, where each axis lands; the Paint handler reads this
        ' from refpos.
        Dim pos = New Position(HitSystem.Instance.CoordinateSystem,1,2,3)
        refpos = pos.ToIec61217
        Cursor = Cursors.WaitCursor
        ' Surveillance is paused and the buttons disabled for the whole homing move; both are
        ' restored only after the labels are refilled.
        PrepareToMove()
        Try
            ' A failed homing move is logged and shown, and loading still goes on to fill the
            ' labels.
            DeplacementService.Deplacement(New Position(0,0,0), AddressOf DeplacementProgress)
        Catch ex As Exception
            log.ErrorFormat("IHM_DeplacementPosition_Load: {0}", ex.Message)
            MsgBox(ex.Message,MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        End Try
        FillConsigneCurent()
        ' The limits must be loaded before the user types, because the TextChanged handlers
        ' compare against them.
        FillConsigneMinMax()
        AfterMove()
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Each axis is read separately; the AxisNotOnLine sentinel shows "***" instead of a number.
    ''' </summary>
    Private Sub FillConsigneCurent()

        'Positon current
        Dim CurrX = DeplacementService.getCurrentPosition(AxeEnum.X)
        Dim CurrY = DeplacementService.getCurrentPosition(AxeEnum.Y)
        Dim CurrZ = DeplacementService.getCurrentPosition(AxeEnum.Z)

        If CurrX = DeplacementService.AxisNotOnLine Then
            Lbl_XCur.Text = "***"
        Else
            'On Converti la mesure en String avec le formatage
            XCurrent = CurrX
            Lbl_XCur.Text = XCurrent.ToString(formatDecimal)
        End If

        If CurrY = DeplacementService.AxisNotOnLine Then
            Lbl_YCur.Text = "***"
        Else
            YCurrent = CurrY
            Lbl_YCur.Text = YCurrent.ToString(formatDecimal)
        End If

        If CurrZ = DeplacementService.AxisNotOnLine Then
            Lbl_ZCur.Text = "***"
        Else
            Zcurrent = CurrZ
            Lbl_ZCur.Text = Zcurrent.ToString(formatDecimal)
        End If

    End Sub

    ''' <summary>
    ''' Each axis has its own Try, so a DeplacementException on one axis disables only that axis's
    ''' input and hides its limit labels. Other exception types propagate to the caller. The limits
    ''' are shown through implicit Double-to-String conversion, without formatDecimal.
    ''' </summary>
    Private Sub FillConsigneMinMax()

        Try
            Ymin = DeplacementService.getMinPosition(AxeEnum.Y)
            Ymax = DeplacementService.getMaxPosition(AxeEnum.Y)
            Lbl_YMin.Text = Ymin
            Lbl_YMax.Text = Ymax
        Catch ex As DeplacementException
            Lbl_YCur.Enabled = False
            Lbl_Y.Enabled = False
            ConsigneY.Enabled = False
            Lbl_YMin.Visible = False
            Lbl_YMax.Visible = False
        End Try

        Try
            Xmin = DeplacementService.getMinPosition(AxeEnum.X)
            Xmax = DeplacementService.getMaxPosition(AxeEnum.X)
            Lbl_XMin.Text = Xmin
            Lbl_XMax.Text = Xmax
        Catch ex As DeplacementException
            Lbl_XCur.Enabled = False
            Lbl_X.Enabled = False
            ConsigneX.Enabled = False
            Lbl_XMin.Visible = False
            Lbl_XMax.Visible = False
        End Try

        Try
            Zmin = DeplacementService.getMinPosition(AxeEnum.Z)
            Zmax = DeplacementService.getMaxPosition(AxeEnum.Z)
            Lbl_ZMin.Text = Zmin
            Lbl_ZMax.Text = Zmax
        Catch ex As DeplacementException
            Lbl_ZCur.Enabled = False
            Lbl_Z.Enabled = False
            ConsigneZ.Enabled = False
            Lbl_ZMin.Visible = False
            Lbl_ZMax.Visible = False
        End Try

    End Sub

    ''' <summary>
    ''' Must be followed by AfterMove, or by the equivalent steps in Quitter_Click, so that
    ''' surveillance and the buttons are restored.
    ''' </summary>
    Private Sub PrepareToMove()
        Cursor = Cursors.WaitCursor
        Form01_appli.SurveillanceStop()
        Quitter.Enabled = False
        B_DemarrerManuel.Enabled = False
        ButtonReset.Enabled = False

    End Sub

    ''' <summary>
    ''' Clearing a non-empty box raises its TextChanged handler, which resets that target to 0 and
    ''' its colour to normal before the current position is refreshed.
    ''' </summary>
    Private Sub AfterMove()
        ConsigneX.Clear()
        ConsigneY.Clear()
        ConsigneZ.Clear()
        FillConsigneCurent()
        B_DemarrerManuel.Enabled = True
        ButtonReset.Enabled = True
        Quitter.Enabled = True
        Form01_appli.SurveillanceStart()
        Cursor = Cursors.Default
    End Sub

    Private Sub B_DemarrerManuel_Click(sender As System.Object, e As System.EventArgs) Handles B_DemarrerManuel.Click
        ' A red box means unparseable or out-of-range input, so the move is refused. An empty box
        ' sends its axis to 0, not to its current position, and so does a disabled axis, because
        ' its target stays 0.
        If ConsigneX.ForeColor <> Color.Red And ConsigneY.ForeColor <> Color.Red And ConsigneZ.ForeColor <> Color.Red Then
            PrepareToMove()
            Try
                ' The target is built in the current coordinate system, unlike the homing moves,
                ' which use the three-argument Position constructor.
                DeplacementService.Deplacement(
                    New Position(HitSystem.Instance.CoordinateSystem, ConsX, ConsY, ConsZ),
                    AddressOf DeplacementProgress)
            Catch ex As Exception
                log.ErrorFormat("B_DemarrerManuel_Click: {0}", ex.Message)
                MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
            Finally
                ' AfterMove runs even after a failed move, so the UI never stays locked.
                AfterMove()
            End Try
        End If
    End Sub

    Private Sub ButtonReset_Click(sender As System.Object, e As System.EventArgs) Handles ButtonReset.Click
        PrepareToMove()
        Try
            DeplacementService.Deplacement(
                New Position(HitSystem.Instance.CoordinateSystem, 0.0, 0.0, 0.0),
                AddressOf DeplacementProgress)
        Catch ex As Exception
            log.ErrorFormat("B_ButtonReset_Click: {0}", ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        Finally
            AfterMove()
        End Try
    End Sub

    Private Sub Quitter_Click(sender As Object, e As EventArgs) Handles Quitter.Click
        Cursor = Cursors.WaitCursor
        ' The report runs on a worker thread while the homing move blocks this one; calling
        ' RunWorkerAsync while the worker is still busy throws InvalidOperationException.
        BackgroundWorker1.RunWorkerAsync()

        PrepareToMove()

        Try
            DeplacementService.Deplacement(New Position(0, 0, 0), AddressOf DeplacementProgress)
        Catch ex As Exception
            log.ErrorFormat("Quitter_Click: {0}", ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
        Finally
            ' The close event fires whether homing succeeded or failed. AfterMove isn't called
            ' here, so the buttons stay disabled; only surveillance and the cursor are restored.
            RaiseEvent CloseUserControl()
            Form01_appli.SurveillanceStart()
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' A comma is turned into a dot and the text is parsed with the invariant culture, so "12,5"
    ''' and "12.5" both give 12.5. Example with Xmin = -100 and Xmax = 100: "150" keeps ConsX = 150
    ''' but colours the box and the max label red, which blocks B_DemarrerManuel.
    ''' </summary>
    Private Sub ConsigneX_TextChanged(sender As System.Object, e As System.EventArgs) Handles ConsigneX.TextChanged
        'Si la valeur rentrée est vide, la consigne X vaut 0
        If ConsigneX.Text = "" Then
            ConsX = 0
            ConsigneX.ForeColor = SystemColors.WindowText
            Exit Sub
        End If

        If Not Double.TryParse(ConsigneX.Text.Replace(",", "."), System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture, ConsX) Then
            ConsX = 0
            ConsigneX.ForeColor = Color.Red 'erreur de saisie, impossible de parser...
            Exit Sub
        End If

        If ConsX < Xmin Then
            Lbl_XMin.ForeColor = Color.Red
            Lbl_XMax.ForeColor = SystemColors.WindowText
            ConsigneX.ForeColor = Color.Red
            Exit Sub 'signaler erreur de saisie (valeur sous le minimum)
        End If

        If ConsX > Xmax Then
            Lbl_XMax.ForeColor = Color.Red
            Lbl_XMin.ForeColor = SystemColors.WindowText
            ConsigneX.ForeColor = Color.Red
            Exit Sub 'signaler erreur de saisie (valeur au-dessus du maximum)
        End If

        Lbl_XMax.ForeColor = SystemColors.WindowText
        Lbl_XMin.ForeColor = SystemColors.WindowText
        ConsigneX.ForeColor = SystemColors.WindowText
    End Sub

    ''' <summary>
    ''' Same rules as ConsigneX_TextChanged, applied to Z against Zmin and Zmax.
    ''' </summary>
    Private Sub ConsigneZ_TextChanged(sender As System.Object, e As System.EventArgs) Handles ConsigneZ.TextChanged
        'Si la valeur rentrée est vide, la consigne Z vaut 0
        If ConsigneZ.Text = "" Then
            ConsZ = 0
            ConsigneZ.ForeColor = SystemColors.WindowText
            Exit Sub
        End If

        If Not Double.TryParse(ConsigneZ.Text.Replace(",", "."), System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture, ConsZ) Then
            ConsZ = 0
            ConsigneZ.ForeColor = Color.Red 'erreur de saisie, impossible de parser...
            Exit Sub
        End If

        If ConsZ < Zmin Then
            Lbl_ZMin.ForeColor = Color.Red
            Lbl_ZMax.ForeColor = SystemColors.WindowText
            ConsigneZ.ForeColor = Color.Red
            Exit Sub 'signaler erreur de saisie (valeur sous le minimum)
        End If

        If ConsZ > Zmax Then
            Lbl_ZMin.ForeColor = SystemColors.WindowText
            Lbl_ZMax.ForeColor = Color.Red
            ConsigneZ.ForeColor = Color.Red
            Exit Sub 'signaler erreur de saisie (valeur au-dessus du maximum)
        End If
        'Maj statut text Z
        Lbl_ZMax.ForeColor = SystemColors.WindowText
        Lbl_ZMin.ForeColor = SystemColors.WindowText
        ConsigneZ.ForeColor = SystemColors.WindowText


    End Sub

    ''' <summary>
    ''' Same rules as ConsigneX_TextChanged, applied to Y against Ymin and Ymax.
    ''' </summary>
    Private Sub ConsigneY_TextChanged(sender As System.Object, e As System.EventArgs) Handles ConsigneY.TextChanged
        'Si la valeur rentrée est vide, la consigne Y vaut 0
        If ConsigneY.Text = "" Then
            ConsY = 0
            ConsigneY.ForeColor = SystemColors.WindowText
            Exit Sub
        End If

        If Not Double.TryParse(ConsigneY.Text.Replace(",", "."), System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture, ConsY) Then
            ConsY = 0
            ConsigneY.ForeColor = Color.Red 'erreur de saisie, impossible de parser...
            Exit Sub
        End If

        If ConsY < Ymin Then
            Lbl_YMin.ForeColor = Color.Red
            Lbl_YMax.ForeColor = SystemColors.WindowText
            ConsigneY.ForeColor = Color.Red
            Exit Sub 'signaler erreur de saisie (valeur sous le minimum)
        End If

        If ConsY > Ymax Then
            Lbl_YMin.ForeColor = SystemColors.WindowText
            Lbl_YMax.ForeColor = Color.Red
            ConsigneY.ForeColor = Color.Red
            Exit Sub 'signaler erreur de saisie (valeur au-dessus du maximum)
        End If
        'Maj statut text Y
        Lbl_YMax.ForeColor = SystemColors.WindowText
        Lbl_YMin.ForeColor = SystemColors.WindowText
        ConsigneY.ForeColor = SystemColors.WindowText

    End Sub

    ''' <summary>
    ''' Toggles a leading minus sign: "-5" becomes "5" and "5" becomes "-5". The button text must
    ''' not be empty, because Text(0) throws on an empty string.
    ''' </summary>
    Private Sub InvertVal(but As Button)
        If but.Text(0) = "-" Then
            but.Text = but.Text.Substring(1)
        Else
            but.Text = "-" & but.Text
        End If
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread, so the UI culture from configuration is set for the report's
    ''' localized resources and then restored in Finally, before the thread is reused.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim current_cultureUI As System.Globalization.CultureInfo = Thread.CurrentThread.CurrentUICulture
        Try
            Thread.CurrentThread.CurrentUICulture = new System.Globalization.CultureInfo(GlobalConfiguration.Instance.Culture)

            '' produire le rapport historique ici (threadé)
            ServiceFactory.Instance.CreateControleQualiteService().GenererRapportHistoriqueDeplacement(HitSystem.Instance)

        Finally
            Thread.CurrentThread.CurrentUICulture = current_cultureUI
        End Try
    End Sub
End Class
