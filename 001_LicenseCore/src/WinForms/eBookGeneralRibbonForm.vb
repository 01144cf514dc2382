Namespace WinForms
''' <summary>
''' Base of the licence dialogs (xCNC140010 to xCNC260010): a ribbon on top, ClientPanel for the
''' dialog's own controls, and a status bar with the form name, the program message and the user.
''' </summary>
Public Class eBookGeneralRibbonForm
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    Protected bStart As Boolean = True
    Protected bEnableEvents As Boolean = True

    ''' <summary>Address of this form's help page; the Ayuda buttons open it.</summary>
    Public Property UrlDocumentation As String
    Public Property AllowGenericDocumentation As Boolean

    Protected RibbonControl As New DevExpress.XtraBars.Ribbon.RibbonControl With {.Dock = DockStyle.Top}
    Protected ClientPanel As New DevExpress.XtraEditors.PanelControl With {.Dock = DockStyle.Fill}
    Protected GeneralSmallImageCollection As New DevExpress.Utils.ImageCollection
    Protected RepositoryItemProgressBar1 As New DevExpress.XtraEditors.Repository.RepositoryItemProgressBar
    Protected FormNameBarStaticItem As New DevExpress.XtraBars.BarStaticItem
    Protected UserNameBarStaticItem As New DevExpress.XtraBars.BarStaticItem
    Private ReadOnly ProgramMessageBarStaticItem As New DevExpress.XtraBars.BarStaticItem
    Private ReadOnly StatusBar As New DevExpress.XtraBars.Ribbon.RibbonStatusBar With {.Dock = DockStyle.Bottom}

    Public Sub New()
        StatusBar.Ribbon = RibbonControl
        StatusBar.ItemLinks.Add(FormNameBarStaticItem)
        StatusBar.ItemLinks.Add(ProgramMessageBarStaticItem)
        StatusBar.ItemLinks.Add(UserNameBarStaticItem)
        ' The filled panel goes first, so the ribbon and the status bar take their edges before it.
        Controls.AddRange({ClientPanel, RibbonControl, StatusBar})
        StartPosition = FormStartPosition.CenterScreen
    End Sub

    ''' <summary>Shows Message in the status bar; the dialogs' controls call it on their form too.</summary>
    Public Sub SetProgramMessage(ByVal Message As String)
        ProgramMessageBarStaticItem.Caption = Message
        Application.DoEvents()
    End Sub
End Class
End Namespace
