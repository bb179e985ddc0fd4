''' <summary>Determines whether the JavaScript API is enabled. URL parameter: enablejsapi.</summary>
Public NotInheritable Class JavaScriptAPIParameter
    Inherits VideoParameter

    Public Shared ReadOnly Disabled As New JavaScriptAPIParameter("0")
    Public Shared ReadOnly Enabled As New JavaScriptAPIParameter("1")

    Private Sub New(urlValue As String)
        MyBase.New("enablejsapi", urlValue)
    End Sub

End Class
