''' <summary>Determines whether the player shows the full logo. URL parameter: modestbranding.</summary>
Public NotInheritable Class BrandingParameter
    Inherits VideoParameter

    Public Shared ReadOnly Full As New BrandingParameter("0")
    Public Shared ReadOnly Modest As New BrandingParameter("1")

    Private Sub New(urlValue As String)
        MyBase.New("modestbranding", urlValue)
    End Sub

End Class
