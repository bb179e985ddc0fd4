''' <summary>Determines whether playback starts again at the end. URL parameter: loop.</summary>
Public NotInheritable Class PlayBehaviourParameter
    Inherits VideoParameter

    Public Shared ReadOnly PlayOnce As New PlayBehaviourParameter("0")
    Public Shared ReadOnly [Loop] As New PlayBehaviourParameter("1")

    Private Sub New(urlValue As String)
        MyBase.New("loop", urlValue)
    End Sub

End Class
