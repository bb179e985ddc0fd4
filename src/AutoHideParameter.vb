''' <summary>Determines which parts of the player hide once the video starts playing. URL parameter: autohide.</summary>
Public NotInheritable Class AutoHideParameter
    Inherits VideoParameter

    Public Shared ReadOnly Controls As New AutoHideParameter("2")
    Public Shared ReadOnly All As New AutoHideParameter("1")
    Public Shared ReadOnly None As New AutoHideParameter("0")

    Private Sub New(urlValue As String)
        MyBase.New("autohide", urlValue)
    End Sub

End Class
