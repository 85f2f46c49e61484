Namespace Global.MIDETRA.DTM.GUI.Controls

    ''' <summary>
    ''' The navigation area: the DTM's function tree.
    ''' </summary>
    Public Class CNavigationArea
        Inherits Panel

        Private m_TreeView As New TreeView()

        Public Sub New()
            m_TreeView.Dock = DockStyle.Fill
            ' Keeps the chosen function highlighted while focus is in the application area.
            m_TreeView.HideSelection = False
            Controls.Add(m_TreeView)
        End Sub

        ''' <summary>
        ''' Callers fill and handle the tree directly; the panel adds no behaviour of its own.
        ''' </summary>
        Public ReadOnly Property TreeView() As TreeView
            Get
                Return m_TreeView
            End Get
        End Property

    End Class

    ''' <summary>
    ''' The DTM's window: identification area (top), navigation area with the function tree (left),
    ''' splitter, application area where a function's panel is shown, and status bar (bottom).
    ''' The identification area holds three lines of two labels each (left and right text).
    ''' </summary>
    Public Class CDtmActiveXInterface
        Inherits UserControl

#Region "Members"

        ''' <summary>
        ''' Holds navigation, splitter and application area, so the identification area and status
        ''' bar can dock around it as a block.
        ''' </summary>
        Private m_MainArea As New Panel()
        Private m_IdentificationArea As New Panel()
        Private m_NavigationArea As New CNavigationArea()
        Private m_Splitter As New Splitter()
        Private m_ApplicationArea As New Panel()
        Private m_StatusBar As New Panel()
        Private m_StatusLabel As New Label()
        ' (line, 0 = left / 1 = right), line 0 = top
        Private m_IdentLabels(2, 1) As Label

#End Region

#Region "Constructor"

        Public Sub New()
            Me.Size = New Size(776, 640)

            m_ApplicationArea.Dock = DockStyle.Fill
            m_Splitter.Dock = DockStyle.Left
            m_Splitter.Width = 19
            ' The navigation area cannot be dragged narrower than 100 pixels.
            m_Splitter.MinSize = 100
            m_NavigationArea.Dock = DockStyle.Left
            m_NavigationArea.Width = 120
            m_MainArea.Dock = DockStyle.Fill
            ' docking runs from the last child to the first: navigation area, splitter, application area
            m_MainArea.Controls.AddRange(New Control() {m_ApplicationArea, m_Splitter, m_NavigationArea})

            m_IdentificationArea.Dock = DockStyle.Top
            m_IdentificationArea.Height = 60
            m_IdentificationArea.BackColor = Color.SteelBlue
            ' A background image set later on the identification area is stretched to fill it.
            m_IdentificationArea.BackgroundImageLayout = ImageLayout.Stretch
            ' The nested fill panels sit between the two 8-pixel side margins added below.
            Dim textContainer As New Panel() With {.Dock = DockStyle.Fill}
            Dim linesContainer As New Panel() With {.Dock = DockStyle.Fill}
            Dim lines As New Panel() With {.Dock = DockStyle.Fill}
            ' lines.Controls(0) is the bottom line, (2) the top line
            For line As Integer = 2 To 0 Step -1
                Dim linePanel As New Panel() With {.Dock = DockStyle.Top, .Height = 28}
                m_IdentLabels(line, 1) = New Label() With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleRight}
                ' The left label is added after the right one, so it docks first at 360 pixels on
                ' the left, and the right-aligned label fills the rest.
                m_IdentLabels(line, 0) = New Label() With {.Dock = DockStyle.Left, .Width = 360, .TextAlign = ContentAlignment.MiddleLeft}
                linePanel.Controls.Add(m_IdentLabels(line, 1))
                linePanel.Controls.Add(m_IdentLabels(line, 0))
                lines.Controls.Add(linePanel)
            Next
            linesContainer.Controls.Add(lines)
            textContainer.Controls.Add(linesContainer)
            m_IdentificationArea.Controls.Add(textContainer)
            ' Added after textContainer, so both margins dock before the fill panel, which then
            ' takes the space between them.
            m_IdentificationArea.Controls.Add(New Panel() With {.Dock = DockStyle.Left, .Width = 8})
            m_IdentificationArea.Controls.Add(New Panel() With {.Dock = DockStyle.Right, .Width = 8})

            m_StatusBar.Dock = DockStyle.Bottom
            m_StatusBar.Height = 24
            Dim statusContainer As New Panel() With {.Dock = DockStyle.Fill}
            m_StatusLabel.Dock = DockStyle.Fill
            m_StatusLabel.TextAlign = ContentAlignment.MiddleLeft
            statusContainer.Controls.Add(m_StatusLabel)
            m_StatusBar.Controls.Add(statusContainer)

            ' The status bar, added last, docks first at the bottom; the identification area then
            ' takes the top and the main area fills what remains.
            Controls.AddRange(New Control() {m_MainArea, m_IdentificationArea, m_StatusBar})
        End Sub

#End Region

#Region "Areas"

        Public ReadOnly Property IdentificationArea() As Panel
            Get
                Return m_IdentificationArea
            End Get
        End Property

        Public ReadOnly Property NavigationArea() As CNavigationArea
            Get
                Return m_NavigationArea
            End Get
        End Property

        Public ReadOnly Property Splitter() As Splitter
            Get
                Return m_Splitter
            End Get
        End Property

        Public ReadOnly Property ApplicationArea() As Panel
            Get
                Return m_ApplicationArea
            End Get
        End Property

        Public ReadOnly Property StatusBar() As Panel
            Get
                Return m_StatusBar
            End Get
        End Property

        ''' <summary>Writes one line (0 = top) of the identification area.</summary>
        Public Sub SetIdentification(ByVal a_Line As Integer, ByVal a_Left As String, ByVal a_Right As String)
            ' a_Line must be 0, 1 or 2, and anything else throws IndexOutOfRangeException from the
            ' array; both texts of the line are replaced.
            m_IdentLabels(a_Line, 0).Text = a_Left
            m_IdentLabels(a_Line, 1).Text = a_Right
        End Sub

        Public Property StatusText() As String
            Get
                Return m_StatusLabel.Text
            End Get
            Set(ByVal value As String)
                ' Shown on one left-aligned line filling the status bar.
                m_StatusLabel.Text = value
            End Set
        End Property

#End Region

    End Class

End Namespace
