''' <summary>Determines whether related videos are loaded once playback starts. URL parameter: rel.</summary>
Public NotInheritable Class LoadRelatedVideosParameter
    Inherits VideoParameter

    Public Shared ReadOnly Yes As New LoadRelatedVideosParameter("1")
    Public Shared ReadOnly No As New LoadRelatedVideosParameter("0")

    Private Sub New(urlValue As String)
        MyBase.New("rel", urlValue)
    End Sub

End Class
