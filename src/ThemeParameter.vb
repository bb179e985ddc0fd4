''' <summary>Specifies whether the control bar is dark or light. URL parameter: theme.</summary>
Public NotInheritable Class ThemeParameter
    Inherits VideoParameter

    Public Shared ReadOnly Dark As New ThemeParameter("dark")
    Public Shared ReadOnly Light As New ThemeParameter("light")

    Private Sub New(urlValue As String)
        MyBase.New("theme", urlValue)
    End Sub

End Class
