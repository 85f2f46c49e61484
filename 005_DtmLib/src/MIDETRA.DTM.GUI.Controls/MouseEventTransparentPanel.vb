Namespace Global.MIDETRA.DTM.GUI.Controls

    ''' <summary>
    ''' A panel that shows its background but lets the mouse through to the control under it
    ''' (the splitter the node images lie on).
    ''' </summary>
    Public Class MouseEventTransparentPanel
        Inherits Panel

        Private Const WM_NCHITTEST As Integer = &H84
        Private Const HTTRANSPARENT As Integer = -1

        Protected Overrides Sub WndProc(ByRef m As Message)
            If m.Msg = WM_NCHITTEST Then
                m.Result = New IntPtr(HTTRANSPARENT)
                Return
            End If
            MyBase.WndProc(m)
        End Sub

    End Class

End Namespace
