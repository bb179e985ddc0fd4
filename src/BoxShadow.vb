Imports System.ComponentModel
Imports System.Drawing
Imports System.Globalization
Imports System.Web.UI.WebControls

''' <summary>
''' A shadow as the box-shadow CSS property describes it. Its text is
''' "[inset] x y [blur [spread]] [colour]".
''' </summary>
<TypeConverter(GetType(BoxShadowConverter))> _
Public Structure BoxShadow

    Public Shared ReadOnly Empty As New BoxShadow()

    Private _Inset As Boolean
    Private _OffsetX As Unit
    Private _OffsetY As Unit
    Private _Blur As Unit
    Private _Spread As Unit
    Private _Color As Color

    ''' <summary>
    ''' Nothing for a Unit gives Unit.Empty and for a Color gives Color.Empty, so leaving out blur,
    ''' spread or colour stores the empty value that ToString later drops; nothing here checks the
    ''' values.
    ''' </summary>
    Public Sub New(offsetX As Unit, offsetY As Unit, Optional blur As Unit = Nothing, Optional spread As Unit = Nothing, Optional color As Color = Nothing, Optional inset As Boolean = False)
        _OffsetX = offsetX
        _OffsetY = offsetY
        _Blur = blur
        _Spread = spread
        _Color = color
        _Inset = inset
    End Sub

    ''' <summary>
    ''' True only when every field, inset included, is at its default, so BoxShadow(Unit.Empty,
    ''' Unit.Empty) counts as empty but a shadow of Unit.Pixel(0) offsets does not, since a pixel
    ''' zero is not Unit.Empty.
    ''' </summary>
    Public ReadOnly Property IsEmpty As Boolean
        Get
            Return Me = Empty
        End Get
    End Property

    ''' <summary>
    ''' The shadow's text, lengths written with provider; blur and spread are left out when
    ''' not set. With css the colour is written as #rrggbb, otherwise by name where it has one.
    ''' </summary>
    Public Overloads Function ToString(format As String, provider As IFormatProvider, css As Boolean) As String
        ' Trailing empty lengths are trimmed, but the two offsets always stay: with blur and
        ' spread unset only "x y" is written, while an unset blur before a set spread is kept and
        ' written as "0" so the spread stays in fourth place.
        Dim lengths As New List(Of Unit) From {_OffsetX, _OffsetY, _Blur, _Spread}
        While lengths.Count > 2 AndAlso lengths(lengths.Count - 1).IsEmpty
            lengths.RemoveAt(lengths.Count - 1)
        End While
        Dim parts As New List(Of String)
        If _Inset Then
            parts.Add("inset")
        End If
        For Each length As Unit In lengths
            parts.Add(If(length.IsEmpty, "0", length.ToString(provider)))
        Next
        If Not _Color.IsEmpty Then
            ' The css form is lowercase hex from the RGB bytes alone, so alpha is lost: Red gives
            ' #ff0000, as the style tests expect.
            parts.Add(If(css, String.Format("#{0:x2}{1:x2}{2:x2}", _Color.R, _Color.G, _Color.B), ColorTranslator.ToHtml(_Color)))
        End If
        Return String.Join(" ", parts)
    End Function

    Public Shared Operator =(a As BoxShadow, b As BoxShadow) As Boolean
        Return a._Inset = b._Inset AndAlso a._OffsetX = b._OffsetX AndAlso a._OffsetY = b._OffsetY AndAlso a._Blur = b._Blur AndAlso a._Spread = b._Spread AndAlso a._Color = b._Color
    End Operator

    Public Shared Operator <>(a As BoxShadow, b As BoxShadow) As Boolean
        Return Not a = b
    End Operator

    Public Overrides Function Equals(obj As Object) As Boolean
        Return TypeOf obj Is BoxShadow AndAlso Me = DirectCast(obj, BoxShadow)
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return _OffsetX.GetHashCode() Xor _OffsetY.GetHashCode() Xor _Blur.GetHashCode() Xor _Spread.GetHashCode() Xor _Color.GetHashCode()
    End Function

End Structure

''' <summary>
''' Converts a BoxShadow from and to its text, for markup, DefaultValue attributes and view
''' state. An empty text is BoxShadow.Empty.
''' </summary>
Public Class BoxShadowConverter
    Inherits TypeConverter

    Public Overrides Function CanConvertFrom(context As ITypeDescriptorContext, sourceType As Type) As Boolean
        Return sourceType Is GetType(String) OrElse MyBase.CanConvertFrom(context, sourceType)
    End Function

    Public Overrides Function ConvertFrom(context As ITypeDescriptorContext, culture As CultureInfo, value As Object) As Object
        Dim text As String = TryCast(value, String)
        If text Is Nothing Then
            Return MyBase.ConvertFrom(context, culture, value)
        End If
        ' Splitting on an empty separator array splits on any whitespace, and RemoveEmptyEntries
        ' makes runs of spaces and a blank text harmless.
        Dim parts As New Queue(Of String)(text.Split(New Char() {}, StringSplitOptions.RemoveEmptyEntries))
        If parts.Count = 0 Then
            Return BoxShadow.Empty
        End If
        ' Inset is only recognised as the first token; anywhere else it starts with a letter and
        ' is read as a colour.
        Dim inset As Boolean = String.Equals(parts.Peek(), "inset", StringComparison.OrdinalIgnoreCase)
        If inset Then
            parts.Dequeue()
        End If
        ' Lengths start with a digit, a sign or a point; a colour with a letter or #.
        Dim lengths As New List(Of Unit)
        ' Takes at most four length tokens, stopping at the first one that begins with a letter or
        ' #, so "4px 4px 10px #888888" gives three lengths and leaves the colour in the queue.
        While parts.Count > 0 AndAlso lengths.Count < 4 AndAlso Not (Char.IsLetter(parts.Peek()(0)) OrElse parts.Peek()(0) = "#"c)
            lengths.Add(Unit.Parse(parts.Dequeue(), culture))
        End While
        Dim color As Color = Color.Empty
        If parts.Count > 0 Then
            ' Only the next token is read as a colour; anything left after it fails the check
            ' below.
            color = ColorTranslator.FromHtml(parts.Dequeue())
        End If
        ' Fewer than two lengths ("1px") or a token after the colour ("1px 2px red 3px") is not a
        ' shadow.
        If lengths.Count < 2 OrElse parts.Count > 0 Then
            Throw New FormatException(String.Format("'{0}' is not a shadow: [inset] x y [blur [spread]] [colour].", text))
        End If
        ' Padding with two empties makes indexes 2 and 3 exist for one-or-two-length texts, and
        ' the empties are what ToString leaves out, so "1px 2px" reads back as "1px 2px".
        lengths.AddRange({Unit.Empty, Unit.Empty})
        Return New BoxShadow(lengths(0), lengths(1), lengths(2), lengths(3), color, inset)
    End Function

    Public Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As CultureInfo, value As Object, destinationType As Type) As Object
        If destinationType Is GetType(String) AndAlso TypeOf value Is BoxShadow Then
            ' The non-css form keeps colour names, so markup text written as "Red" reads back as
            ' "Red": "inset 1px 2px 0 3em Red" becomes "inset 1px 2px 0px 3em Red", the parsed 0
            ' now being a pixel length.
            Return DirectCast(value, BoxShadow).ToString(Nothing, culture, False)
        End If
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function

End Class
