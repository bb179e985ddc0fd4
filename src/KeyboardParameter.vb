''' <summary>Determines whether the keyboard controls work. URL parameter: disablekb.</summary>
Public NotInheritable Class KeyboardParameter
    Inherits VideoParameter

    Public Shared ReadOnly Enabled As New KeyboardParameter("0")
    Public Shared ReadOnly Disabled As New KeyboardParameter("1")

    Private Sub New(urlValue As String)
        MyBase.New("disablekb", urlValue)
    End Sub

End Class
