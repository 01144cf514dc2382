Namespace Components
    ''' <summary>
    ''' Sends {TAB} and {ENTER} to the control that has the focus: TAB moves to the next control of
    ''' its form, ENTER does what Enter does there. Other keys go through SendKeys.
    ''' </summary>
    Public Class Keysend

        ''' <summary>
        ''' {TAB} and {ENTER} are handled without SendKeys only when a focused control is found, and
        ''' then wait is ignored. Otherwise any key, these two included, goes through SendKeys,
        ''' where a nonzero wait selects SendWait.
        ''' </summary>
        Public Shared Sub Sendkey(ByVal keys As String, ByVal wait As Integer)
            Dim ctrl As Control = FocusedControl_()
            If ctrl IsNot Nothing AndAlso keys = "{TAB}" Then
                ' The arguments mean forward, tab stops only, nested controls included and wrap
                ' around, so Tab on the last control goes back to the first.
                ctrl.FindForm().SelectNextControl(ctrl, True, True, True, True)
            ElseIf ctrl IsNot Nothing AndAlso keys = "{ENTER}" Then
                Dim c As Control = ctrl
                ' Walks up the parents, so Enter typed in a grid's edit box still reaches the
                ' customGrid_ that contains it.
                While c IsNot Nothing AndAlso Not TypeOf c Is customGrid_
                    c = c.Parent
                End While
                If c IsNot Nothing Then
                    CType(c, customGrid_).PressEnter_()
                ElseIf TypeOf ctrl Is IButtonControl Then
                    CType(ctrl, IButtonControl).PerformClick()
                ElseIf ctrl.FindForm().AcceptButton IsNot Nothing Then
                    ctrl.FindForm().AcceptButton.PerformClick()
                End If
            ElseIf wait <> 0 Then
                SendKeys.SendWait(keys)
            Else
                SendKeys.Send(keys)
            End If
        End Sub

        Private Shared Function FocusedControl_() As Control
            ' Forms are searched in Application.OpenForms order, and the first form with a focused
            ' descendant wins.
            For Each f As Form In Application.OpenForms
                Dim c As Control = FindFocused_(f)
                If c IsNot Nothing Then Return c
            Next
            Return Nothing
        End Function

        Private Shared Function FindFocused_(ByVal parent As Control) As Control
            For Each c As Control In parent.Controls
                ' Depth-first search: each control is checked before its children.
                If c.Focused Then Return c
                Dim f As Control = FindFocused_(c)
                If f IsNot Nothing Then Return f
            Next
            Return Nothing
        End Function
    End Class
End Namespace
