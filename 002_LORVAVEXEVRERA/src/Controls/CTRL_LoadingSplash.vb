' Shows a loading overlay on a parent control. Each constructor runs InitializeComponent and then
' InitializeControl, which attaches the overlay to the parent and shows only the layout items for
' the chosen loading type. It then hides the overlay, centres it in the parent's client area and,
' if asked, re-centres it whenever that area resizes. Callers update the caption, description and
' progress through the Set methods; each one stores its value behind a read-only property and
' pushes it to its label or progress bar. Show sets both texts, raises the overlay and makes it
' visible.
Imports DevExpress.Utils
Imports DevExpress.XtraLayout

Namespace Controls
Partial Public Class CTRL_LoadingSplash

#Region "Propiedades"

    Private m_Caption As String
    Public ReadOnly Property Caption() As String
        Get
            Return m_Caption
        End Get
    End Property

    Private m_Description As String
    Public ReadOnly Property Description() As String
        Get
            Return m_Description
        End Get
    End Property

    Private m_LoadingType As eLoadingType
    Public ReadOnly Property LoadingType() As eLoadingType
        Get
            Return m_LoadingType
        End Get
    End Property

    Private m_ProgressValue As Integer
    Public ReadOnly Property ProgressValue() As Integer
        Get
            Return m_ProgressValue
        End Get
    End Property

#End Region

#Region "Enumeraciones"

    Enum eLoadingType
        LoadingImage
        ProgressBar
        MarqueeProgressBar
    End Enum

#End Region

#Region "Metodos Publicos"

    ''' <summary>
    ''' The shorter constructors default to the loading image type, default text alignment and
    ''' re-centring when the parent resizes.
    ''' </summary>
    Sub New(ByVal Parent As Control)
        InitializeComponent()
        InitializeControl(Parent, eLoadingType.LoadingImage, HorzAlignment.Default, True)
    End Sub

    Sub New(ByVal Parent As Control, LoadingType As eLoadingType)
        InitializeComponent()
        InitializeControl(Parent, LoadingType, HorzAlignment.Default, True)
    End Sub

    Sub New(ByVal Parent As Control, LoadingType As eLoadingType, TextAlign As HorzAlignment)
        InitializeComponent()
        InitializeControl(Parent, LoadingType, TextAlign, True)
    End Sub

    Sub New(ByVal Parent As Control, LoadingType As eLoadingType, TextAlign As HorzAlignment, HandleParentSize As Boolean)
        InitializeComponent()
        InitializeControl(Parent, LoadingType, TextAlign, HandleParentSize)
    End Sub

    Private Sub Parent_ClientSizeChanged(sender As Object, e As EventArgs)
        CalculateCenter()
    End Sub

    Private Sub InitializeControl(ByVal Parent As Control, LoadingType As eLoadingType, TextAlign As HorzAlignment, HandleParentSize As Boolean)
        ' Setting Parent adds the overlay to the parent's controls, and the later centring and
        ' resize handler both read this Parent.
        Me.Parent = Parent
        ' Must be set before SetupControl, which reads it through the LoadingType property.
        m_LoadingType = LoadingType
        SetupControl()
        If Me.Parent IsNot Nothing Then
            ' Stays invisible until Show is called.
            Me.Hide()
            CalculateCenter()
            If HandleParentSize Then
                AddHandler Me.Parent.ClientSizeChanged, AddressOf Parent_ClientSizeChanged
            End If
        End If
        CaptionLabelControl.Appearance.TextOptions.HAlignment = TextAlign
        DescriptionLabelControl.Appearance.TextOptions.HAlignment = TextAlign
        Me.BringToFront()
    End Sub

    Private Sub SetupControl()
        ' Every item is hidden first so that only the chosen type's items end up visible; the two
        ' empty space items appear only with the loading image.
        ImageLoadingLayoutControlItem.Visibility = Utils.LayoutVisibility.Never
        ProgressBarLayoutControlItem.Visibility = Utils.LayoutVisibility.Never
        MarqueeLayoutControlItem.Visibility = Utils.LayoutVisibility.Never
        EmptySpaceItem1.Visibility = Utils.LayoutVisibility.Never
        EmptySpaceItem2.Visibility = Utils.LayoutVisibility.Never
        Select Case LoadingType
            Case eLoadingType.LoadingImage
                ImageLoadingLayoutControlItem.Visibility = Utils.LayoutVisibility.Always
                EmptySpaceItem1.Visibility = Utils.LayoutVisibility.Always
                EmptySpaceItem2.Visibility = Utils.LayoutVisibility.Always
            Case eLoadingType.ProgressBar
                ProgressBarLayoutControlItem.Visibility = Utils.LayoutVisibility.Always
            Case eLoadingType.MarqueeProgressBar
                MarqueeLayoutControlItem.Visibility = Utils.LayoutVisibility.Always
        End Select
    End Sub

    Public Sub SetCaption(ByVal Caption As String)
        m_Caption = Caption
        CaptionLabelControl.Text = m_Caption
    End Sub

    Public Sub SetDescription(ByVal Description As String)
        m_Description = Description
        DescriptionLabelControl.Text = m_Description
    End Sub

    Public Sub SetProgressValue(ByVal Value As Integer)
        Dim newValue As Integer = Value
        ' Clamps the value to 0..100, so -5 stores 0 and 150 stores 100.
        If newValue <= 0 Then newValue = 0
        If newValue >= 100 Then newValue = 100
        m_ProgressValue = newValue
        LoadingProgressBarControl.EditValue = newValue
    End Sub

    Public Sub CalculateCenter()
        CalculateCenter(Me.Parent)
    End Sub

    Private Sub CalculateCenter(ByVal Ctrl As Control)
        If Ctrl IsNot Nothing Then
            ' CInt rounds half to even, so a parent width of 801 and overlay width of 300 give
            ' (801-300)/2 = 250.5, which becomes 250; an overlay larger than the parent gets
            ' negative coordinates.
            Me.Location = New Point(CInt((Ctrl.ClientSize.Width - Me.Size.Width) / 2), CInt((Ctrl.ClientSize.Height - Me.Size.Height) / 2))
        End If
    End Sub

    Public Overloads Sub Show(ByVal Caption As String, ByVal Description As String)
        SetCaption(Caption)
        SetDescription(Description)
        ' Raises the overlay above any sibling controls added after it was constructed.
        Me.BringToFront()
        MyBase.Show()
    End Sub

#End Region

End Class
End Namespace
