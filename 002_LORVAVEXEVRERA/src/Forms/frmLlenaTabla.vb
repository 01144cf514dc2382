' Loads the result of a SQL query into a DataTable while showing progress, then closes itself. The
' caller creates the form with the query and connection string, shows it, and reads Tabla
' afterwards. On the first activation, the form counts the rows and asks for confirmation when
' there are more than 2000. It then copies the rows one by one, advancing the progress bar.
Imports System.Data.SqlClient

Namespace Forms
Public Class frmLlenaTabla
    ''' <summary>
    ''' Activated fires again whenever the form regains focus, so this flag makes the load run only
    ''' once.
    ''' </summary>
    Dim _inicio As Boolean
    Dim _Query As String
    Dim _ConnString As String
    Private _dtTABLA As DataTable

	Public Sub New(Query As String, ConnString As String)
		' Llamada necesaria para el diseñador.
		InitializeComponent()
		_inicio = True
		_Query = Query
		_ConnString = ConnString
	End Sub

	''' <summary>
	''' Nothing if the user declined, an error occurred, or the query returned no rows, since the
	''' table is only built on the first row read.
	''' </summary>
	Public ReadOnly Property Tabla() As DataTable
		Get
			Return _dtTABLA
		End Get
	End Property

	Private Sub frmEsperaRep_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
		Try
			If _inicio Then
				_inicio = False
				' Shows the form first so the progress bar is visible during the load.
				Me.Show()
				Call LlenaTabla()
				Me.Close()
			End If
		Catch ex As Exception
			MessageBox.Show("Error en la funcion frmEsperaRep_Activated(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try
	End Sub

	Private Sub LlenaTabla()
		Dim con As SqlConnection = Nothing
		Try
			Me.Cursor = Cursors.WaitCursor
			Try
				' Brings the process to the front; any failure here is ignored.
				AppActivate(Process.GetCurrentProcess.Id)
			Catch ex As Exception
			End Try

			Dim dtr As DialogResult
			con = New SqlConnection(_ConnString)
			' Count query reuses everything from the first "FROM" outside parentheses onward, as
			' written and without a last ORDER BY, e.g. "select a, (select max(b) from u) from t
			' where x='a' order by a" becomes "SELECT COUNT(*) from t where x='a';". A FROM or ORDER
			' BY is outside parentheses when the text after it closes every parenthesis it opens.
			Const fuera As String = "(?=(?>[^()]+|\((?<d>)|\)(?<-d>))*(?(d)(?!))$)"
			Dim cuenta As String = System.Text.RegularExpressions.Regex.Replace(_Query.Trim, "\sORDER\s+BY\s" & fuera & ".*", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
			Dim cmd As New SqlCommand("SELECT COUNT(*) " & cuenta.Substring(System.Text.RegularExpressions.Regex.Match(cuenta, "\bFROM\b" & fuera, System.Text.RegularExpressions.RegexOptions.IgnoreCase).Index) & ";", con)
			Dim dttmp As System.Data.DataTable
			Dim rowtmp As DataRow
			Dim r As SqlDataReader

			con.Open()

			pgbReporte.Visible = True
			pgbReporte.Maximum = cmd.ExecuteScalar
			dtr = DialogResult.Yes
			' When the user answers No, the method returns and Tabla stays Nothing.
			If pgbReporte.Maximum > 2000 Then
				dtr = MessageBox.Show("El resultado de la consulta devolverá " & pgbReporte.Maximum & " registros, el reporte puede tardar en procesarse. ¿Desea Continuar?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
			End If

			If dtr = DialogResult.Yes Then
				pgbReporte.Step = 1
				pgbReporte.Minimum = 0

				' DoEvents lets the progress bar repaint while the loop runs on the UI thread.
				Application.DoEvents()

				cmd.CommandText = _Query
				cmd.CommandTimeout = 99
				r = cmd.ExecuteReader

				While r.Read
					If _dtTABLA Is Nothing Then
						_dtTABLA = New DataTable("Datos")

						dttmp = r.GetSchemaTable
						For Each vRow As DataRow In dttmp.Rows
							' Columns are built from the reader's schema, using the column name
							' and its DataType type name.
							_dtTABLA.Columns.Add(vRow("ColumnName").ToString, Type.GetType(vRow("DataType").ToString))
						Next
					End If
					pgbReporte.PerformStep()

					Application.DoEvents()

					rowtmp = _dtTABLA.NewRow
					' Sized to the column count, so GetValues fills one entry per column.
					Dim RowVals(_dtTABLA.Columns.Count - 1) As Object
					r.GetValues(RowVals)
					rowtmp.ItemArray = RowVals
					_dtTABLA.Rows.Add(rowtmp)
				End While
				r.Close()
				con.Dispose()
			Else
				Return
			End If

		Catch ex As Exception
			' Discards any partial table, so the caller sees Nothing after an error.
			_dtTABLA = Nothing
			MessageBox.Show("Error en la función LlenaTabla(" & ex.TargetSite.Name.Trim() & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
		Finally
			' Also runs on the Return above.
			If con IsNot Nothing Then con.Dispose()
			pgbReporte.Visible = False
			Me.Cursor = Cursors.Default
		End Try
	End Sub
End Class
End Namespace
