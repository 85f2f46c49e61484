Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>HARTLib's images: the diagnosis categories, large and small (placeholders under Resources).</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private m_ResourceManager As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If m_ResourceManager Is Nothing Then
                    m_ResourceManager = New Global.System.Resources.ResourceManager("HARTLib.Resources", GetType(Resources).Assembly)
                End If
                Return m_ResourceManager
            End Get
        End Property

        Friend ReadOnly Property Information() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Information"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Warning() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Warning"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _Error() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Error"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Information1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Information1"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Warning1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Warning1"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _Error1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Error1"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
