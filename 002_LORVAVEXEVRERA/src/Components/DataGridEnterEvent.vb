Namespace Components
    ''' <summary>
    ''' DataGrid that passes Enter on as KeyDown (a plain DataGrid keeps it), or as EnterDown of the
    ''' txtEnterEvent column being edited.
    ''' </summary>
    Public Class DataGridEnterEvent
        Inherits System.Windows.Forms.DataGrid

        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
            If keyData = Keys.Enter Then
                Dim col As txtEnterEvent = Nothing
                If TableStyles.Count > 0 AndAlso CurrentCell.ColumnNumber < TableStyles(0).GridColumnStyles.Count Then
                    col = TryCast(TableStyles(0).GridColumnStyles(CurrentCell.ColumnNumber), txtEnterEvent)
                End If
                If col IsNot Nothing AndAlso col.TextBox.Focused Then
                    col.RaiseEnterDown_()
                Else
                    OnKeyDown(New KeyEventArgs(Keys.Enter))
                End If
                Return True
            End If
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function
    End Class

    ''' <summary>Text column whose edit box raises EnterDown on Enter.</summary>
    Public Class txtEnterEvent
        Inherits System.Windows.Forms.DataGridTextBoxColumn

        Public Event EnterDown()

        Friend Sub RaiseEnterDown_()
            RaiseEvent EnterDown()
        End Sub
    End Class
End Namespace
