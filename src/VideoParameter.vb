Imports System.ComponentModel
Imports System.Reflection

''' <summary>
''' Base for the player option types. Each type has one Public Shared ReadOnly instance for
''' each of its values, so values are compared with Is; the first one declared is the default.
''' </summary>
<TypeConverter(GetType(VideoParameterConverter))> _
Public MustInherit Class VideoParameter

    Private _UrlName As String
    Private _UrlValue As String

    Protected Sub New(urlName As String, urlValue As String)
        _UrlName = urlName
        _UrlValue = urlValue
    End Sub

    ''' <summary>
    ''' The query-string pair for this value. When the URL value equals defaultValue the key is
    ''' empty, so ParameterCollection.Add drops the pair.
    ''' </summary>
    Public Function CreateNameValuePair(defaultValue As String) As KeyValuePair(Of String, String)
        If _UrlValue = defaultValue Then
            Return New KeyValuePair(Of String, String)(Nothing, Nothing)
        End If
        Return New KeyValuePair(Of String, String)(_UrlName, _UrlValue)
    End Function

    ''' <summary>
    ''' The name of the shared field that holds this instance, as written in markup.
    ''' </summary>
    Public Overrides Function ToString() As String
        For Each field As FieldInfo In Me.GetType().GetFields(BindingFlags.Public Or BindingFlags.Static)
            If field.GetValue(Nothing) Is Me Then
                Return field.Name
            End If
        Next
        Return MyBase.ToString()
    End Function

End Class

''' <summary>
''' Converts between a value's name and its shared instance, for markup, DefaultValue attributes
''' and view state; a name read back always gives the same instance.
''' </summary>
Public Class VideoParameterConverter
    Inherits TypeConverter

    Private _Type As Type

    Public Sub New(type As Type)
        _Type = type
    End Sub

    Public Overrides Function CanConvertFrom(context As ITypeDescriptorContext, sourceType As Type) As Boolean
        Return sourceType Is GetType(String) OrElse MyBase.CanConvertFrom(context, sourceType)
    End Function

    Public Overrides Function ConvertFrom(context As ITypeDescriptorContext, culture As Globalization.CultureInfo, value As Object) As Object
        Dim name As String = TryCast(value, String)
        If name Is Nothing Then
            Return MyBase.ConvertFrom(context, culture, value)
        End If
        Dim field As FieldInfo = _Type.GetField(name.Trim(), BindingFlags.Public Or BindingFlags.Static Or BindingFlags.IgnoreCase)
        If field Is Nothing Then
            Throw New FormatException(String.Format("'{0}' is not a value of {1}.", name, _Type.Name))
        End If
        Return field.GetValue(Nothing)
    End Function

End Class
