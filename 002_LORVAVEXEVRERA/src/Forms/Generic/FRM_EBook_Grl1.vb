' Provides a form whose cancel button closes it, with two public flags that start as True.
Namespace Forms.Generic
Public Class FRM_EBook_Grl1
    Public bInicio As Boolean = True
    Public bContinua As Boolean = True

#Region "    Procedimientos "



#End Region

#Region "    Eventos de Objetos "

    ''' <summary>
    ''' Closing the form leaves both public flags unchanged.
    ''' </summary>
    Private Sub btnCancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancelar.Click
        Me.Close()
    End Sub

#End Region

End Class
End Namespace
