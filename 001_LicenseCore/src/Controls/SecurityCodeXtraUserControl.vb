' Lets a user set a security code, confirm it and give a recovery email, then sends them through
' the license service proxy. On Load, the code and email boxes are bound to LicenseInfo. The
' confirmation box stays unbound and is only read during validation. Saving commits the bound
' edits into LicenseInfo, validates the boxes, then passes the object's values to the proxy.
Imports LicenseCore.BusinessLayer
Imports LicenseCore.EntityObjects

Namespace Controls
Public Class SecurityCodeXtraUserControl

#Region "Properties"
    Private m_LicenseInfo As CLS_LicenseInfo
    Private m_LicenseServiceProxy As CLS_LicenseServiceProxy

    ''' <summary>
    ''' Assign before Load. If it is Nothing at Load, no bindings are created and the boxes never
    ''' write to an object.
    ''' </summary>
    Public Property LicenseInfo() As CLS_LicenseInfo
        Get
            Return m_LicenseInfo
        End Get
        Set(ByVal value As CLS_LicenseInfo)
            m_LicenseInfo = value
        End Set
    End Property

    Public Property LicenseServiceProxy() As CLS_LicenseServiceProxy
        Get
            Return m_LicenseServiceProxy
        End Get
        Set(ByVal value As CLS_LicenseServiceProxy)
            m_LicenseServiceProxy = value
        End Set
    End Property
#End Region

    Private Sub SecurityCodeXtraUserControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If Me.LicenseInfo IsNot Nothing Then
                Me.SecurityCodeTextEdit.DataBindings.Add("Text", Me.LicenseInfo, "SecurityCode")
                Me.EmailTextEdit.DataBindings.Add("Text", Me.LicenseInfo, "Email")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Pushes pending box text into LicenseInfo. If a box has no Text binding, the lookup yields
    ''' Nothing, the exception message is shown and the function returns the default False.
    ''' </summary>
    Public Function EndCurrentEdit() As Boolean
        Try
            Me.SecurityCodeTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            Me.EmailTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Checks run in order and stop at the first failure, which shows a message and focuses the
    ''' offending box.
    ''' </summary>
    Public Function DataIsValid() As Boolean
        If String.IsNullOrEmpty(Me.SecurityCodeTextEdit.Text.Trim()) Then
            MessageBox.Show("Debe especificar el código de seguridad.")
            Me.SecurityCodeTextEdit.Focus()
            Return False
        ElseIf String.Compare(Me.SecurityCodeTextEdit.Text.Trim(), Me.ConfirmSecurityCodeTextEdit.Text.Trim(), False) <> 0 Then
            MessageBox.Show("La confirmación del código de seguridad no concuerda.")
            Me.ConfirmSecurityCodeTextEdit.Focus()
            Return False
        ElseIf String.IsNullOrEmpty(Me.EmailTextEdit.Text.Trim()) Then
            MessageBox.Show("Debe especificar el correo electrónico para recuperar el codigo de seguridad.")
            Me.EmailTextEdit.Focus()
            Return False
        ElseIf Not LORVAVEX.EVRERA.BusinessLayer.CLS_Email.IsValidEmailAddress(Me.EmailTextEdit.Text) Then
            MessageBox.Show("Debe especificar una dirección de correo electrónico válida.")
            Me.EmailTextEdit.Focus()
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns True only after the proxy call returns; failed validation or any exception gives the
    ''' default False.
    ''' </summary>
    Public Function SaveSecurityInfo() As Boolean
        Try
            Me.EndCurrentEdit()
            If Me.DataIsValid() Then
                ' Sends the values just committed into LicenseInfo, with the last two arguments as
                ' empty strings.
                Me.LicenseServiceProxy.SaveSecurityInfo(Me.LicenseInfo.Id, Me.LicenseInfo.SecurityCode, Me.LicenseInfo.Email, "", "")
                Return True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Function
End Class
End Namespace
