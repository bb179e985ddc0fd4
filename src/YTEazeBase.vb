Imports System.ComponentModel
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Base for the player controls. Player options live in view state, and the player URL built
''' from them is cached until an option changes.
''' </summary>
<Designer(GetType(Evbevio.Web.UI.WebControls.Design.YTEazeBaseDesigner))> _
Public MustInherit Class YTEazeBase
    Inherits WebControl

    ''' <summary>
    ''' A div by default. Setting Width also sets Height; under the default 16:9 aspect, 640
    ''' gives 360.
    ''' </summary>
    Protected Sub New()
        ' Passing the tag to WebControl makes the control render as a div element that carries the
        ' attributes and styles added in AddAttributesToRender.
        MyBase.New(HtmlTextWriterTag.Div)
        ' This goes through the overridden Width setter. Aspect has nothing stored yet and reads
        ' as R16_9, so Height is computed here as 640 / 16 * 9 = 360, which matches the
        ' DefaultValue attributes of both properties.
        Width = New Unit(640)
    End Sub

    ''' <summary>
    ''' Radius and shadow are then stored in the control's view state and take part in style
    ''' copy and merge.
    ''' </summary>
    Protected Overrides Function CreateControlStyle() As System.Web.UI.WebControls.Style
        ' WebControl calls this the first time ControlStyle is read. Handing the style the
        ' control's own StateBag means its values are saved and restored with the rest of this
        ' control's view state.
        Return New YTEazeStyle(ViewState)
    End Function

    ''' <summary>
    ''' Runs while the begin tag is being rendered. Each AddStyleAttribute call here queues a
    ''' declaration that the writer emits in the div's style attribute.
    ''' </summary>
    Protected Overrides Sub AddAttributesToRender(writer As System.Web.UI.HtmlTextWriter)
        ' Prefixed declarations are written before the standard one, so the standard one comes
        ' last and takes precedence where both are understood.
        Dim radius As BorderRadius = BorderRadius
        ' An unset radius produces no declarations at all, not even the unprefixed one.
        If radius <> WebControls.BorderRadius.Empty Then
            ' The invariant culture keeps a decimal point in values such as 2.5px, even on servers
            ' whose culture uses a comma as the decimal separator.
            Dim radiusCss As String = radius.ToString(Nothing, Globalization.CultureInfo.InvariantCulture, True)
            ' RenderLegacyStyle is the default indexed property and is asked once per prefixed
            ' name, so a subclass can turn off each vendor form separately.
            If Me.RenderLegacyStyle("-moz-border-radius") Then
                writer.AddStyleAttribute("-moz-border-radius", radiusCss)
            End If
            If Me.RenderLegacyStyle("-webkit-border-radius") Then
                writer.AddStyleAttribute("-webkit-border-radius", radiusCss)
            End If
            ' Written whenever a radius is set, whatever RenderLegacyStyle answers for the
            ' prefixed forms.
            writer.AddStyleAttribute("border-radius", radiusCss)
        End If
        Dim shadowValue As BoxShadow = Me.Shadow
        ' Same pattern as the radius: nothing is written when the shadow is Empty, and the
        ' unprefixed box-shadow always follows any prefixed ones.
        If shadowValue <> WebControls.BoxShadow.Empty Then
            Dim shadowCss As String = shadowValue.ToString(Nothing, Globalization.CultureInfo.InvariantCulture, True)
            If Me.RenderLegacyStyle("-moz-box-shadow") Then
                writer.AddStyleAttribute("-moz-box-shadow", shadowCss)
            End If
            If Me.RenderLegacyStyle("-webkit-box-shadow") Then
                writer.AddStyleAttribute("-webkit-box-shadow", shadowCss)
            End If
            writer.AddStyleAttribute("box-shadow", shadowCss)
        End If
        ' Custom styles are added before the base adds its own attributes and styles.
        MyBase.AddAttributesToRender(writer)
    End Sub

    ''' <summary>
    ''' The designer compares against this default to decide whether to persist Width in markup, so
    ''' it must stay equal to the constructor's 640.
    ''' </summary>
    <DefaultValue(GetType(Unit), "640px"), Description("The width of the video.")> _
    Public Overrides Property Width() As Unit
        Get
            Return MyBase.Width
        End Get
        Set(value As Unit)
            ' The base stores the width in ControlStyle. SetHeightFromWidth then runs with the
            ' same value, so Width and Height stay in step under a fixed aspect.
            MyBase.Width = value
            ' Height is recalculated on every width change; with Free aspect nothing changes.
            SetHeightFromWidth(value)
        End Set
    End Property

    ''' <summary>
    ''' 360px is what SetHeightFromWidth computes for the default 640px width at the default 16:9
    ''' aspect.
    ''' </summary>
    <DefaultValue(GetType(Unit), "360px"), Description("The height of the video. When the 'Aspect' property is set to " & _
"'R16_9' or 'R4_3' any changes to this property are ignored and the value is automatically calculated based on the " & _
"'Width' value. To manually adjust the height, set the 'Aspect' property value to 'Free'.")> _
    Public Overrides Property Height() As Unit
        Get
            Return MyBase.Height
        End Get
        Set(value As Unit)
            ' With a fixed aspect, assignments are ignored without error. SetHeightFromWidth
            ' writes ControlStyle.Height directly to get past this check.
            If Me.Aspect = Web.UI.WebControls.AspectRatio.Free Then
                ' Stored only under Free. Switching back to a fixed aspect later overwrites it
                ' from Width.
                MyBase.Height = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns True for every name, so all prefixed forms are rendered unless a subclass
    ''' overrides this.
    ''' </summary>
    Default Protected Overridable ReadOnly Property RenderLegacyStyle(ByVal style As String) As Boolean
        Get
            ' The argument is ignored here. Overriders receive exactly the four names used in
            ' AddAttributesToRender, such as "-moz-border-radius" or "-webkit-box-shadow".
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Any setter that changes the URL must call this, or VideoUrl keeps returning the old
    ''' cached value.
    ''' </summary>
    Protected Overridable Sub OnUrlChanged()
        ' The VideoUrl getter treats a missing or empty cached value as stale and rebuilds it from
        ' the current options on its next read.
        ViewState("VideoUrl") = Nothing
    End Sub

    ''' <summary>
    ''' A missing key returns the default; a stored value of another type fails the cast.
    ''' </summary>
    Protected Function GetViewState(Of T)(key As String, defaultValue As T) As T
        ' A stored Nothing cannot be told apart from a missing key. After VideoId = Nothing, for
        ' example, the VideoId getter returns String.Empty.
        Dim obj As Object = ViewState(key)
        If obj IsNot Nothing Then
            Return CType(obj, T)
        End If
        Return defaultValue
    End Function

    ''' <summary>
    ''' Parameters appear in the query string in this order. Pairs with a null or empty key are
    ''' dropped by ParameterCollection.
    ''' </summary>
    Protected Overridable Sub AddUrlParameters(args As ParameterCollection)
        ' This pair is added unconditionally, so a query built by this base method is never empty
        ' and VideoUrl appends a "?" unless an override drops this call.
        args.Add("version", "3")
        args.Add(Me.AllowFullScreen.CreateNameValuePair(Nothing))
        args.Add(Me.Annotations.CreateNameValuePair("1"))
        args.Add(Me.AutoHide.CreateNameValuePair("2"))
        args.Add(Me.AutoPlay.CreateNameValuePair("0"))
        args.Add(Me.Branding.CreateNameValuePair("0"))
        args.Add(Me.ClosedCaptions.CreateNameValuePair("0"))
        args.Add(Me.ControlsVisibility.CreateNameValuePair("1"))
        args.Add(Me.InfoVisibility.CreateNameValuePair("1"))
        args.Add(Me.JavaScriptAPI.CreateNameValuePair("0"))
        args.Add(Me.Keyboard.CreateNameValuePair("0"))
        args.Add(Me.LoadRelatedVideos.CreateNameValuePair("1"))
        args.Add(Me.PlayBehaviour.CreateNameValuePair("0"))
        args.Add(Me.ProgressBarColor.CreateNameValuePair("red"))
        args.Add(Me.Theme.CreateNameValuePair("dark"))
        Dim apiId As String = PlayerApiId
        ' Nothing and an empty string are both treated as unset, so neither one writes playerapiid
        ' into the query.
        If Not String.IsNullOrEmpty(apiId) Then
            args.Add("playerapiid", apiId)
        End If
        Dim playListValue As String = PlayList
        If Not String.IsNullOrEmpty(playListValue) Then
            ' ParameterCollection.ToString URL-encodes the value, so the commas between IDs are
            ' sent encoded; "abc,def" becomes "abc%2cdef".
            args.Add("playlist", playListValue)
        End If
        ' Start is omitted when 0, since 0 is the default.
        Dim st As Integer = StartTime
        ' Example: StartTime 90 adds start=90 as the last pair, and StartTime 0 adds nothing.
        ' Negative values never reach here because the setter rejects them.
        If st <> 0 Then
            args.Add("start", st.ToString())
        End If
    End Sub

    ''' <summary>
    ''' The URL is derived from other properties, so it is neither written to markup nor shown in
    ''' the property grid.
    ''' </summary>
    <DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), _
        Browsable(False)> _
    Public ReadOnly Property VideoUrl As String
        Get
            ' Built once and cached in view state; rebuilt only after OnUrlChanged clears it.
            Dim url As String = TryCast(Me.ViewState("VideoUrl"), String)
            ' An empty string counts as no cache, so OnUrlChanged only has to blank the entry.
            If String.IsNullOrEmpty(url) Then
                Dim args As ParameterCollection = New ParameterCollection()
                ' The method is overridable, so parameters a subclass adds or changes end up in
                ' the cached URL too.
                Me.AddUrlParameters(args)
                ' Nothing only when no parameters were added; the URL then ends right after the
                ' video ID, with no "?".
                Dim query As String = args.ToString()
                url = String.Format("http://www.youtube.com/v/{0}{1}", VideoId, If(query Is Nothing, "", "?" & query))
                ' Because it is kept in view state, the cached URL travels across postbacks
                ' together with the options it was built from.
                ViewState("VideoUrl") = url
            End If
            Return url
        End Get
    End Property

    <Description("Determines whether a button is displayed in the control area that allows the video to be maximized to the size of the screen. This property is ignored if the 'ControlsVisibility' property is set to 'Hide' or if the player is loaded into another SWF."), _
Category("Video Parameters"), _
    DefaultValue(GetType(AllowFullScreenParameter), "Yes")> _
    Public Property AllowFullScreen() As AllowFullScreenParameter
        Get
            ' Falls back to Yes when nothing is stored. Each option getter below pairs its
            ' fallback with the value named in its DefaultValue attribute, so the designer
            ' persists only changes.
            Return GetViewState(Of AllowFullScreenParameter)("AllowFullScreen", Web.UI.WebControls.AllowFullScreenParameter.Yes)
        End Get
        Set(value As AllowFullScreenParameter)
            ' Store first, then clear the cache, so the next VideoUrl read sees the new value.
            ' Every option setter below follows this order.
            ViewState("AllowFullScreen") = value
            OnUrlChanged()
        End Set
    End Property

    <Description("Determines whether or not to display annotations."), Category("Video Parameters"), DefaultValue(GetType(AnnotationsParameter), "Show")> _
    Public Property Annotations() As AnnotationsParameter
        Get
            Return GetViewState(Of AnnotationsParameter)("Annotations", Web.UI.WebControls.AnnotationsParameter.Show)
        End Get
        Set(ByVal value As AnnotationsParameter)
            ViewState("Annotations") = value
            OnUrlChanged()
        End Set
    End Property

    <Description("Determines whether the controls or progress bar should auto hide when the video starts playing."), Category("Video Parameters"), DefaultValue(GetType(AutoHideParameter), "Controls")> _
    Public Property AutoHide() As AutoHideParameter
        Get
            Return GetViewState(Of AutoHideParameter)("AutoHide", Web.UI.WebControls.AutoHideParameter.Controls)
        End Get
        Set(ByVal value As AutoHideParameter)
            ViewState("AutoHide") = value
            OnUrlChanged()
        End Set
    End Property

    <Description("Determines whether the video should start playing as soon as the player loads."), Category("Video Parameters"), DefaultValue(GetType(AutoPlayParameter), "No")> _
    Public Property AutoPlay() As AutoPlayParameter
        Get
            Return GetViewState(Of AutoPlayParameter)("AutoPlay", Web.UI.WebControls.AutoPlayParameter.No)
        End Get
        Set(ByVal value As AutoPlayParameter)
            ViewState("AutoPlay") = value
            OnUrlChanged()
        End Set
    End Property

    <Description("Determines the visibility of the YouTube logo. When set to 'Modest', the logo is hidden but a small YouTube text label will still display in the upper-right corner of a paused video when the user's mouse pointer hovers over the player."), Category("Video Parameters"), DefaultValue(GetType(BrandingParameter), "Full")> _
    Public Property Branding() As BrandingParameter
        Get
            Return GetViewState(Of BrandingParameter)("Branding", WebControls.BrandingParameter.Full)
        End Get
        Set(ByVal value As BrandingParameter)
            ViewState("Branding") = value
            OnUrlChanged()
        End Set
    End Property

    <Description("Determines whether closed captions should be turned on even if the default user preference is to have them turned off."), Category("Video Parameters"), DefaultValue(GetType(ClosedCaptionsParameter), "UserPreference")> _
    Public Property ClosedCaptions() As ClosedCaptionsParameter
        Get
            Return GetViewState(Of ClosedCaptionsParameter)("ClosedCaptions", WebControls.ClosedCaptionsParameter.UserPreference)
        End Get
        Set(ByVal value As ClosedCaptionsParameter)
            ViewState("ClosedCaptions") = value
            OnUrlChanged()
        End Set
    End Property

    <Description("Determines whether the video player controls will display."), Category("Video Parameters"), DefaultValue(GetType(ControlsVisibilityParameter), "Show")> _
    Public Property ControlsVisibility() As ControlsVisibilityParameter
        Get
            Return GetViewState(Of ControlsVisibilityParameter)("ControlsVisibility", WebControls.ControlsVisibilityParameter.Show)
        End Get
        Set(ByVal value As ControlsVisibilityParameter)
            ViewState("ControlsVisibility") = value
            OnUrlChanged()
        End Set
    End Property

    <Description("Determines whether the video title and uploader information are displayed."), Category("Video Parameters"), DefaultValue(GetType(InfoVisibilityParameter), "Show")> _
    Public Property InfoVisibility() As InfoVisibilityParameter
        Get
            Return GetViewState(Of InfoVisibilityParameter)("InfoVisibility", WebControls.InfoVisibilityParameter.Show)
        End Get
        Set(ByVal value As InfoVisibilityParameter)
            ViewState("InfoVisibility") = value
            OnUrlChanged()
        End Set
    End Property

    <Description("Determines whether the JavaScript API is enabled."), Category("Video Parameters"), DefaultValue(GetType(JavaScriptAPIParameter), "Disabled")> _
    Public Property JavaScriptAPI() As JavaScriptAPIParameter
        Get
            Return GetViewState(Of JavaScriptAPIParameter)("JavaScriptAPI", WebControls.JavaScriptAPIParameter.Disabled)
        End Get
        Set(ByVal value As JavaScriptAPIParameter)
            ViewState("JavaScriptAPI") = value
            OnUrlChanged()
        End Set
    End Property

    <Description("Determines the functionality of the keyboard controls"), Category("Video Parameters"), DefaultValue(GetType(KeyboardParameter), "Enabled")> _
    Public Property Keyboard() As KeyboardParameter
        Get
            Return GetViewState(Of KeyboardParameter)("Keyboard", WebControls.KeyboardParameter.Enabled)
        End Get
        Set(ByVal value As KeyboardParameter)
            ViewState("Keyboard") = value
            OnUrlChanged()
        End Set
    End Property

    <Description("Determines whether the player should load related videos once playback of the initial video starts."), Category("Video Parameters"), DefaultValue(GetType(LoadRelatedVideosParameter), "Yes")> _
    Public Property LoadRelatedVideos() As LoadRelatedVideosParameter
        Get
            Return GetViewState(Of LoadRelatedVideosParameter)("LoadRelatedVideos", WebControls.LoadRelatedVideosParameter.Yes)
        End Get
        Set(ByVal value As LoadRelatedVideosParameter)
            ViewState("LoadRelatedVideos") = value
            OnUrlChanged()
        End Set
    End Property

    <Description("Determines whether to start again at the first video after a PlayList has completed. To repeat a single video, set the 'PlayList' property value to the same value as the 'VideoId' property."), Category("Video Parameters"), DefaultValue(GetType(PlayBehaviourParameter), "PlayOnce")> _
    Public Property PlayBehaviour() As PlayBehaviourParameter
        Get
            Return GetViewState(Of PlayBehaviourParameter)("PlayBehaviour", WebControls.PlayBehaviourParameter.PlayOnce)
        End Get
        Set(ByVal value As PlayBehaviourParameter)
            ViewState("PlayBehaviour") = value
            OnUrlChanged()
        End Set
    End Property

    <Description("An alphanumeric string that specifies the JavaScript API identifier. This property value is used in conjunction with the JavaScript API."), Category("Video Parameters"), DefaultValue(GetType(String), Nothing)> _
    Public Property PlayerApiId() As String
        Get
            ' Defaults to Nothing, and AddUrlParameters skips it until a non-empty value is set.
            Return GetViewState(Of String)("PlayerApiId", Nothing)
        End Get
        Set(ByVal value As String)
            ViewState("PlayerApiId") = value
            OnUrlChanged()
        End Set
    End Property

    <Description("A comma seperated list of video IDs to play. If you specify a value, the first video that plays will be the video specified in the VideoId property, and the videos specified in the playlist parameter will play thereafter."), Category("Video Parameters"), DefaultValue(GetType(String), Nothing)> _
    Public Property PlayList() As String
        Get
            ' Defaults to Nothing, which keeps playlist out of the query.
            Return GetViewState(Of String)("PlayList", Nothing)
        End Get
        Set(ByVal value As String)
            ViewState("PlayList") = value
            OnUrlChanged()
        End Set
    End Property

    <Description("Specifies the color of the video player's progress bar."), Category("Video Parameters"), DefaultValue(GetType(ProgressBarColorParameter), "Red")> _
    Public Property ProgressBarColor() As ProgressBarColorParameter
        Get
            Return GetViewState(Of ProgressBarColorParameter)("ProgressBarColor", WebControls.ProgressBarColorParameter.Red)
        End Get
        Set(ByVal value As ProgressBarColorParameter)
            ViewState("ProgressBarColor") = value
            OnUrlChanged()
        End Set
    End Property

    <Description("Determines whether the control bar will be rendered light or dark."), Category("Video Parameters"), DefaultValue(GetType(ThemeParameter), "Dark")> _
    Public Property Theme() As ThemeParameter
        Get
            Return GetViewState(Of ThemeParameter)("Theme", WebControls.ThemeParameter.Dark)
        End Get
        Set(ByVal value As ThemeParameter)
            ViewState("Theme") = value
            OnUrlChanged()
        End Set
    End Property

    <Description("A value, greater than or equal to 0, that specifies the number of seconds at which play should begin. Note that the player will look for the closest keyframe to the time you specify. This means sometimes the play head may seek to just before the requested time, usually no more than ~2 seconds."), Category("Video Parameters"), DefaultValue(0)> _
    Public Property StartTime() As Integer
        Get
            ' A value set through the setter below is never negative.
            Return GetViewState(Of Integer)("StartTime", 0)
        End Get
        Set(st As Integer)
            ' Negative values throw before anything is stored, so the cached URL is kept.
            If st < 0 Then Throw New ArgumentOutOfRangeException("StartTime", "Value must be greater than or equal to 0.")
            ViewState("StartTime") = st
            OnUrlChanged()
        End Set
    End Property

    <Description("The video identifier. Given the url 'youtube.com/watch?v=abc123', the identifier is 'abc123'."), Category("Video Parameters"), DefaultValue("")> _
    Public Property VideoId() As String
        Get
            Return GetViewState(Of String)("VideoId", String.Empty)
        End Get
        Set(ByVal value As String)
            ViewState("VideoId") = value
            ' Changing the video invalidates the cached URL in the same way as the other options.
            OnUrlChanged()
        End Set
    End Property

    <Description("Indicates whether the control should be enclosed in a Div tag."), DefaultValue(True)> _
    Public Property EncloseInDiv() As Boolean
        Get
            Return GetViewState(Of Boolean)("EncloseInDiv", True)
        End Get
        Set(ByVal value As Boolean)
            ' Does not clear the cached URL; the URL does not depend on this setting.
            ViewState("EncloseInDiv") = value
        End Set
    End Property

    <Description("Specifies the aspect ratio of the video. When set to 'R16_9' or 'R4_3' the 'Height' value is automatically calculated from the 'Width' value. To manually change the 'Height' set the ratio to 'Free'."), Category("Layout"), DefaultValue(GetType(AspectRatio), "R16_9")> _
    Public Property Aspect() As AspectRatio
        Get
            ' The R16_9 default is what makes the constructor's Width assignment produce a 360px
            ' height.
            Return GetViewState(Of AspectRatio)("Aspect", WebControls.AspectRatio.R16_9)
        End Get
        Set(ByVal value As AspectRatio)
            ' Rejects integers cast to AspectRatio that are not declared members.
            If Not [Enum].IsDefined(GetType(AspectRatio), value) Then
                ' An integer cast to AspectRatio that names no declared member throws here, so
                ' neither the stored aspect nor Height changes.
                Throw New System.ComponentModel.InvalidEnumArgumentException("Aspect", value, GetType(AspectRatio))
            End If
            ' Stored before SetHeightFromWidth runs, because that method reads Aspect to choose
            ' the ratio.
            ViewState("Aspect") = value
            ' Switching to a fixed ratio recalculates Height at once; switching to Free keeps
            ' the current Height.
            SetHeightFromWidth(Width)
        End Set
    End Property

    <Description("Defines the radius of the 4 corners of a control border."), Category("Appearance"), DefaultValue(GetType(BorderRadius), "")> _
    Public Overridable Property BorderRadius() As BorderRadius
        Get
            ' Before the control style exists this returns Empty without reading ControlStyle,
            ' so a read never creates the style.
            If ControlStyleCreated Then
                ' ControlStyle is a YTEazeStyle unless a subclass overrides CreateControlStyle
                ' with another style type. Only in that case does the view state fallback below
                ' apply.
                Dim ys As YTEazeStyle = TryCast(ControlStyle, YTEazeStyle)
                If ys IsNot Nothing Then
                    Return ys.BorderRadius
                Else
                    Dim obj As Object = ViewState("BorderRadius")
                    If obj IsNot Nothing Then
                        Return CType(obj, WebControls.BorderRadius)
                    End If
                End If
            End If
            ' Returned when the style has not been created yet, or when the fallback key holds
            ' nothing.
            Return Web.UI.WebControls.BorderRadius.Empty
        End Get
        Set(ByVal value As BorderRadius)
            ' Reading ControlStyle here creates the style if needed, so a set always goes into
            ' the shared view state.
            Dim yts As YTEazeStyle = TryCast(Me.ControlStyle, YTEazeStyle)
            ' The Else branch runs only when the control style is some other Style type; the value
            ' is then kept in the control's own view state under "BorderRadius".
            If yts IsNot Nothing Then
                yts.BorderRadius = value
            Else
                ViewState("BorderRadius") = value
            End If
        End Set
    End Property

    <Description("A BoxShadow that defines a shadow to display with the control."), Category("Appearance"), DefaultValue(GetType(BoxShadow), "")> _
    Public Overridable Property Shadow() As BoxShadow
        Get
            ' Same lookup order as BorderRadius: the YTEazeStyle if the style exists, then the
            ' "Shadow" view state key, then Empty.
            If ControlStyleCreated Then
                Dim ys As YTEazeStyle = TryCast(ControlStyle, YTEazeStyle)
                If ys IsNot Nothing Then
                    Return ys.Shadow
                Else
                    Dim obj As Object = ViewState("Shadow")
                    If obj IsNot Nothing Then
                        Return CType(obj, Web.UI.WebControls.BoxShadow)
                    End If
                End If
            End If
            Return Web.UI.WebControls.BoxShadow.Empty
        End Get
        Set(ByVal value As BoxShadow)
            ' As with BorderRadius, reading ControlStyle here creates the style on first use.
            Dim yts As YTEazeStyle = TryCast(Me.ControlStyle, YTEazeStyle)
            If yts IsNot Nothing Then
                yts.Shadow = value
            Else
                ViewState("Shadow") = value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Height = width / 16 * 9 or width / 4 * 3, in the width's unit type. Example: 640px gives
    ''' 360px at 16:9 and 480px at 4:3; 600px at 16:9 gives 337.5px. A percentage width gives a
    ''' percentage height.
    ''' </summary>
    Private Sub SetHeightFromWidth(newWidth As Unit)
        Dim aspRatio = Aspect
        ' Under Free nothing is written, so Height keeps whatever was last set or computed.
        If aspRatio <> WebControls.AspectRatio.Free Then
            ' Only two fixed ratios are handled; any value that is neither Free nor R16_9 is
            ' treated as 4:3.
            Dim widthPart = If(aspRatio = WebControls.AspectRatio.R16_9, 16, 4)
            Dim heightPart = If(aspRatio = WebControls.AspectRatio.R16_9, 9, 3)
            ' newWidth.Value is a Double, so this is not integer division. For example, a 100%
            ' width at 16:9 gives 100 / 16 * 9 = 56.25.
            Dim h As Double = newWidth.Value / widthPart * heightPart
            ' ControlStyle.Height is written directly because the Height setter ignores values
            ' when the aspect is not Free.
            ControlStyle.Height = New Unit(h, newWidth.Type)
        End If
    End Sub

    ''' <summary>
    ''' Ordered list of query parameters; duplicate names are kept and written in insertion
    ''' order.
    ''' </summary>
    Protected Class ParameterCollection

        ''' <summary>
        ''' A list rather than a dictionary, so insertion order and duplicate names survive into the
        ''' query string.
        ''' </summary>
        Private _List As List(Of KeyValuePair(Of String, String))

        ''' <summary>
        ''' Each collection starts empty; calling ToString before any Add returns Nothing.
        ''' </summary>
        Public Sub New()
            _List = New List(Of KeyValuePair(Of String, String))
        End Sub

        Public Sub Add(name As String, value As String)
            _List.Add(New KeyValuePair(Of String, String)(name, value))
        End Sub

        Public Sub Add(kvp As KeyValuePair(Of String, String))
            ' Only this overload drops pairs with an empty key; Add(name, value) stores
            ' anything.
            If Not String.IsNullOrEmpty(kvp.Key) Then
                _List.Add(kvp)
            End If
        End Sub

        Public Overrides Function ToString() As String
            If _List.Count = 0 Then
                ' Nothing rather than an empty string, so VideoUrl can omit the "?".
                Return Nothing
            End If
            Dim sb As New System.Text.StringBuilder()
            ' The first pair is written without a leading ampersand and each later pair with one,
            ' giving for example "version=3&start=90".
            Dim kvp = _List(0)
            ' Values are URL-encoded, so an ampersand or space in one stays inside it.
            sb.AppendFormat("{0}={1}", kvp.Key, System.Web.HttpUtility.UrlEncode(kvp.Value))
            If _List.Count > 1 Then
                ' Starts at the second pair. With a single pair the surrounding If skips the loop,
                ' and only the pair written above appears.
                For i As Integer = 1 To _List.Count - 1
                    kvp = _List(i)
                    sb.AppendFormat("&{0}={1}", kvp.Key, System.Web.HttpUtility.UrlEncode(kvp.Value))
                Next
            End If
            Return sb.ToString()
        End Function

    End Class

End Class
