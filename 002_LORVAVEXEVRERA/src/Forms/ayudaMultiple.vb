' A dialog that shows the rows of a DataTable as a checked list and returns the key values of the
' rows the user ticks. The caller sets DataSource, Display and Valor before the form loads, and
' Load binds the list to them. The select button fills Valores with the trimmed key column of each
' ticked row and sets Seleccion. Ticking none or every row gives "*" with Valores left Nothing.
' Both buttons dispose the form, after which the caller reads the results.
Imports System.ComponentModel

Namespace Forms
Public Class ayudaMultiple
    Private cCAMPO As String
    Private cVALOR As String
    Private cCAPTION As String
    Private dtDATOS As DataTable
    ''' <summary>
    ''' Stays "" until the select button runs, so a cancelled dialog reports an empty selection.
    ''' </summary>
    Private cSeleccion As String = ""
    Private aArreglo() As String
    Public Property Caption() As String
        Get
            Return cCAPTION
        End Get
        Set(ByVal Value As String)
            ' Besides storing the value, the setter copies it into the window title.
            cCAPTION = Value
            Me.Text = cCAPTION
        End Set
    End Property

    Public Property DataSource() As DataTable
        Get
            Return dtDATOS
        End Get
        Set(ByVal Value As DataTable)
            dtDATOS = Value
        End Set
    End Property
    Public Property Display() As String
        Get
            Return cCAMPO
        End Get
        Set(ByVal Value As String)
            cCAMPO = Value
        End Set
    End Property
    Public Property Valor() As String
        Get
            Return cVALOR
        End Get
        Set(ByVal Value As String)
            cVALOR = Value
        End Set
    End Property
    
    Public ReadOnly Property Valores() As Array
        Get
            Return aArreglo
        End Get
    End Property

    Public ReadOnly Property Seleccion() As String
        Get
            Return cSeleccion
        End Get
    End Property

    Private Sub CTRL_AYUDA_MULTIPLE_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' DataSource must be set before Load, since binding happens only here.
            clbLista.DataSource = dtDATOS
            clbLista.DisplayMember = cCAMPO
            clbLista.ValueMember = cVALOR

        Catch ex As Exception
            MessageBox.Show("CTRL_AYUDA_MULTIPLE_Load: " & ex.Message)
        End Try
    End Sub

    Private Sub CTRL_AYUDA_MULTIPLE_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

    End Sub

    Private Sub CTRL_AYUDA_MULTIPLE_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing

    End Sub

    Private Sub btnSeleccionar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSeleccionar.Click
        Dim I As Integer = 0
        Dim objSELECCIONADO As Object
        Try
            aArreglo = Nothing

            Dim cbRaices As System.Windows.Forms.CheckedListBox.CheckedIndexCollection
            cbRaices = clbLista.CheckedIndices

            ' With 5 rows, ticking 3 takes the array path, while ticking 0 or all 5 falls to "*".
            If cbRaices.Count < clbLista.Items.Count And cbRaices.Count <> 0 Then
                ' The ReDim bound is the top index, so 3 ticks give a bound of 2 and 3 slots.
                ReDim aArreglo(cbRaices.Count - 1)
                If cbRaices.Count < dtDATOS.Rows.Count Then
                    For Each objSELECCIONADO In cbRaices
                        ' Each checked index is used as a row position in dtDATOS, which works
                        ' because the list is bound to that same table.
                        aArreglo(I) = dtDATOS.Rows(CInt(objSELECCIONADO))(cVALOR).ToString.Trim
                        I += 1
                    Next
                    ' This marker tells the caller that Valores holds the chosen keys.
                    cSeleccion = "Seleccion Multiple"
                Else
                    cSeleccion = "*"
                End If
            Else
                cSeleccion = "*"
            End If
            Me.Dispose(True)
        Catch ex As Exception
            MessageBox.Show("btnSeleccionar_Click: " & ex.Message)
        End Try
    End Sub

    Private Sub btnCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelar.Click
        ' Cancelling leaves Seleccion and Valores as they were before.
        Me.Dispose(True)
    End Sub
End Class
End Namespace
