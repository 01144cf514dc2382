' A user control that checks a typed license serial key and, once it is accepted, registers it
' with the license service. Typing drives the check: at 19 characters the overridable check asks
' the service proxy, and an empty error string sets IsValid, shows the verified picture and raises
' SerialKeyValidated. RegisterSerialKey depends on that IsValid flag, so registration only
' proceeds after a successful check. Status text reaches the host form only when it is an
' eBookGeneralRibbonForm.
Namespace Controls
Public Class ValidateLicenseSerialKeyXtraUserControl

    Event SerialKeyValidated(sender As Object, e As EventArgs)
    Public Property ProgramCode As String
    Public Property IsValid As Boolean
    Public Property LicenseServiceProxy As LicenseCore.BusinessLayer.CLS_LicenciasProxy
    Public Property ProductUrl As String
    ''' <summary>
    ''' Assigning a value writes to the text box, which raises TextChanged, so setting a
    ''' 19-character key runs validation just like typing it.
    ''' </summary>
    Public Property SerialKey As String
        Get
            Return LicenseTextEdit.Text
        End Get
        Set(value As String)
            If LicenseTextEdit IsNot Nothing Then
                LicenseTextEdit.Text = value
            End If
        End Set
    End Property
    Public Property ExpirationDate As Date

    ''' <summary>
    ''' A default proxy is created only when none was assigned, so a host can supply its own proxy
    ''' before the control loads.
    ''' </summary>
    Private Sub ValidateSatelliteSerialKeyXtraUserControl_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If String.IsNullOrEmpty(Me.ProductUrl) Then
            Me.ProductUrlLinkLabel.Visible = False
        End If

        If LicenseServiceProxy Is Nothing Then
            LicenseServiceProxy = New LicenseCore.BusinessLayer.CLS_LicenciasProxy
        End If
    End Sub

    Private Sub LicenseTextEdit_TextChanged(sender As Object, e As EventArgs) Handles LicenseTextEdit.TextChanged
        Try
            ' The length is measured before trimming. Any length other than 19 clears the error,
            ' IsValid and the check mark, so editing an accepted key makes it invalid again.
            If Me.LicenseTextEdit.Text.Length = 19 Then
                Me.FindForm.Cursor = Cursors.WaitCursor

                Me.SetProgramMessage("Validando el serial key...")

                Dim _ErrorMessage As String
                _ErrorMessage = Me.SerialKeyIsValidForRegister(Me.LicenseTextEdit.Text.Trim)

                If String.IsNullOrEmpty(_ErrorMessage) Then
                    Me.IsValid = True
                    Me.VerifiedPictureEdit.Visible = True
                    RaiseEvent SerialKeyValidated(Me, New EventArgs)
                Else
                    Me.SetErrorMessage(_ErrorMessage)
                End If
            Else
                Me.SetErrorMessage("")
                Me.IsValid = False
                Me.VerifiedPictureEdit.Visible = False
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            ' This runs on every path, including non-19 lengths where the wait cursor was never
            ' set.
            Me.FindForm.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Asks the service whether the key may be registered; "" means it may. The satellite control overrides it.
    ''' </summary>
    Protected Overridable Function SerialKeyIsValidForRegister(ByVal SerialKey As String) As String
        Return Me.LicenseServiceProxy.ProgramSerialKeyIsValidForRegister(Me.ProgramCode, SerialKey)
    End Function

    Private Sub ProductUrlLinkLabel_Click(sender As Object, e As EventArgs) Handles ProductUrlLinkLabel.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Me.SetProgramMessage("Abriendo la página del producto...")
            LORVAVEX.EVRERA.Funciones.OpenFileOrLink(Me.ProductUrl)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            Me.SetProgramMessage("")
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub SetProgramMessage(ByVal Message As String)
        ' TryCast gives Nothing for any other host form, so the message is silently dropped there.
        Dim _FindForm As LicenseCore.WinForms.eBookGeneralRibbonForm = TryCast(Me.FindForm, LicenseCore.WinForms.eBookGeneralRibbonForm)
        If _FindForm IsNot Nothing Then
            _FindForm.SetProgramMessage(Message)
        End If
    End Sub

    Private Sub SetErrorMessage(ByVal ErrorMessage As String)
        Me.SerialKeyDxErrorProvider.SetError(Me.LicenseTextEdit, ErrorMessage)
    End Sub

    ''' <summary>
    ''' Returns True only when IsValid is set and the service accepts the registration. An exception
    ''' is shown to the user and the method returns False. The key sent is the trimmed text-box
    ''' content.
    ''' </summary>
    Function RegisterSerialKey(ByVal License As String) As Boolean
        Dim _Result As Boolean
        _Result = False

        Try
            If Me.IsValid Then
                Me.SetProgramMessage("Registrando la licencia...")


                ' Combines the caller's License, this control's ProgramCode and the checked key
                ' into one record for the service.
                Dim _ProgramSerialKey As New LicenseCore.MinetraLicencias.CLS_ProgramSerialKey_Info
                _ProgramSerialKey.License = License
                _ProgramSerialKey.ProgramCode = Me.ProgramCode
                _ProgramSerialKey.ProgramSerialKey = Me.LicenseTextEdit.Text.Trim

                If Me.LicenseServiceProxy.RegisterProgramSerialKey(_ProgramSerialKey) Then

                    Dim _SatelliteBAL As New BusinessLayer.CLS_SatelliteBAL
                    _Result = True
                End If
            Else
                ' The key has not passed the check, so focus returns to the text box and the
                ' method returns False.
                MessageBox.Show("Primero debe especificar una licencia valida.")
                Me.LicenseTextEdit.Focus()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            Me.SetProgramMessage("")
            Me.Cursor = Cursors.Default
        End Try

        Return _Result
    End Function
End Class
End Namespace
