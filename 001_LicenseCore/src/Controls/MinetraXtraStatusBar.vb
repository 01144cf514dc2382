Namespace Controls
''' <summary>
''' Status bar of MinetraGeneralXtraForm: form name, program message, user name and version, plus the
''' progress item that the form's Progress methods drive.
''' </summary>
Public Class MinetraXtraStatusBar
    Inherits DevExpress.XtraEditors.XtraUserControl

    ''' <summary>
    ''' The strip fills the whole control and has no sizing grip; its four labels are added in the
    ''' constructor and hold all the text shown.
    ''' </summary>
    Private ReadOnly Bar As New StatusStrip With {.Dock = DockStyle.Fill, .SizingGrip = False}
    Private ReadOnly FormNameLabel As New ToolStripStatusLabel
    ''' <summary>
    ''' Spring makes this label take whatever width the other three labels leave, so the program
    ''' message grows and shrinks with the control while staying left-aligned.
    ''' </summary>
    Private ReadOnly ProgramMessageLabel As New ToolStripStatusLabel With {.Spring = True, .TextAlign = ContentAlignment.MiddleLeft}
    Private ReadOnly UserNameLabel As New ToolStripStatusLabel
    Private ReadOnly VersionLabel As New ToolStripStatusLabel
    ''' <summary>
    ''' The item is never placed on Bar and starts with visibility Never, so it stays hidden until
    ''' other code shows or places it.
    ''' </summary>
    Public ReadOnly Property ProgressBarEditItem As New DevExpress.XtraBars.BarEditItem With {.Visibility = DevExpress.XtraBars.BarItemVisibility.Never}

    Public Sub New()
        ' The order of this array is the left-to-right order on the strip: form name, message,
        ' user name, version.
        Bar.Items.AddRange({FormNameLabel, ProgramMessageLabel, UserNameLabel, VersionLabel})
        Controls.Add(Bar)
    End Sub

    Public Property FormName As String
        Get
            Return FormNameLabel.Text
        End Get
        Set(value As String)
            FormNameLabel.Text = value
        End Set
    End Property

    Public Property ProgramMessage As String
        Get
            Return ProgramMessageLabel.Text
        End Get
        Set(value As String)
            ProgramMessageLabel.Text = value
        End Set
    End Property

    Public Property UserName As String
        Get
            Return UserNameLabel.Text
        End Get
        Set(value As String)
            UserNameLabel.Text = value
        End Set
    End Property

    Public Property Version As String
        Get
            Return VersionLabel.Text
        End Get
        Set(value As String)
            VersionLabel.Text = value
        End Set
    End Property

    ''' <summary>
    ''' The getter hands back ProgressBarEditItem.Edit as a RepositoryItemProgressBar, so it is only
    ''' meaningful once a progress bar editor has been put there, normally through this setter.
    ''' </summary>
    Public Property ProgressRepositoryItemProgressBar As DevExpress.XtraEditors.Repository.RepositoryItemProgressBar
        Get
            Return ProgressBarEditItem.Edit
        End Get
        Set(value As DevExpress.XtraEditors.Repository.RepositoryItemProgressBar)
            ProgressBarEditItem.Edit = value
        End Set
    End Property
End Class
End Namespace
