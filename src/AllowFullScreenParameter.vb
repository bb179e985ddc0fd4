''' <summary>Determines whether the player shows the full-screen button. URL parameter: fs.</summary>
Public NotInheritable Class AllowFullScreenParameter
    Inherits VideoParameter

    Public Shared ReadOnly Yes As New AllowFullScreenParameter("1", "true")
    Public Shared ReadOnly No As New AllowFullScreenParameter("0", "false")

    Private _Value As String

    Private Sub New(urlValue As String, value As String)
        MyBase.New("fs", urlValue)
        _Value = value
    End Sub

    ''' <summary>
    ''' The value of the Flash object's allowFullScreen param: true or false. The URL carries 1 or 0.
    ''' </summary>
    Public ReadOnly Property Value As String
        Get
            Return _Value
        End Get
    End Property

End Class
