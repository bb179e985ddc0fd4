' Renders the video as an iframe, either as the control's own tag or, when EncloseInDiv is set, as
' a child HtmlGenericControl inside the base tag. TagKey, AddAttributesToRender, RenderContents
' and CreateChildControls all branch on EncloseInDiv. The bare iframe therefore gets its
' attributes from the writer, while the enclosed one gets them from its child control, with the
' control's Width and Height copied into its inline style. Origin joins the URL parameters only
' when it is set.
Imports System.ComponentModel
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

<ToolboxData("<{0}:YTIFrameEaze runat=server></{0}:YTIFrameEaze>")> _
Public Class YTIFrameEaze
    Inherits YTEazeBase

    ''' <summary>
    ''' A bare iframe carries src, frameborder and style itself; an enclosed one is a child
    ''' control inside the div.
    ''' </summary>
    Protected Overrides ReadOnly Property TagKey() As System.Web.UI.HtmlTextWriterTag
        Get
            If EncloseInDiv Then
                Return MyBase.TagKey
            Else
                Return HtmlTextWriterTag.Iframe
            End If
        End Get
    End Property

    Protected Overrides Sub AddAttributesToRender(ByVal writer As System.Web.UI.HtmlTextWriter)
        ' In bare mode the src and flag attributes go on the control's own tag, and the base then
        ' adds its remaining attributes.
        If Not EncloseInDiv Then
            writer.AddAttribute("src", VideoUrl)
            If AllowFullScreen Is AllowFullScreenParameter.Yes Then
                ' A Nothing value makes the writer emit the attribute name alone, with no value.
                writer.AddAttribute("allowfullscreen", Nothing)
            End If
            writer.AddAttribute("frameborder", "0")
        End If
        MyBase.AddAttributesToRender(writer)
    End Sub

    Protected Overrides Sub RenderContents(ByVal writer As System.Web.UI.HtmlTextWriter)
        ' A bare iframe renders no inner content. The enclosed form renders its child iframe
        ' through the base.
        If EncloseInDiv Then
            MyBase.RenderContents(writer)
        End If
    End Sub

    Protected Overrides Sub CreateChildControls()
        ' Clearing first keeps repeated calls from adding a second iframe.
        MyBase.Controls.Clear()
        If EncloseInDiv Then
            Dim iframe As New HtmlGenericControl("iframe")
            iframe.Attributes.Add("src", VideoUrl)
            If AllowFullScreen Is WebControls.AllowFullScreenParameter.Yes Then
                ' An attribute collection drops a Nothing value; an empty one is still written.
                iframe.Attributes.Add("allowfullscreen", String.Empty)
            End If
            iframe.Attributes.Add("frameborder", "0")
            ' The invariant culture keeps the unit text culture-neutral, so a Width of 640px is
            ' written as "640px".
            iframe.Style.Add(HtmlTextWriterStyle.Width, Width.ToString(Globalization.CultureInfo.InvariantCulture))
            iframe.Style.Add(HtmlTextWriterStyle.Height, Height.ToString(Globalization.CultureInfo.InvariantCulture))
            Me.Controls.Add(iframe)
        End If
    End Sub

    Protected Overrides Sub AddUrlParameters(args As YTEazeBase.ParameterCollection)
        MyBase.AddUrlParameters(args)
        Dim val As String = Origin
        ' An empty or Nothing Origin adds no origin parameter. When one is added, it comes after
        ' whatever the base adds.
        If Not String.IsNullOrEmpty(val) Then
            args.Add("origin", val)
        End If
    End Sub

    <Category("Video Parameters")> _
    <DefaultValue(GetType(String), Nothing)> _
    <Description("Specifies the origin domain. This parameter provides an extra security measure for the IFrame API. If you have the 'JavaScriptAPI' property set to 'Enabled' you should always specify your domain as the origin parameter value.")> _
    Public Property Origin() As String
        Get
            Return GetViewState(Of String)("Origin", Nothing)
        End Get
        Set(value As String)
            ViewState("Origin") = value
            ' Setting Origin tells the base that an input of the video URL has changed.
            OnUrlChanged()
        End Set
    End Property

End Class
