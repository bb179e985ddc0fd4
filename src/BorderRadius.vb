Imports System.ComponentModel
Imports System.Globalization
Imports System.Web.UI.WebControls

''' <summary>
''' The radii of the four corners of a border, in CSS order: top-left, top-right, bottom-right,
''' bottom-left. Its text is 1 to 4 lengths, expanded as CSS does: "8px 4px" is 8px top-left
''' and bottom-right, 4px the others.
''' </summary>
<TypeConverter(GetType(BorderRadiusConverter))> _
Public Structure BorderRadius

    Public Shared ReadOnly Empty As New BorderRadius()

    Private _TopLeft As Unit
    Private _TopRight As Unit
    Private _BottomRight As Unit
    Private _BottomLeft As Unit

    ''' <summary>
    ''' Takes 1 to 4 radii, as the border-radius CSS property does.
    ''' </summary>
    Public Sub New(ParamArray radii As Unit())
        If radii Is Nothing OrElse radii.Length < 1 OrElse radii.Length > 4 Then
            Throw New ArgumentException("Between 1 and 4 radii are required.", "radii")
        End If
        Dim n As Integer = radii.Length
        _TopLeft = radii(0)
        _TopRight = radii(If(n > 1, 1, 0))
        _BottomRight = radii(If(n > 2, 2, 0))
        _BottomLeft = radii(If(n > 3, 3, If(n > 1, 1, 0)))
    End Sub

    Public ReadOnly Property IsEmpty As Boolean
        Get
            Return Me = Empty
        End Get
    End Property

    ''' <summary>
    ''' The shortest CSS text of the four radii, lengths written with provider. The text is the
    ''' same whether or not css is set; css is there for BoxShadow's sake.
    ''' </summary>
    Public Overloads Function ToString(format As String, provider As IFormatProvider, css As Boolean) As String
        Dim radii As Unit() = {_TopLeft, _TopRight, _BottomRight, _BottomLeft}
        Dim count As Integer = 4
        If _BottomLeft = _TopRight Then
            count = 3
            If _BottomRight = _TopLeft Then
                count = 2
                If _TopRight = _TopLeft Then
                    count = 1
                End If
            End If
        End If
        Dim texts(count - 1) As String
        For i As Integer = 0 To count - 1
            texts(i) = radii(i).ToString(provider)
        Next
        Return String.Join(" ", texts)
    End Function

    Public Shared Operator =(a As BorderRadius, b As BorderRadius) As Boolean
        Return a._TopLeft = b._TopLeft AndAlso a._TopRight = b._TopRight AndAlso a._BottomRight = b._BottomRight AndAlso a._BottomLeft = b._BottomLeft
    End Operator

    Public Shared Operator <>(a As BorderRadius, b As BorderRadius) As Boolean
        Return Not a = b
    End Operator

    Public Overrides Function Equals(obj As Object) As Boolean
        Return TypeOf obj Is BorderRadius AndAlso Me = DirectCast(obj, BorderRadius)
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return _TopLeft.GetHashCode() Xor _TopRight.GetHashCode() Xor _BottomRight.GetHashCode() Xor _BottomLeft.GetHashCode()
    End Function

End Structure

''' <summary>
''' Converts a BorderRadius from and to its text, for markup, DefaultValue attributes and view
''' state. An empty text is BorderRadius.Empty.
''' </summary>
Public Class BorderRadiusConverter
    Inherits TypeConverter

    Public Overrides Function CanConvertFrom(context As ITypeDescriptorContext, sourceType As Type) As Boolean
        Return sourceType Is GetType(String) OrElse MyBase.CanConvertFrom(context, sourceType)
    End Function

    Public Overrides Function ConvertFrom(context As ITypeDescriptorContext, culture As CultureInfo, value As Object) As Object
        Dim text As String = TryCast(value, String)
        If text Is Nothing Then
            Return MyBase.ConvertFrom(context, culture, value)
        End If
        Dim parts As String() = text.Split(New Char() {}, StringSplitOptions.RemoveEmptyEntries)
        If parts.Length = 0 Then
            Return BorderRadius.Empty
        End If
        Dim radii(parts.Length - 1) As Unit
        For i As Integer = 0 To parts.Length - 1
            radii(i) = Unit.Parse(parts(i), culture)
        Next
        Return New BorderRadius(radii)
    End Function

    Public Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As CultureInfo, value As Object, destinationType As Type) As Object
        If destinationType Is GetType(String) AndAlso TypeOf value Is BorderRadius Then
            Return DirectCast(value, BorderRadius).ToString(Nothing, culture, False)
        End If
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function

End Class
