Imports System.ComponentModel
Imports System.Web.UI.WebControls
Imports Evbevio.Web.UI.WebControls
Imports Xunit

''' <summary>
''' Drives both player controls as a page would, through the Pages helpers: markup attributes, a
''' full request, and a view-state postback.
''' </summary>
Public Class PlayerTests

    ''' <summary>
    ''' The shortest URL either control builds, with version=3 and fs=1 even when no option is set;
    ''' in the src and data attributes the &amp; is written as &amp;amp;.
    ''' </summary>
    Private Const Url As String = "http://www.youtube.com/v/abc123?version=3&amp;fs=1"

    <Fact>
    Public Sub IFrameRendersEnclosedOrBare()
        Dim enclosed As String = Render(FromMarkup(Of YTIFrameEaze)("VideoId=abc123"))
        Assert.Contains("<div style=""height:360px;width:640px;"">", enclosed)
        ' When enclosed, the div takes the height-then-width style and the player's own style
        ' lists width first.
        Assert.Contains("<iframe src=""" & Url & """ allowfullscreen="""" frameborder=""0"" style=""width:640px;height:360px;""></iframe>", enclosed)

        Dim bare As String = Render(FromMarkup(Of YTIFrameEaze)("VideoId=abc123", "EncloseInDiv=false"))
        ' A bare iframe writes allowfullscreen with no value and carries the height-then-width
        ' style itself.
        Assert.StartsWith("<iframe src=""" & Url & """ allowfullscreen frameborder=""0"" style=""height:360px;width:640px;"">", bare)
        Assert.DoesNotContain("<div", bare)

        ' AllowFullScreen=No removes the attribute in both layouts, not just its value.
        Assert.DoesNotContain("allowfullscreen", Render(FromMarkup(Of YTIFrameEaze)("AllowFullScreen=No")))
        Assert.DoesNotContain("allowfullscreen", Render(FromMarkup(Of YTIFrameEaze)("AllowFullScreen=No", "EncloseInDiv=false")))
    End Sub

    <Fact>
    Public Sub ObjectRendersEnclosedOrBare()
        ' The movie param keeps a raw & while the data attribute encodes it; allowFullScreen's
        ' value comes from AllowFullScreenParameter.Value, true for Yes.
        Dim params As String = "<param name=""movie"" value=""http://www.youtube.com/v/abc123?version=3&fs=1"" /><param name=""allowFullScreen"" value=""true"" />"
        Dim enclosed As String = Render(FromMarkup(Of YTObjectEaze)("VideoId=abc123"))
        Assert.Contains("<div style=""height:360px;width:640px;"">", enclosed)
        Assert.Contains("<object type=""application/x-shockwave-flash"" data=""" & Url & """ style=""width:640px;height:360px;"">" & params & "</object>", enclosed)

        Dim bare As String = Render(FromMarkup(Of YTObjectEaze)("VideoId=abc123", "EncloseInDiv=false"))
        Assert.StartsWith("<object type=""application/x-shockwave-flash"" data=""" & Url & """ style=""height:360px;width:640px;"">", bare)
        Assert.Contains(params, bare)

        Assert.Contains("<param name=""allowFullScreen"" value=""false"" />", Render(FromMarkup(Of YTObjectEaze)("AllowFullScreen=No")))
    End Sub

    <Fact>
    Public Sub VideoUrlWritesOptionsThatDifferFromTheirDefaults()
        Assert.Equal("http://www.youtube.com/v/abc123?version=3&fs=1", FromMarkup(Of YTObjectEaze)("VideoId=abc123").VideoUrl)
        ' Every option is set to a value other than its default so that each writes a pair;
        ' FromMarkup keeps only the text between the first and second =, so no value here may hold
        ' another =.
        Dim player As YTIFrameEaze = FromMarkup(Of YTIFrameEaze)("VideoId=abc123", "AllowFullScreen=No", "Annotations=Hide",
            "AutoHide=All", "AutoPlay=Yes", "Branding=Modest", "ClosedCaptions=Show", "ControlsVisibility=Hide",
            "InfoVisibility=Hide", "JavaScriptAPI=Enabled", "Keyboard=Disabled", "LoadRelatedVideos=No", "PlayBehaviour=Loop",
            "ProgressBarColor=White", "Theme=Light", "PlayerApiId=p1", "PlayList=a,b", "StartTime=30", "Origin=http://127.0.0.1")
        ' The playlist comma and the origin's colon and slashes are URL-encoded with lowercase
        ' hex, as a%2cb and http%3a%2f%2f show.
        Assert.Equal("http://www.youtube.com/v/abc123?version=3&fs=0&iv_load_policy=3&autohide=1&autoplay=1&modestbranding=1" &
            "&cc_load_policy=1&controls=0&showinfo=0&enablejsapi=1&disablekb=1&rel=0&loop=1&color=white&theme=light" &
            "&playerapiid=p1&playlist=a%2cb&start=30&origin=http%3a%2f%2f127.0.0.1", player.VideoUrl)
    End Sub

    <Fact>
    Public Sub VideoUrlIsRebuiltAfterAnOptionChangesAndRefusesANegativeStart()
        Dim player As New YTObjectEaze() With {.VideoId = "abc123"}
        Assert.Equal("http://www.youtube.com/v/abc123?version=3&fs=1", player.VideoUrl)
        player.AutoHide = AutoHideParameter.None
        ' The URL is rebuilt on reading after an option changes; None is not AutoHide's default,
        ' so autohide=0 is written.
        Assert.Equal("http://www.youtube.com/v/abc123?version=3&fs=1&autohide=0", player.VideoUrl)
        player.StartTime = 5
        ' The rejected -1 leaves StartTime at 5, as the URL below shows.
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() player.StartTime = -1)
        Assert.Equal("http://www.youtube.com/v/abc123?version=3&fs=1&autohide=0&start=5", player.VideoUrl)
    End Sub

    <Fact>
    Public Sub OptionsRadiusAndShadowSurviveAPostBack()
        ' Tracked first, so the settings below are recorded in view state and survive
        ' SaveViewState.
        Dim player As YTIFrameEaze = Tracked(Of YTIFrameEaze)()
        player.VideoId = "abc123"
        player.AllowFullScreen = AllowFullScreenParameter.No
        player.Theme = ThemeParameter.Light
        player.BorderRadius = New BorderRadius(Unit.Pixel(8), Unit.Pixel(4))
        player.Shadow = New BoxShadow(Unit.Pixel(4), Unit.Pixel(4), Unit.Pixel(10), color:=Drawing.Color.Red)

        Dim restored As YTIFrameEaze = PostBack(player)
        ' Same holds because the converter hands back the shared instance for the saved name.
        Assert.Same(AllowFullScreenParameter.No, restored.AllowFullScreen)
        Assert.Same(ThemeParameter.Light, restored.Theme)
        Assert.Equal(player.BorderRadius, restored.BorderRadius)
        Assert.Equal(player.Shadow, restored.Shadow)
        restored.VideoId = "xyz"
        ' Changing VideoId after the postback rebuilds the URL from the restored options.
        Assert.Equal("http://www.youtube.com/v/xyz?version=3&fs=0&theme=light", restored.VideoUrl)
        Assert.DoesNotContain("allowfullscreen", Render(restored))
    End Sub

    <Fact>
    Public Sub EachDefaultValueIsThePropertysRealDefault()
        For Each player As YTEazeBase In {New YTIFrameEaze(), New YTObjectEaze()}
            For Each prop As PropertyDescriptor In TypeDescriptor.GetProperties(player)
                Dim attribute = TryCast(prop.Attributes(GetType(DefaultValueAttribute)), DefaultValueAttribute)
                ' Mono reads DefaultValue(GetType(String), Nothing) as an empty string, so strings are left out.
                If attribute IsNot Nothing AndAlso prop.ComponentType.Assembly Is GetType(YTEazeBase).Assembly AndAlso prop.PropertyType IsNot GetType(String) Then
                    Assert.True(Equals(attribute.Value, prop.GetValue(player)), prop.Name)
                End If
            Next
        Next
    End Sub

    <Fact>
    Public Sub MarkupRefusesAValueTheOptionDoesNotHave()
        ' Lower-case "yes" works because field lookup ignores case; ThrowsAny accepts whichever
        ' exception surfaces through PropertyConverter for an unknown name.
        Assert.Same(AutoPlayParameter.Yes, FromMarkup(Of YTIFrameEaze)("AutoPlay=yes").AutoPlay)
        Assert.ThrowsAny(Of Exception)(Sub() FromMarkup(Of YTIFrameEaze)("AutoPlay=Maybe"))
    End Sub

End Class
