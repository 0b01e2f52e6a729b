' Loads the phantom settings from the configuration service into two text boxes and two grids,
' lets the user edit them, and writes the edits back before asking the service to persist them.
' The Fill methods run once at load, and the Update methods run on save in the order global, cell,
' head. Each Update method reads cells at the positions its Fill counterpart wrote them. A dirty
' flag is set by the change events and cleared after load and after save, and it decides whether
' quitting asks for confirmation.
Imports WelviMex.Hardware
Imports WelviMex.Hardware.Impl
Imports WelviMex.Services

Public Class IHM_ConfiguratonFantome
    ''' <summary>
    ''' Set by every change handler below. Filling the controls during load also raises those
    ''' handlers, which is why Load clears the flag as its last step.
    ''' </summary>
    Private HasContentChanged As Boolean = False

    Private Configuration As IConfigurationService = ServiceFactory.Instance.GetConfigurationService
    Private Sub FillGlobalParameters()
        T_Samples.Text = Configuration.PhantomCommonConfig.FilterStrength.ToString
        T_TargetRadius.Text = Configuration.PhantomCommonConfig.TargetRadius.ToString
    End Sub

    Private Sub UpdateGlobalParameters()
        Configuration.PhantomCommonConfig.FilterStrength = Int32.Parse(T_Samples.Text)
        Configuration.PhantomCommonConfig.TargetRadius = Int32.Parse(T_TargetRadius.Text)
    End Sub

    Private Sub FillCellOrientations()
        DGV_Cellules.Rows.Clear()
        ' Four cells share a grid row. With 9 cells, 11 / 4 = 2.75 and CInt rounds it to 3 rows,
        ' enough for indices 0 to 8 on rows 0 to 2. CInt rounds halves to even, so 6 cells gives
        ' 2.
        Dim nbRows As Integer = CInt((Configuration.PhantomCommonConfig.CellOrientation.Count + 2) / 4)
        DGV_Cellules.Rows.Add(nbRows)
        For numCell As Integer = 0 To Configuration.PhantomCommonConfig.CellOrientation.Count - 1
            ' Each cell takes a pair of columns: its 1-based number, then its orientation. Index 5
            ' lands on row 1, columns 2 and 3.
            Dim rowIndex As Integer = numCell \ 4
            Dim colIndex As Integer = (numCell Mod 4) * 2
            Dim numCellString = (numCell + 1).ToString
            DGV_Cellules.Rows(rowIndex).Cells(colIndex).Value = numCellString
            DGV_Cellules.Rows(rowIndex).Cells(colIndex + 1).Value = Configuration.PhantomCommonConfig.CellOrientation(numCell)
            ' Odd rows get a darkened copy of the column's default background, giving banded rows.
            If rowIndex Mod 2 = 1 Then
                Dim alternateColor As Color = GenerateAlternateColor(DGV_Cellules.Columns(colIndex).DefaultCellStyle.BackColor)
                DGV_Cellules.Rows(rowIndex).Cells(colIndex).Style.BackColor = alternateColor
                DGV_Cellules.Rows(rowIndex).Cells(colIndex + 1).Style.BackColor = alternateColor
            End If
        Next

    End Sub

    Private Sub UpdateCellOrientations()
        For numCell As Integer = 0 To Configuration.PhantomCommonConfig.CellOrientation.Count - 1
            Dim rowIndex As Integer = numCell \ 4
            Dim colIndex As Integer = (numCell Mod 4) * 2
            ' Reads back through the same row/column mapping used by FillCellOrientations. Any
            ' exception from converting the cell value propagates to B_Save_Click, which reports
            ' it and stops the save.
            Configuration.PhantomCommonConfig.CellOrientation(numCell) = DGV_Cellules.Rows(rowIndex).Cells(colIndex + 1).Value
        Next
    End Sub

    Private Sub FillHeadParameters()
        Dim nbCols As Integer = DGV_Tetes.Columns.Count
        ' The bounds are upper indices, so the array is 3 by nbCols+1. Index 0 is left as the
        ' empty Color, so even bands keep their inherited background. Index 1 holds the darkened
        ' shade.
        Dim colorBuffer(2, nbCols) As Color
        For colIndex As Integer = 0 To nbCols - 1
            colorBuffer(1, colIndex) = GenerateAlternateColor(DGV_Tetes.Columns(colIndex).DefaultCellStyle.BackColor)
        Next

        DGV_Tetes.Rows.Clear()

        ' Each head's configurations become consecutive rows. Only the first row of a head shows
        ' its type and editable laser values.
        For Each uneTete In HitSystem.Instance.TetesMap.Values
            Dim hasHeadContent = True
            For Each conf In Configuration.PhantomCommonConfig.GetHeadConfiguration(uneTete.RailAdr)
                Dim rowIndex As Integer = DGV_Tetes.Rows.Add()
                'Partie Tete
                If hasHeadContent Then
                    DGV_Tetes.Rows(rowIndex).Cells(0).Value = uneTete.TypeTete
                End If
                ' Shows Rotation when the configuration's tilt address equals the head's phi
                ' address, and Tilt otherwise. IIf evaluates both message lookups either way.
                DGV_Tetes.Rows(rowIndex).Cells(1).Value = IIf(conf.TiltAddr = uneTete.PhiAdr, WelviMex.Properties.Messages.EnumMot_Rotation, WelviMex.Properties.Messages.EnumMot_Tilt)
                'Partie Cellule
                DGV_Tetes.Rows(rowIndex).Cells(2).Value = conf.Channel1
                ' Typing the cell makes the grid parse edits as numbers. Input that cannot be
                ' parsed raises DataError instead of being stored.
                DGV_Tetes.Rows(rowIndex).Cells(2).ValueType = GetType(Integer)
                DGV_Tetes.Rows(rowIndex).Cells(3).Value = conf.Channel2
                DGV_Tetes.Rows(rowIndex).Cells(3).ValueType = GetType(Integer)
                DGV_Tetes.Rows(rowIndex).Cells(4).Value = conf.CellsDist
                DGV_Tetes.Rows(rowIndex).Cells(4).ValueType = GetType(Double)
                DGV_Tetes.Rows(rowIndex).Cells(5).Value = conf.CellDeport
                DGV_Tetes.Rows(rowIndex).Cells(5).ValueType = GetType(Double)
                'Partie LaserPointer
                If hasHeadContent Then
                    DGV_Tetes.Rows(rowIndex).Cells(7).Value = conf.LaserYaw
                    DGV_Tetes.Rows(rowIndex).Cells(7).ValueType = GetType(Double)
                    DGV_Tetes.Rows(rowIndex).Cells(8).Value = conf.Focus
                    DGV_Tetes.Rows(rowIndex).Cells(8).ValueType = GetType(Double)
                Else
                    ' The read-only state doubles as the marker that UpdateHeadParameters checks,
                    ' so these rows never write yaw or focus.
                    DGV_Tetes.Rows(rowIndex).Cells(7).ReadOnly = True
                    DGV_Tetes.Rows(rowIndex).Cells(8).ReadOnly = True
                End If
                For colIndex As Integer = 0 To nbCols - 1
                    ' Bands alternate every two rows, independent of head boundaries: rows 0 and 1
                    ' use index 0, rows 2 and 3 use index 1, rows 4 and 5 use index 0 again.
                    Dim colorIndex As Integer = (rowIndex \ 2) Mod 2
                    DGV_Tetes.Rows(rowIndex).Cells(colIndex).Style.BackColor = colorBuffer(colorIndex, colIndex)
                Next
                'La partie Tete des lignes suiavnte est vide, c'est juste une facon de compter le nombre de lignes de cette tete
                hasHeadContent = False
            Next

        Next

    End Sub

    Private Sub UpdateHeadParameters()
        ' Row counter that relies on TetesMap and GetHeadConfiguration enumerating in the same
        ' order and with the same counts as they did in FillHeadParameters.
        Dim index As Integer = 0
        For Each uneTete In HitSystem.Instance.TetesMap.Values
            For Each conf In Configuration.PhantomCommonConfig.GetHeadConfiguration(uneTete.RailAdr)
                ' Cell values are assigned straight to the configuration. A conversion failure
                ' throws to B_Save_Click.
                conf.Channel1 = DGV_Tetes.Rows(index).Cells(2).Value
                conf.Channel2 = DGV_Tetes.Rows(index).Cells(3).Value
                conf.CellsDist = DGV_Tetes.Rows(index).Cells(4).Value
                conf.CellDeport = DGV_Tetes.Rows(index).Cells(5).Value
                ' A head's other rows leave yaw and focus empty and read-only, so their stored values stay.
                If Not DGV_Tetes.Rows(index).Cells(7).ReadOnly Then
                    conf.LaserYaw = DGV_Tetes.Rows(index).Cells(7).Value
                    conf.Focus = DGV_Tetes.Rows(index).Cells(8).Value
                End If
                index += 1
            Next
        Next
    End Sub

    Private Sub IHM_ConfiguratonFantome_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        FillGlobalParameters()
        FillCellOrientations()
        FillHeadParameters()


        ' Non-super users see only the head type and the laser columns. The global and cell group
        ' boxes are hidden as well.
        Dim isAdmin = ServiceFactory.Instance.CreateUtilisateurService().isSuperUser
        GB_parametresGlobaux.Visible = isAdmin
        GB_Cells.Visible = isAdmin
        DGV_Tetes.Columns(1).Visible = isAdmin
        DGV_Tetes.Columns(2).Visible = isAdmin
        DGV_Tetes.Columns(3).Visible = isAdmin
        DGV_Tetes.Columns(4).Visible = isAdmin
        DGV_Tetes.Columns(5).Visible = isAdmin
        DGV_Tetes.Columns(6).Visible = isAdmin
        ' Design sizes are in pixels at 96 DPI. At 144 DPI the scale is 1.5, so the admin width
        ' 1071 becomes 1606.5, which CInt rounds to 1606.
        Dim dpiScale = CreateGraphics().DpiX / 96
        Width = CInt(dpiScale * IIf(isAdmin, 1071, 320))
        DGV_Tetes.Width = CInt(dpiScale * IIf(isAdmin, 559, 269))
        GB_Tetes.Width = CInt(dpiScale * IIf(isAdmin, 581, 291))
        CenterToScreen()
        ' Undoes the flag raised by the change events fired during the Fill calls above.
        HasContentChanged = False
    End Sub

    ''' <summary>
    ''' Scales each channel to nine tenths with integer division, so 255 becomes 2295 \ 10 = 229.
    ''' The result is built without the source alpha, so it is opaque.
    ''' </summary>
    Private Function GenerateAlternateColor(color As Color) As Color
        Dim red As Integer = (color.R * 9) \ 10
        Dim green As Integer = (color.G * 9) \ 10
        Dim blue As Integer = (color.B * 9) \ 10
        Return Color.FromArgb(red, green, blue)
    End Function

    Private Sub DGV_Tetes_DataError(sender As System.Object, e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DGV_Tetes.DataError
        ' Raised, for example, when text in an Integer- or Double-typed cell cannot be parsed.
        MsgBox(My.Resources.Messages.Alert_FormatIncorect, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
    End Sub

    Private Sub B_Quitter_Click(sender As System.Object, e As System.EventArgs) Handles B_Quitter.Click
        Dim quit As Boolean = True
        If HasContentChanged Then
            ' Answering Yes closes the form and discards the unsaved edits. No keeps the form
            ' open.
            Dim resp As MsgBoxResult = MsgBox(My.Resources.Messages.Alert_Attentionvousnavezpassauvegarderlaconfigurationdufantome, MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Resources.Messages.Alert_Confirmation)
            quit = MsgBoxResult.Yes.Equals(resp)
        End If
        If quit Then
            Close()
        End If
    End Sub

    Private Sub B_Save_Click(sender As System.Object, e As System.EventArgs) Handles B_Save.Click
        Try 'Parsing Setting
            ' Each stage writes directly into the shared configuration object. If a later stage
            ' fails, the values from earlier stages are already changed in memory, but nothing is
            ' persisted.
            UpdateGlobalParameters()
        Catch ex As Exception
            MsgBox(My.Resources.Messages.Alert_ImpossibleDeConvertirLesParametresGlobaux, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
            Exit Sub
        End Try
        Try 'Parsing cell orientation
            UpdateCellOrientations()
        Catch ex As Exception
            MsgBox(My.Resources.Messages.Alert_ImpossibleDeConvertirLesOrientationsDeCellule, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
            Exit Sub
        End Try
        Try 'Parsing Head parameters
            UpdateHeadParameters()
        Catch ex As Exception
            MsgBox(My.Resources.Messages.Alert_ImpossibleDeConvertirLesParametresSpecifiquesAuxTetes, MsgBoxStyle.Critical, My.Resources.Messages.Alert_Error)
            Exit Sub
        End Try

        ' Reached only when all three stages succeed. Only then is the flag cleared.
        Configuration.SauvegardeConfigurationFantome()
        HasContentChanged = False
        MsgBox(My.Resources.Messages.Alert_Laconfigurationdufantomeaeteenregistre, MsgBoxStyle.Information)
    End Sub

    Private Sub DGV_Tetes_CellValueChanged(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGV_Tetes.CellValueChanged
        ' All four change handlers below only mark the form dirty. None of them validates input.
        HasContentChanged = True
    End Sub

    Private Sub DGV_Cellules_CellValueChanged(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGV_Cellules.CellValueChanged
        HasContentChanged = True
    End Sub

    Private Sub T_Samples_TextChanged(sender As System.Object, e As System.EventArgs) Handles T_Samples.TextChanged
        HasContentChanged = True
    End Sub

    Private Sub T_TargetRadius_TextChanged(sender As System.Object, e As System.EventArgs) Handles T_TargetRadius.TextChanged
        HasContentChanged = True
    End Sub
End Class
