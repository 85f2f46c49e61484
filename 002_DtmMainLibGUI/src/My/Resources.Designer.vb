Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>The images of the DTM window (placeholders under Resources).</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private m_ResourceManager As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If m_ResourceManager Is Nothing Then
                    m_ResourceManager = New Global.System.Resources.ResourceManager("DtmMainLib.GUI.Resources", GetType(Resources).Assembly)
                End If
                Return m_ResourceManager
            End Get
        End Property

        Friend ReadOnly Property TopSplitterNode() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TopSplitterNode"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property BottomSplitterNode() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("BottomSplitterNode"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ColorGradient() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ColorGradient"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
