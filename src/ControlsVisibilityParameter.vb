''' <summary>Determines whether the player controls are shown. URL parameter: controls.</summary>
Public NotInheritable Class ControlsVisibilityParameter
    Inherits VideoParameter

    Public Shared ReadOnly Show As New ControlsVisibilityParameter("1")
    Public Shared ReadOnly Hide As New ControlsVisibilityParameter("0")

    Private Sub New(urlValue As String)
        MyBase.New("controls", urlValue)
    End Sub

End Class
