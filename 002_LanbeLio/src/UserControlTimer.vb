''' <summary>
''' Panel of preset timer buttons that reports the chosen value through SetTimerValue.
''' </summary>
Public Class UserControlTimer

    ' *********************************************************************************
    '  EVENTO PERSONALIZADO
    Public Event SetTimerValue(timerValue As Integer)


    ' *********************************************************************************
    '   CONSTRUCTOR DEL CONTROL: Incluimos la llamada a la función de DPI Scaling 
    Public Sub New()
        ' Inicializa los componentes diseñados
        InitializeComponent()

        ' Llamada al ajuste responsivo 
        ConfigureDpiScaling()
    End Sub


    ' *********************************************************************************
    '   LÓGICA DE ESCALADO DPI
    Private Sub ConfigureDpiScaling()
        ' Tamaños Base Lógicos (96 DPI)
        ' Se multiplican por el factor de escala (dpiScaleFactor) y se convierten a Integer
        ' para obtener el tamaño final en píxeles que Windows necesita para esa pantalla.

        Dim baseButtonHeight As Integer
        Dim baseButtonWidth As Integer
        Dim dpiScaleFactor As Single
        Dim buttonHeight As Integer
        Dim buttonWidth As Integer
        Dim newFontSize As Single

        Try
            ' Obtiene el factor de escala de la pantalla actual (ej. 1.25, 1.5, 2.0)
            Using graph As Graphics = Me.CreateGraphics()
                ' Scale factor relative to the 96 DPI baseline, e.g. 144 DPI gives 1.5 and 120 DPI
                ' gives 1.25.
                dpiScaleFactor = graph.DpiX / 96.0F

                ' Only enlarges: at 96 DPI or below, the designer sizes and font are left
                ' untouched.
                If dpiScaleFactor > 1.0F Then
                    ' --- 1. Escalado de Tamaño Físico de Elementos ---
                    baseButtonHeight = 25
                    baseButtonWidth = 60

                    ' CInt rounds to the nearest integer, e.g. at 1.25 the height is 31 (31.25)
                    ' and the width 75; every button gets the same size, whatever the designer
                    ' set.
                    buttonHeight = CInt(baseButtonHeight * dpiScaleFactor)
                    buttonWidth = CInt(baseButtonWidth * dpiScaleFactor)

                    ' Recorremos los controles dentro del GroupBox
                    For Each ctrl As Control In Me.Gb_timer.Controls
                        ' Only buttons are resized; any other control added to the group box keeps
                        ' its size.
                        If TypeOf ctrl Is Button Then
                            Dim btn As Button = CType(ctrl, Button)

                            ' Ajuste del tamaño físico
                            btn.Height = buttonHeight
                            btn.Width = buttonWidth
                        End If
                    Next

                    ' --- 2. Escalado de Fuente ---
                    newFontSize = 9.0F * dpiScaleFactor
                    ' The font is capped at 11 pt, so from about 1.22 upwards (1.25 gives 11.25)
                    ' every screen ends up with the same 11 pt text while the buttons keep
                    ' growing.
                    If newFontSize > 11.0F Then newFontSize = 11.0F

                    ' Set on the group box so the buttons inside, when they do not set their own
                    ' font, pick it up.
                    Me.Gb_timer.Font = New Font("Microsoft Sans Serif", newFontSize)

                    ' FORZAR ACTUALIZACION DEL LAYOUT (Fundamental para que los controles redimensionados se vean bien)
                    Me.PerformLayout()
                End If
            End Using

        Catch ex As Exception
        End Try
    End Sub


    ' *********************************************************************************
    ' MODIFICAR CADA UNO DE LOS CLICK DE CADA BOTON 
    ' esta funcion debemos dejarla para que no nos salga error en la instancia                    
    Private Sub Bt_2_Click(sender As Object, e As EventArgs) Handles Bt_2.Click
        ' The host is notified before the styles change. Each click handler sets its own button to
        ' Flat and every other one to Standard, so at most one button looks selected; a new button
        ' must be reset in every handler.
        RaiseEvent SetTimerValue(2)

        ' Restablecer el estilo predeterminado de los botones
        B_30.FlatStyle = FlatStyle.Standard
        B_25.FlatStyle = FlatStyle.Standard
        Bt_20.FlatStyle = FlatStyle.Standard
        Bt_15.FlatStyle = FlatStyle.Standard
        Bt_10.FlatStyle = FlatStyle.Standard
        Bt_5.FlatStyle = FlatStyle.Standard

        ' Marcar el botón Bt_2 como seleccionado
        Bt_2.FlatStyle = FlatStyle.Flat

    End Sub

    Private Sub Bt_5_Click(sender As Object, e As EventArgs) Handles Bt_5.Click
        RaiseEvent SetTimerValue(5)

        ' Restablecer el estilo predeterminado de los botones
        B_30.FlatStyle = FlatStyle.Standard
        B_25.FlatStyle = FlatStyle.Standard
        Bt_20.FlatStyle = FlatStyle.Standard
        Bt_15.FlatStyle = FlatStyle.Standard
        Bt_10.FlatStyle = FlatStyle.Standard

        ' Marcar el botón Bt_5 como seleccionado
        Bt_5.FlatStyle = FlatStyle.Flat

        Bt_2.FlatStyle = FlatStyle.Standard
    End Sub
    Private Sub Bt_10_Click(sender As Object, e As EventArgs) Handles Bt_10.Click
        RaiseEvent SetTimerValue(10)

        ' Restablecer el estilo predeterminado de los botones
        B_30.FlatStyle = FlatStyle.Standard
        B_25.FlatStyle = FlatStyle.Standard
        Bt_20.FlatStyle = FlatStyle.Standard
        Bt_15.FlatStyle = FlatStyle.Standard

        ' Marcar el botón Bt_10 como seleccionado
        Bt_10.FlatStyle = FlatStyle.Flat

        Bt_5.FlatStyle = FlatStyle.Standard
        Bt_2.FlatStyle = FlatStyle.Standard
    End Sub

    Private Sub Bt_15_Click(sender As Object, e As EventArgs) Handles Bt_15.Click
        RaiseEvent SetTimerValue(15)
        B_30.FlatStyle = FlatStyle.Standard
        B_25.FlatStyle = FlatStyle.Standard
        Bt_20.FlatStyle = FlatStyle.Standard
        ' Marcar el botón Bt_15 como seleccionado
        Bt_15.FlatStyle = FlatStyle.Flat
        Bt_10.FlatStyle = FlatStyle.Standard
        Bt_5.FlatStyle = FlatStyle.Standard
        Bt_2.FlatStyle = FlatStyle.Standard
    End Sub

    Private Sub Bt_20_Click(sender As Object, e As EventArgs) Handles Bt_20.Click
        RaiseEvent SetTimerValue(20)

        B_30.FlatStyle = FlatStyle.Standard
        B_25.FlatStyle = FlatStyle.Standard
        ' Marcar el botón Bt_20 como seleccionado
        Bt_20.FlatStyle = FlatStyle.Flat
        Bt_15.FlatStyle = FlatStyle.Standard
        Bt_10.FlatStyle = FlatStyle.Standard
        Bt_5.FlatStyle = FlatStyle.Standard
        Bt_2.FlatStyle = FlatStyle.Standard
    End Sub

    Private Sub B_25_Click(sender As Object, e As EventArgs) Handles B_25.Click
        RaiseEvent SetTimerValue(25)


        B_30.FlatStyle = FlatStyle.Standard
        ' Marcar el botón B_25 como seleccionado
        B_25.FlatStyle = FlatStyle.Flat
        ' Restablecer el estilo predeterminado de los botones
        Bt_20.FlatStyle = FlatStyle.Standard
        Bt_15.FlatStyle = FlatStyle.Standard
        Bt_10.FlatStyle = FlatStyle.Standard
        Bt_5.FlatStyle = FlatStyle.Standard
        Bt_2.FlatStyle = FlatStyle.Standard


    End Sub

    Private Sub B_30_Click(sender As Object, e As EventArgs) Handles B_30.Click
        RaiseEvent SetTimerValue(30)

        ' Marcar el botón B_30 como seleccionado
        B_30.FlatStyle = FlatStyle.Flat
        ' Restablecer el estilo predeterminado de los botones
        B_25.FlatStyle = FlatStyle.Standard
        Bt_20.FlatStyle = FlatStyle.Standard
        Bt_15.FlatStyle = FlatStyle.Standard
        Bt_10.FlatStyle = FlatStyle.Standard
        Bt_5.FlatStyle = FlatStyle.Standard
        Bt_2.FlatStyle = FlatStyle.Standard

    End Sub

    ''' <summary>
    ''' Reports 5 as the starting value once the panel loads; no button is shown as selected until
    ''' one is clicked.
    ''' </summary>
    Private Sub UserControlTimer_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RaiseEvent SetTimerValue(5)

    End Sub
End Class
