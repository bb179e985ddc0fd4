' Extends the web control Style with a border radius and a shadow, both kept in the same StateBag
' as the base style's own properties. CopyFrom, MergeWith and Reset each run the base behaviour
' and then handle the two extra keys. MergeWith falls back to CopyFrom while this style is still
' empty.
Imports System.ComponentModel
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class YTEazeStyle
    Inherits Style

    ''' <summary>
    ''' The bag is handed to the base, so BorderRadius and Shadow are stored in the owning control's
    ''' view state alongside the base style's values.
    ''' </summary>
    Public Sub New(ByVal bag As StateBag)
        MyBase.New(bag)
    End Sub

    Public Overrides Sub CopyFrom(ByVal s As Style)
        If s IsNot Nothing AndAlso Not s.IsEmpty Then
            MyBase.CopyFrom(s)
            Dim ys As YTEazeStyle = TryCast(s, YTEazeStyle)
            If ys IsNot Nothing Then
                ' A source with a registered CSS class does not pass its radius or shadow on
                ' inline. Any value it sets is instead removed from this style's view state. A
                ' source without a class has each non-empty value copied.
                If s.RegisteredCssClass.Length <> 0 Then
                    If ys.BorderRadius <> Web.UI.WebControls.BorderRadius.Empty Then
                        ViewState.Remove("BorderRadius")
                    End If
                    If ys.Shadow <> Web.UI.WebControls.BoxShadow.Empty Then
                        ViewState.Remove("Shadow")
                    End If
                Else
                    If ys.BorderRadius <> Web.UI.WebControls.BorderRadius.Empty Then
                        BorderRadius = ys.BorderRadius
                    End If
                    If ys.Shadow <> Web.UI.WebControls.BoxShadow.Empty Then
                        Me.Shadow = ys.Shadow
                    End If
                End If
            End If
        End If
    End Sub

    Public Overrides Sub MergeWith(ByVal s As Style)
        If s IsNot Nothing AndAlso Not s.IsEmpty Then
            ' An empty target takes a full copy. Otherwise only values this style lacks are filled
            ' in, so its own radius and shadow win over the source's.
            If IsEmpty Then
                CopyFrom(s)
            Else
                MyBase.MergeWith(s)
                Dim ys As YTEazeStyle = TryCast(s, YTEazeStyle)
                If ys IsNot Nothing Then
                    ' Unlike CopyFrom, a source with a registered CSS class contributes nothing
                    ' here and leaves this style's values untouched.
                    If s.RegisteredCssClass.Length = 0 Then
                        If ys.BorderRadius <> Web.UI.WebControls.BorderRadius.Empty Then
                            If BorderRadius.IsEmpty Then
                                BorderRadius = ys.BorderRadius
                            End If
                        End If
                        If ys.Shadow <> Web.UI.WebControls.BoxShadow.Empty Then
                            If Shadow.IsEmpty Then
                                Shadow = ys.Shadow
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Public Overrides Sub Reset()
        ' Both extra keys are cleared so that their getters fall back to Empty afterwards.
        If ViewState("BorderRadius") IsNot Nothing Then
            ViewState.Remove("BorderRadius")
        End If
        If ViewState("Shadow") IsNot Nothing Then
            ViewState.Remove("Shadow")
        End If
        MyBase.Reset()
    End Sub

    <DefaultValue(GetType(BorderRadius), ""), Category("Appearance"), Description("Specifies the border radius of the control."), NotifyParentProperty(True)> _
    Public Property BorderRadius() As BorderRadius
        Get
            ' An unset key reads as Empty. The setter stores whatever it is given, Empty included,
            ' and within this class only Reset and CopyFrom remove the key.
            Dim obj As Object = ViewState("BorderRadius")
            If obj IsNot Nothing Then
                Return CType(obj, WebControls.BorderRadius)
            End If
            Return Web.UI.WebControls.BorderRadius.Empty
        End Get
        Set(ByVal value As BorderRadius)
            ViewState("BorderRadius") = value
        End Set
    End Property

    <DefaultValue(GetType(BoxShadow), ""), Category("Appearance"), Description("Specifies a shadow to display with the control."), NotifyParentProperty(True)> _
    Public Property Shadow() As BoxShadow
        Get
            Dim obj As Object = ViewState("Shadow")
            If obj IsNot Nothing Then
                Return CType(obj, WebControls.BoxShadow)
            End If
            Return WebControls.BoxShadow.Empty
        End Get
        Set(ByVal value As BoxShadow)
            ViewState("Shadow") = value
        End Set
    End Property

End Class
