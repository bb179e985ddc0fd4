Imports System.IO
Imports System.Reflection
Imports System.Web
Imports System.Web.UI

''' <summary>
''' Runs controls as a page does: markup attributes through the page parser's converter, a
''' request through the page lifecycle, and a postback through view state.
''' </summary>
Public Module Pages

    ''' <summary>Sets each Name=value pair as the page parser sets a tag's attributes.</summary>
    Public Function FromMarkup(Of T As {Control, New})(ParamArray attributes As String()) As T
        Dim ctl As New T()
        For Each attribute As String In attributes
            Dim parts As String() = attribute.Split("="c)
            Dim prop As PropertyInfo = GetType(T).GetProperty(parts(0))
            prop.SetValue(ctl, PropertyConverter.ObjectFromString(prop.PropertyType, prop, parts(1)), Nothing)
        Next
        Return ctl
    End Function

    ''' <summary>Renders the control inside a page that runs its whole lifecycle.</summary>
    Public Function Render(ctl As Control) As String
        Dim page As New Page()
        page.Controls.Add(ctl)
        Dim output As New StringWriter()
        Dim context As New HttpContext(New HttpRequest("Default.aspx", "http://127.0.0.1/Default.aspx", ""), New HttpResponse(output))
        DirectCast(page, IHttpHandler).ProcessRequest(context)
        context.Response.Flush()
        Return output.ToString()
    End Function

    ''' <summary>A new control that tracks view state, as once the page has initialised it.</summary>
    Public Function Tracked(Of T As {Control, New})() As T
        Dim ctl As New T()
        Lifecycle(ctl, "TrackViewState")
        Return ctl
    End Function

    ''' <summary>Saves the control's view state as a page writes it, and loads it into a new control.</summary>
    Public Function PostBack(Of T As {Control, New})(ctl As T) As T
        Dim formatter As New ObjectStateFormatter()
        Dim state As Object = formatter.Deserialize(formatter.Serialize(Lifecycle(ctl, "SaveViewState")))
        Dim restored As T = Tracked(Of T)()
        Lifecycle(restored, "LoadViewState", state)
        Return restored
    End Function

    ''' <summary>Calls a protected step of the control's lifecycle, as the page does.</summary>
    Private Function Lifecycle(ctl As Control, name As String, ParamArray args As Object()) As Object
        Return GetType(Control).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctl, args)
    End Function

End Module
