Option Strict On
Option Explicit On

' Hand-written in the shape of the StronglyTypedResourceBuilder output for My Project/Resources.resx.
Namespace My.Resources

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("LicenseCore.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property AssemblyName() As String
            Get
                Return ResourceManager.GetString("AssemblyName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property banner_lorvavex() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("banner_lorvavex", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property LogoMinetra() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("LogoMinetra", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property LogoMinetra2() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("LogoMinetra2", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Symbol_Check() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Symbol_Check", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Symbol_Delete_12x12() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Symbol_Delete_12x12", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Symbol_Restricted_12x12() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Symbol_Restricted_12x12", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
