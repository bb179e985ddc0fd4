''' <summary>Determines whether the video title and uploader are shown. URL parameter: showinfo.</summary>
Public NotInheritable Class InfoVisibilityParameter
    Inherits VideoParameter

    Public Shared ReadOnly Show As New InfoVisibilityParameter("1")
    Public Shared ReadOnly Hide As New InfoVisibilityParameter("0")

    Private Sub New(urlValue As String)
        MyBase.New("showinfo", urlValue)
    End Sub

End Class
