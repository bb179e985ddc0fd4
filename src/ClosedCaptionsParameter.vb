''' <summary>Determines whether closed captions are shown regardless of the user's preference. URL parameter: cc_load_policy.</summary>
Public NotInheritable Class ClosedCaptionsParameter
    Inherits VideoParameter

    Public Shared ReadOnly UserPreference As New ClosedCaptionsParameter("0")
    Public Shared ReadOnly Show As New ClosedCaptionsParameter("1")

    Private Sub New(urlValue As String)
        MyBase.New("cc_load_policy", urlValue)
    End Sub

End Class
