''' <summary>Determines whether the video starts playing when the player loads. URL parameter: autoplay.</summary>
Public NotInheritable Class AutoPlayParameter
    Inherits VideoParameter

    Public Shared ReadOnly No As New AutoPlayParameter("0")
    Public Shared ReadOnly Yes As New AutoPlayParameter("1")

    Private Sub New(urlValue As String)
        MyBase.New("autoplay", urlValue)
    End Sub

End Class
