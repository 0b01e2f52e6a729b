''' <summary>
''' Form exposing its LB_Message label's text through the Message property.
''' </summary>
Public Class PopupAttente
    Public Property Message As String
        Get
            Return LB_Message.Text
        End Get
        Set(value As String)
            LB_Message.Text = value
        End Set
    End Property
End Class
