Imports System.ComponentModel
Imports System.Globalization
Imports System.Threading
Imports System.Web.UI.WebControls
Imports Evbevio.Web.UI.WebControls
Imports Xunit

''' <summary>
''' Checks sizing by aspect ratio, the radius and shadow CSS the controls write, the text form of
''' both values, and how the style carries them.
''' </summary>
Public Class StyleTests

    <Fact>
    Public Sub WidthSetsHeightByAspectUnlessFree()
        Dim player As YTIFrameEaze = FromMarkup(Of YTIFrameEaze)("Width=320px")
        ' 320px at the default aspect gives 320 × 9 / 16 = 180px.
        Assert.Equal(Unit.Pixel(180), player.Height)
        player.Height = Unit.Pixel(50)
        ' While an aspect is fixed a set height is overridden by the one derived from the width.
        Assert.Equal(Unit.Pixel(180), player.Height)
        player.Aspect = AspectRatio.R4_3
        ' 4:3 gives 320 × 3 / 4 = 240px; a percentage width gives a percentage height, 80 × 3 / 4
        ' = 60%.
        Assert.Equal(Unit.Pixel(240), player.Height)
        player.Width = Unit.Percentage(80)
        Assert.Equal(Unit.Percentage(60), player.Height)

        player.Aspect = AspectRatio.Free
        player.Height = Unit.Pixel(50)
        Assert.Equal(Unit.Pixel(50), player.Height)
        ' 7 is no AspectRatio member, so the setter refuses it instead of storing it.
        Assert.Throws(Of InvalidEnumArgumentException)(Sub() player.Aspect = CType(7, AspectRatio))
    End Sub

    <Fact>
    Public Sub RadiusAndShadowRenderWithTheirPrefixedForms()
        Dim html As String = Render(FromMarkup(Of YTObjectEaze)("BorderRadius=8px", "Shadow=4px 4px 10px #888888"))
        ' Each style is written in its -moz- and -webkit- forms before the standard one.
        Assert.Contains("style=""-moz-border-radius:8px;-webkit-border-radius:8px;border-radius:8px;" &
            "-moz-box-shadow:4px 4px 10px #888888;-webkit-box-shadow:4px 4px 10px #888888;box-shadow:4px 4px 10px #888888;", html)
        Assert.DoesNotContain("radius", Render(New YTObjectEaze()))
        Assert.DoesNotContain("shadow", Render(New YTObjectEaze()))

        Dim player As New StandardOnly() With {.Shadow = New BoxShadow(Unit.Pixel(1), Unit.Pixel(2), inset:=True)}
        ' Without the prefixed forms only box-shadow is written, and the unset blur and spread
        ' leave "inset 1px 2px".
        Assert.Contains("style=""box-shadow:inset 1px 2px;height", Render(player))
    End Sub

    Private Class StandardOnly
        Inherits YTIFrameEaze

        ''' <summary>
        ''' Returning False for every style name turns off all prefixed forms in this subclass.
        ''' </summary>
        Protected Overrides ReadOnly Property RenderLegacyStyle(style As String) As Boolean
            Get
                Return False
            End Get
        End Property
    End Class

    <Fact>
    Public Sub RadiusAndShadowTextFollowsCss()
        Dim radius As TypeConverter = TypeDescriptor.GetConverter(GetType(BorderRadius))
        ' Two radii expand as CSS does: the first to top-left and bottom-right, the second to the
        ' other two corners.
        Assert.Equal(New BorderRadius(Unit.Pixel(8), Unit.Pixel(4), Unit.Pixel(8), Unit.Pixel(4)), radius.ConvertFromInvariantString("8px 4px"))
        Assert.Equal(New BorderRadius(Unit.Pixel(1), Unit.Pixel(2), Unit.Pixel(3), Unit.Pixel(2)), radius.ConvertFromInvariantString("1px 2px 3px"))
        ' Bottom-left equals top-right, so the text shortens to three lengths.
        Assert.Equal("1px 2px 3px", radius.ConvertToInvariantString(New BorderRadius(Unit.Pixel(1), Unit.Pixel(2), Unit.Pixel(3), Unit.Pixel(2))))
        Assert.Equal("1px 2px 3px 4px", radius.ConvertToInvariantString(radius.ConvertFromInvariantString("1px 2px 3px 4px")))

        Dim shadow As TypeConverter = TypeDescriptor.GetConverter(GetType(BoxShadow))
        Dim inset As BoxShadow = CType(shadow.ConvertFromInvariantString("inset 1px 2px 0 3em Red"), BoxShadow)
        Assert.Equal("inset 1px 2px 0px 3em Red", shadow.ConvertToInvariantString(inset))
        ' The css form swaps the colour name for lowercase hex.
        Assert.Equal("inset 1px 2px 0px 3em #ff0000", inset.ToString(Nothing, CultureInfo.InvariantCulture, True))
        Assert.ThrowsAny(Of Exception)(Function() shadow.ConvertFromInvariantString("1px"))
        Assert.ThrowsAny(Of Exception)(Function() shadow.ConvertFromInvariantString("1px 2px red 3px"))

        Dim culture As CultureInfo = Thread.CurrentThread.CurrentCulture
        ' German culture writes 2.5 as 2,5, so this checks that rendered CSS keeps a point; the
        ' finally block restores the thread's culture for later tests.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        Try
            Dim player As New YTIFrameEaze() With {.BorderRadius = New BorderRadius(New Unit(2.5, UnitType.Em))}
            Assert.Contains("border-radius:2.5em;", Render(player))
        Finally
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub StyleCopyAndMergeCarryRadiusAndShadowAndResetClearsThem()
        ' A style counts as empty, and is not applied, until a standard style value is set.
        Dim source As New YTEazeStyle(New System.Web.UI.StateBag()) With {.BackColor = Drawing.Color.Red, .BorderRadius = New BorderRadius(Unit.Pixel(8)), .Shadow = New BoxShadow(Unit.Pixel(1), Unit.Pixel(1))}
        Dim copy As New YTIFrameEaze()
        copy.ApplyStyle(source)
        ' ApplyStyle copies radius and shadow along with the standard values.
        Assert.Equal(source.BorderRadius, copy.BorderRadius)
        Assert.Equal(source.Shadow, copy.Shadow)

        Dim merged As New YTIFrameEaze() With {.BorderRadius = New BorderRadius(Unit.Pixel(3))}
        merged.MergeStyle(source)
        ' Merging keeps a value the control already set and fills in only the shadow it lacked.
        Assert.Equal(New BorderRadius(Unit.Pixel(3)), merged.BorderRadius)
        Assert.Equal(source.Shadow, merged.Shadow)

        merged.ControlStyle.Reset()
        ' Reset clears radius and shadow back to their Empty values.
        Assert.True(merged.BorderRadius.IsEmpty)
        Assert.True(merged.Shadow.IsEmpty)
    End Sub

End Class
