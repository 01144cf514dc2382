' A license dialog lets the user choose between a demo project and a definitive license, and
' checks the serial key only for the latter. Key entry and validation live in the embedded
' validation control, which this form only feeds and queries. Load applies the demo restriction
' once, and Accept closes the dialog with OK only after FormIsValid passes.
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports LicenseCore.BusinessLayer

Namespace WinForms
Public Class xCNC250010


    ''' <summary>
    ''' LicenseServiceProxy and SerialKey keep no value of their own; both read from and write to
    ''' the embedded validation control.
    ''' </summary>
    Public Property LicenseServiceProxy As CLS_LicenseServiceProxy
        Get
            Return ValidateSatelliteSerialKeyXtraUserControl1.LicenseServiceProxy
        End Get
        Set(value As CLS_LicenseServiceProxy)
            ValidateSatelliteSerialKeyXtraUserControl1.LicenseServiceProxy = value
        End Set
    End Property
    Public Property SerialKey As String
        Get
            Return ValidateSatelliteSerialKeyXtraUserControl1.SerialKey
        End Get
        Set(value As String)
            ValidateSatelliteSerialKeyXtraUserControl1.SerialKey = value
        End Set
    End Property
    ''' <summary>
    ''' Load reads this flag only once, so it must be set before the form loads.
    ''' </summary>
    Public Property LimitarDemo As Boolean
        Get
            Return m_LimitarDemo
        End Get
        Set(value As Boolean)
            m_LimitarDemo = value
        End Set
    End Property


    Private Sub RadioGroup1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles RadioGroup1.SelectedIndexChanged

        Select Case RadioGroup1.SelectedIndex
            'Proyecto Demo
            Case 0
                ' In demo mode no key is entered, so the key control is disabled; selecting index
                ' 1 enables it again.
                ValidateSatelliteSerialKeyXtraUserControl1.Enabled = False
                'Licencia Definitiva
            Case 1
                ValidateSatelliteSerialKeyXtraUserControl1.Enabled = True
        End Select

    End Sub

    Private Sub AcceptSimpleButton_Click(sender As Object, e As EventArgs) Handles AcceptSimpleButton.Click
        'Use this object to avoid Click reentrance
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Try
            SetProgramMessage("Validando licencia...")

            'La forma es válida
            If FormIsValid() Then
                ' Setting OK lets the caller tell acceptance from a plain close; when validation
                ' throws, the message is shown and the dialog stays open.
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            SetProgramMessage("")
            Me.Cursor = Cursors.Default
            bEnableEvents = True
        End Try

    End Sub

    Private Sub xCNC250010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' bStart makes this setup run only once, even if Load is raised again.
        If Not bStart Then Exit Sub
        bStart = False

        Me.Cursor = Cursors.WaitCursor
        FormNameBarStaticItem.Caption = Me.Name
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False

        Try

            If Me.LimitarDemo Then
                Me.RadioGroup1.Properties.Items.Item(0).Enabled = False
                ' This handler checks no event flag, so changing the selection here also runs
                ' RadioGroup1_SelectedIndexChanged and enables the key control.
                Me.RadioGroup1.SelectedIndex = 1
            End If

            SetProgramMessage("Ejecutando evento load...")

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            SetProgramMessage("")
            Me.Cursor = Cursors.Default
            bEnableEvents = True
        End Try

    End Sub

    ''' <summary>
    ''' Index 0 or no selection passes without a check; an invalid key at index 1 throws instead of
    ''' returning False, and the Accept handler shows that message.
    ''' </summary>
    Private Function FormIsValid() As Boolean
        Select Case RadioGroup1.SelectedIndex
            Case 1
                If Not ValidateSatelliteSerialKeyXtraUserControl1.IsValid Then Throw New Exception("Debe especificar una licencia válida.")
        End Select
        Return True
    End Function

    Private m_LimitarDemo As Boolean
End Class
End Namespace
