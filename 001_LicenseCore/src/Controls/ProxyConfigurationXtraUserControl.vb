Namespace Controls
''' <summary>
''' Fields of an HTTP proxy (server, port, user, password, domain), shown by xProxyConfig.
''' </summary>
Public Class ProxyConfigurationXtraUserControl
    Inherits DevExpress.XtraEditors.XtraUserControl

    ''' <summary>
    ''' As Friend WithEvents, the server box can be bound with Handles clauses by code in this
    ''' assembly. The other four boxes are private and reached only through the properties below.
    ''' </summary>
    Friend WithEvents ProxyServerTextEdit As New DevExpress.XtraEditors.TextEdit With {.Name = "ProxyServerTextEdit"}
    ''' <summary>
    ''' The port box starts at "80", so ProxyPort reads 80 until the user or the setter changes it.
    ''' </summary>
    Private ReadOnly ProxyPortTextEdit As New DevExpress.XtraEditors.TextEdit With {.Name = "ProxyPortTextEdit", .Text = "80"}
    Private ReadOnly ProxyUserNameTextEdit As New DevExpress.XtraEditors.TextEdit With {.Name = "ProxyUserNameTextEdit"}
    Private ReadOnly ProxyPassTextEdit As New DevExpress.XtraEditors.TextEdit With {.Name = "ProxyPassTextEdit"}
    Private ReadOnly ProxyDomainTextEdit As New DevExpress.XtraEditors.TextEdit With {.Name = "ProxyDomainTextEdit"}

    Public Sub New()
        ' The mask only changes what is drawn; ProxyPass still reads and writes the plain text.
        ProxyPassTextEdit.Properties.PasswordChar = "*"c
        ' Row drives both layout and tab order. Row n puts its edit at y = 3 + 28n and its label
        ' at y = 6 + 28n, and gives the edit TabIndex n. For Dominio, row 4, the edit is at y 115
        ' and the label at y 118.
        Dim Row As Integer = 0
        ' The order of this array is the screen and tab order. Edit is inferred as TextEdit, so
        ' SetBounds and TabIndex apply to every entry alike.
        For Each Field In {New With {.Caption = "Servidor proxy:", .Edit = ProxyServerTextEdit}, New With {.Caption = "Puerto:", .Edit = ProxyPortTextEdit},
                           New With {.Caption = "Usuario:", .Edit = ProxyUserNameTextEdit}, New With {.Caption = "Contraseña:", .Edit = ProxyPassTextEdit},
                           New With {.Caption = "Dominio:", .Edit = ProxyDomainTextEdit}}
            Controls.Add(New DevExpress.XtraEditors.LabelControl With {.Text = Field.Caption, .Location = New Point(3, 6 + Row * 28), .AutoSize = True})
            Field.Edit.SetBounds(100, 3 + Row * 28, 280, 20)
            Field.Edit.TabIndex = Row
            Controls.Add(Field.Edit)
            Row += 1
        Next
    End Sub

    Public Property ProxyServer As String
        Get
            Return ProxyServerTextEdit.Text
        End Get
        Set(value As String)
            ProxyServerTextEdit.Text = value
        End Set
    End Property

    Public Property ProxyPort As Integer
        Get
            ' Val reads leading numeric characters and stops at the first other one, so "8080x"
            ' gives 8080 and "" or "abc" give 0. CInt rounds half to even, so "80.5" gives 80 and
            ' "80.6" gives 81. A number beyond Integer range throws OverflowException.
            Return CInt(Val(ProxyPortTextEdit.Text))
        End Get
        Set(value As Integer)
            ' The setter writes plain decimal digits, with a minus sign for negatives, which Val
            ' reads back to the same Integer.
            ProxyPortTextEdit.Text = value.ToString
        End Set
    End Property

    Public Property ProxyUserName As String
        Get
            Return ProxyUserNameTextEdit.Text
        End Get
        Set(value As String)
            ProxyUserNameTextEdit.Text = value
        End Set
    End Property

    Public Property ProxyPass As String
        Get
            Return ProxyPassTextEdit.Text
        End Get
        Set(value As String)
            ProxyPassTextEdit.Text = value
        End Set
    End Property

    Public Property ProxyDomain As String
        Get
            Return ProxyDomainTextEdit.Text
        End Get
        Set(value As String)
            ProxyDomainTextEdit.Text = value
        End Set
    End Property
End Class
End Namespace
