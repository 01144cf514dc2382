Namespace Forms
Public Class Teclas

#Region "Constructores"

	Public Sub New()
		MyBase.New()

		'El Diseñador de Windows Forms requiere esta llamada.
		InitializeComponent()

		'Agregar cualquier inicialización después de la llamada a InitializeComponent()
	End Sub

	Public Sub New(ByVal keys() As String, ByVal desc() As String)
		Try
			'Llamada necesaria por el Diseñador de Windows Forms.
			InitializeComponent()

			Dim Control As Integer
			Dim Indice As Integer = 0
			' Only seven pairs exist; an eighth key ends filling, keeping earlier rows shown.
			For Control = 0 To keys.Length - 1
				' Controls holds lblOpN then lblDescN in designer order, so Indice is the key and
				' Indice + 1 its description.
				Me.pnlOpciones.Controls(Indice).Text = "<" & keys(Control) & ">"
				Me.pnlOpciones.Controls(Indice + 1).Text = desc(Control)
				Me.pnlOpciones.Controls(Indice).Visible = True
				Me.pnlOpciones.Controls(Indice + 1).Visible = True
				Indice = Indice + 2
			Next
		Catch ex As Exception
		End Try
	End Sub

#End Region

    Private Sub btnSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSalir.Click
        Me.Dispose(True)
    End Sub

End Class
End Namespace
