'------------------------------------------------------------------------------
' Strongly typed access to My Project\Resources.resx: blank placeholder images and the
' assemblies that Main loads when they are not on disk.
'------------------------------------------------------------------------------

Option Strict On
Option Explicit On

Namespace My.Resources

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("VelbeZo.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property ok() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ok"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property banner() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("banner"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property sendToTablet() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("sendToTablet"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property lorvoto_transfiriendo_archivo() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("lorvoto_transfiriendo_archivo"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property lorvoto_firmando() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("lorvoto_firmando"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property lorvoto_exito() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("lorvoto_exito"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property lorvoto_error() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("lorvoto_error"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Model() As Byte()
            Get
                Return CType(ResourceManager.GetObject("Model"), Byte())
            End Get
        End Property

        Friend ReadOnly Property Ionic_Zip() As Byte()
            Get
                Return CType(ResourceManager.GetObject("Ionic_Zip"), Byte())
            End Get
        End Property

        Friend ReadOnly Property itextsharp() As Byte()
            Get
                Return CType(ResourceManager.GetObject("itextsharp"), Byte())
            End Get
        End Property
    End Module
End Namespace
