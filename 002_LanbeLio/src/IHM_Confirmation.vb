''' <summary>
''' Confirmation dialog that takes its title from the message resources when it loads and closes
''' when its OK button is clicked; a private helper closes it through Invoke when called from a
''' thread other than the one that owns the form.
''' </summary>
Public Class IHM_Confirmation

    Private Delegate Sub MyDelSub()

    Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub

    Private Sub IHM_Confirmation_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        Text = My.Resources.Messages.Alert_Confirmation
    End Sub

    Private Sub OnInvokeRequired()
        Close()
    End Sub

    Private Sub closeMe()
        If InvokeRequired Then
            Dim mySub As New MyDelSub(AddressOf OnInvokeRequired)
            Invoke(mySub)
        Else
            Close()
        End If
    End Sub

    Private Sub Btn_ok_Click(sender As System.Object, e As System.EventArgs) Handles Btn_ok.Click

        Close()

    End Sub
End Class
