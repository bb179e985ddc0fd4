''' <summary>Specifies the colour of the player's progress bar. URL parameter: color.</summary>
Public NotInheritable Class ProgressBarColorParameter
    Inherits VideoParameter

    Public Shared ReadOnly Red As New ProgressBarColorParameter("red")
    Public Shared ReadOnly White As New ProgressBarColorParameter("white")

    Private Sub New(urlValue As String)
        MyBase.New("color", urlValue)
    End Sub

End Class
