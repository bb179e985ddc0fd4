Namespace Design

    ''' <summary>
    ''' Keeps Height in step in the designer when Width or Aspect changes.
    ''' </summary>
    Friend Class YTEazeBaseDesigner
        Inherits System.Web.UI.Design.ControlDesigner

        Public Overrides Sub OnComponentChanged(sender As Object, ce As System.ComponentModel.Design.ComponentChangedEventArgs)
            MyBase.OnComponentChanged(sender, ce)
            Dim refreshHeight As Boolean
            ' A change of the whole component has no member.
            If ce.Member Is Nothing Then Return
            If ce.Member.Name = "Width" Then
                ' Aspect is read through TypeDescriptor because the component is only known as
                ' Object.
                Dim aspRatio As AspectRatio = DirectCast(System.ComponentModel.TypeDescriptor.GetProperties(ce.Component).Item("Aspect").GetValue(ce.Component), AspectRatio)
                refreshHeight = aspRatio <> Web.UI.WebControls.AspectRatio.Free
            ElseIf ce.Member.Name = "Aspect" Then
                ' The new value is used because the change may not yet be reflected when this is
                ' read.
                refreshHeight = CType(ce.NewValue, AspectRatio) <> Web.UI.WebControls.AspectRatio.Free
            End If
            If refreshHeight Then
                Dim pd As System.ComponentModel.PropertyDescriptor = System.ComponentModel.TypeDescriptor.GetProperties(ce.Component).Item("Height")
                ' Reports a Height change so the designer refreshes the value recalculated by the
                ' control. That call has Member "Height", so refreshHeight stays False and it does
                ' not recurse.
                OnComponentChanged(Nothing, New System.ComponentModel.Design.ComponentChangedEventArgs(ce.Component, pd, Nothing, Nothing))
            End If
        End Sub

    End Class

End Namespace
