''' <summary>Determines whether video annotations are shown. URL parameter: iv_load_policy.</summary>
Public NotInheritable Class AnnotationsParameter
    Inherits VideoParameter

    Public Shared ReadOnly Show As New AnnotationsParameter("1")
    Public Shared ReadOnly Hide As New AnnotationsParameter("3")

    Private Sub New(urlValue As String)
        MyBase.New("iv_load_policy", urlValue)
    End Sub

End Class
