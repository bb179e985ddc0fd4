' Renders the video as a Flash object tag carrying type and data, with param children for the
' movie URL and the full-screen setting. When EncloseInDiv is set, the object is a child
' HtmlGenericControl inside the base tag, with the control's Width and Height copied into its
' style. Otherwise the control's own tag is the object and the params are added straight to its
' own Controls.
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

<ToolboxData("<{0}:YTObjectEaze runat=server></{0}:YTObjectEaze>")> _
Public Class YTObjectEaze
    Inherits YTEazeBase

    ''' <summary>
    ''' A bare object tag carries type, data and style itself; an enclosed one is a child control
    ''' inside the div.
    ''' </summary>
    Protected Overrides ReadOnly Property TagKey() As System.Web.UI.HtmlTextWriterTag
        Get
            If EncloseInDiv Then
                Return MyBase.TagKey
            Else
                Return HtmlTextWriterTag.[Object]
            End If
        End Get
    End Property

    Protected Overrides Sub AddAttributesToRender(ByVal writer As System.Web.UI.HtmlTextWriter)
        ' Bare mode puts type and data on the control's own tag. The enclosed object carries them
        ' as attributes of its child control instead.
        If Not EncloseInDiv Then
            writer.AddAttribute("type", "application/x-shockwave-flash")
            writer.AddAttribute("data", VideoUrl)
        End If
        MyBase.AddAttributesToRender(writer)
    End Sub


    Protected Overrides Sub CreateChildControls()
        ' Clearing first keeps repeated calls from adding duplicate objects or params.
        MyBase.Controls.Clear()
        If EncloseInDiv Then
            Dim obj As HtmlGenericControl = New HtmlGenericControl("object")
            obj.Attributes.Add("type", "application/x-shockwave-flash")
            obj.Attributes.Add("data", VideoUrl)
            obj.Style.Add(HtmlTextWriterStyle.Width, Width.ToString(Globalization.CultureInfo.InvariantCulture))
            obj.Style.Add(HtmlTextWriterStyle.Height, Height.ToString(Globalization.CultureInfo.InvariantCulture))
            AddObjectParams(obj.Controls)
            Me.Controls.Add(obj)
        Else
            AddObjectParams(MyBase.Controls)
        End If
    End Sub

    Private Sub AddObjectParams(controls As ControlCollection)
        ' Both params are added in both modes, movie first, and allowFullScreen takes the
        ' parameter's Value text.
        controls.Add(New Param("movie", VideoUrl))
        controls.Add(New Param("allowFullScreen", AllowFullScreen.Value))
    End Sub

    Private Class Param
        Inherits Control

        Private _Name As String
        Private _Value As String

        Public Sub New(name As String, value As String)
            _Name = name
            _Value = value
        End Sub

        Public Overrides Sub RenderControl(ByVal writer As HtmlTextWriter)
            writer.WriteBeginTag("param")
            writer.WriteAttribute("name", _Name)
            writer.WriteAttribute("value", _Value)
            ' The tag is closed by hand because WriteBeginTag leaves it open. The base call then
            ' renders any children, and none are added to a Param here.
            writer.Write(" />")
            MyBase.RenderControl(writer)
        End Sub

    End Class

End Class
