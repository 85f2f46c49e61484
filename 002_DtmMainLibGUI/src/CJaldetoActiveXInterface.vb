' Restyles the inherited DTM window and can size its navigation area automatically. The
' identification area is made taller under a gradient image and its child controls are made
' transparent. Thin panels at the edges of the navigation area, application area and status bar
' are each painted as a stack of one-pixel gray lines, and the vertical splitter is painted the
' same way, with node images docked at both ends. The constructor runs InitializeParameter first,
' because the navigation setup reads the automatic-width flag it loads. With automatic width
' enabled, tree expand, collapse and select events move the splitter to fit the measured node
' text, capped at a fraction of the window width. Tree resizes and user splitter drags record the
' current width in m_LastSplitterWidth, so the splitter only grows past it unless reduction is
' allowed.
Option Explicit On
Option Strict On
Imports System.Windows.Forms
Imports MIDETRA.DTM.GUI.Controls
Imports MIDETRA.DTM.DeviceDTM.Presentation
Imports DtmMainLib.Tools

<Global.System.CLSCompliant(False)> _
Public Class CJaldetoActiveXInterface
    Inherits CDtmActiveXInterface

    ''' <summary>
    ''' Added to the identification area's inherited height in InitializeIdentificationArea.
    ''' </summary>
    Private Const m_increaseIdentificationAreaHight As Integer = 30
    Private Const m_textSizeChangingIdentificationArea As Integer = 2
    ''' <summary>
    ''' The six labels are taken by position from three panels inside the identification area. Item
    ''' 0 of each panel goes to a *Right field and item 1 to a *Left field. The Bottom labels come
    ''' from the panel at index 0, Middle from index 1 and Top from index 2.
    ''' </summary>
    Private BottomLineRight As Label
    Private MiddleLineRight As Label
    Private TopLineRight As Label
    Private BottomLineLeft As Label
    Private MiddleLineLeft As Label
    Private TopLineLeft As Label

#Region "Menuelement changing"

    ''' <summary>
    ''' Tree of the inherited navigation area; its handlers are attached with AddHandler in
    ''' InitializeNavigationArea rather than through Handles clauses.
    ''' </summary>
    Private WithEvents m_Tree As TreeView
    Dim m_MyImageIdentificationAreaImage As Image
    Dim m_MyVerticalSplitterNodeTopImage As Image
    Dim m_MyVerticalSplitterNodeBottomImage As Image
    ''' <summary>
    ''' Each pen array holds one color per pixel line. The horizontal arrays are drawn one row per
    ''' index, so their lengths (11, 7, 11, 7, 2) match the heights of the panels they paint. The
    ''' splitter array is drawn as 19 columns from the left edge.
    ''' </summary>
    Private m_HorizontalNavigationAreaTopPanelShadowPens(10) As Pen
    Private m_HorizontalNavigationAreaBottomPanelShadowPens(6) As Pen
    Private m_HorizontalApplicationAreaTopPanelShadowPens(10) As Pen
    Private m_HorizontalApplicationAreaBottomPanelShadowPens(6) As Pen
    Private m_StatusBarTopPanelShadowPens(1) As Pen
    Private m_VerticalSplitterShadowPens(18) As Pen
    ''' <summary>
    ''' Panels docked to edges of the inherited areas purely as surfaces for the shadow painting;
    ''' each paint handler reads its own panel's Width.
    ''' </summary>
    Private ApplicationAreaToolbarPanelToAdd As Panel = New Panel()
    Private ApplicationAreaActionAreaPanelToAdd As Panel = New Panel()
    Private NavigationAreaTopPanelToAdd As Panel = New Panel()
    Private NavigationAreaBottomPanelToAdd As Panel = New Panel()
    Private StatusBarTopPanelToAdd As Panel = New Panel()

#End Region


#Region "Calculate Navigation Area size by parameter"

    ''' <summary>
    ''' Settings read from the XML table in InitializeParameter. The maximum factor is a divisor of
    ''' the window width, so a value of 3 caps the automatic width at a third of it.
    ''' </summary>
    Private m_CalculateNavigationAreaSizeAutomatic As Boolean
    Private m_NavigationAresWithCalculationAtBeginning As Boolean
    Private m_MaximumNavigationAreaSizeFactorOfTotalWindowWidth As Integer
    Private m_MinimumNavigationAreaWidthInPixel As Integer
    Private m_Automatic_Reduce_Navigation_Area_Size As Boolean
    ''' <summary>
    ''' The initializer of 20 is always overwritten by the XML value in InitializeParameter.
    ''' </summary>
    Private m_AdditionalNavigationAreaWidthOffset As Integer = 20
    ''' <summary>
    ''' Navigation width last applied by calculateNavigationAreaWidth, or recorded after a tree
    ''' resize or a user splitter drag. Starting at 0 lets the first calculation apply any positive
    ''' width.
    ''' </summary>
    Private m_LastSplitterWidth As Integer = 0

#End Region

#Region "Variables of GUI"

    Const m_XML_Folder As String = "XMLData"
    Const m_XM_File As String = "DTMCommon.xml"
    Const m_Table_Name As String = "DTM_GUI_NEW_STYLE"
    Const m_TableKey_AutomaticNavigation As String = "AUTOMATIC_NAVIGATION_AREA_WIDTH_CALCULATION"
    Const m_TableKey_InitialWidth As String = "INITIAL_NAVIGATION_AREA_WIDTH"
    Const m_TableKey_AutomaticWidthOnlyAtBeginning As String = "AUTOMATIC_NAVIGATION_AREA_WIDTH_ONLY_AT_BEGINNING"
    Const m_TableKey_MaximumAutomaticWidth As String = "MAXIMUM_AUTOMATIC_CALCULATED_NAVIGATION_AREA_SIZE"
    Const m_TableKey_MinimumAutomaticWidth As String = "MINIMUM_AUTOMATIC_CALCULATED_NAVIGATION_AREA_SIZE"
    Const m_TableKey_AdditionalNavigationAreaWidthOffset As String = "NAVIGATION_AREA_WIDTH_OFFSET"
    Const m_TableKey_AllowAutomaticNavigationAreaWidthReduction As String = "AUTOMATIC_REDUCE_NAVIGATION_AREA_SIZE"
#End Region

    ''' <summary>
    ''' Shadows hides any base member with the same name. Holds the nested identification-area
    ''' control whose three child panels carry the labels.
    ''' </summary>
    Shadows MyControl000 As Control


    ''' <summary>
    ''' InitializeParameter must come before InitializeNavigationArea, which checks the flag it
    ''' loads before attaching the width handlers. The shadow pens are created last, after the paint
    ''' handlers are attached; they are only used when those handlers run.
    ''' </summary>
    Sub New()
        MyBase.Refresh()
        InitializeParameter()
        InitializeHorizontalPanelsForShadows()
        InitializeVerticalSplitter()
        InitializeIdentificationArea()
        InitializeNavigationArea()
        InitializeStatusBar()

        InitializeShadowPens()
    End Sub

    Private Sub InitializeParameter()

        ' Each value is read through CXML by folder, file, table and key.
        m_CalculateNavigationAreaSizeAutomatic = DtmMainLib.Tools.CXML.LoadBooleanFromXML(m_XML_Folder, m_XM_File, m_Table_Name, m_TableKey_AutomaticNavigation)
        m_NavigationAresWithCalculationAtBeginning = DtmMainLib.Tools.CXML.LoadBooleanFromXML(m_XML_Folder, m_XM_File, m_Table_Name, m_TableKey_AutomaticWidthOnlyAtBeginning)
        m_Automatic_Reduce_Navigation_Area_Size = DtmMainLib.Tools.CXML.LoadBooleanFromXML(m_XML_Folder, m_XM_File, m_Table_Name, m_TableKey_AllowAutomaticNavigationAreaWidthReduction)
        m_MaximumNavigationAreaSizeFactorOfTotalWindowWidth = DtmMainLib.Tools.CXML.LoadIntegerFromXML(m_XML_Folder, m_XM_File, m_Table_Name, m_TableKey_MaximumAutomaticWidth)
        m_MinimumNavigationAreaWidthInPixel = DtmMainLib.Tools.CXML.LoadIntegerFromXML(m_XML_Folder, m_XM_File, m_Table_Name, m_TableKey_MinimumAutomaticWidth)
        m_AdditionalNavigationAreaWidthOffset = DtmMainLib.Tools.CXML.LoadIntegerFromXML(m_XML_Folder, m_XM_File, m_Table_Name, m_TableKey_AdditionalNavigationAreaWidthOffset)

        ' With automatic width off, the splitter starts at the configured fixed width, and no tree
        ' handler moves it afterwards.
        If m_CalculateNavigationAreaSizeAutomatic = False Then
            Splitter.SplitPosition = DtmMainLib.Tools.CXML.LoadIntegerFromXML(m_XML_Folder, m_XM_File, m_Table_Name, m_TableKey_InitialWidth)
        End If


    End Sub


    ''' <summary>
    ''' Adds a top panel 11 pixels high and a bottom panel 7 pixels high to both the navigation area
    ''' and the application area. Each panel shares the same light background and is hooked to its
    ''' own paint handler.
    ''' </summary>
    Private Sub InitializeHorizontalPanelsForShadows()
        ' Note: here you have to check if the index is the right one
        Dim myControl00 As Control = MyBase.Controls.Item(1)
        Dim myControl0 As Control = myControl00.Controls.Item(0)

        '==============================

        NavigationAreaTopPanelToAdd.BackColor = Color.FromArgb(246, 246, 246)
        NavigationAreaTopPanelToAdd.Height = 11
        NavigationAreaTopPanelToAdd.Dock = DockStyle.Top
        Me.NavigationArea.Controls.Add(NavigationAreaTopPanelToAdd)
        AddHandler NavigationAreaTopPanelToAdd.Paint, AddressOf horizontalNavigationAreaToolbarPanelPaint

        NavigationAreaBottomPanelToAdd.BackColor = Color.FromArgb(246, 246, 246)
        NavigationAreaBottomPanelToAdd.Height = 7
        NavigationAreaBottomPanelToAdd.Dock = DockStyle.Bottom
        Me.NavigationArea.Controls.Add(NavigationAreaBottomPanelToAdd)
        AddHandler NavigationAreaBottomPanelToAdd.Paint, AddressOf horizontalNavigationAreabottomPanelPaint

        '------------------------------

        ApplicationAreaToolbarPanelToAdd.BackColor = Color.FromArgb(246, 246, 246)
        ApplicationAreaToolbarPanelToAdd.Height = 11
        ApplicationAreaToolbarPanelToAdd.Dock = DockStyle.Top
        Me.ApplicationArea.Controls.Add(ApplicationAreaToolbarPanelToAdd)
        AddHandler ApplicationAreaToolbarPanelToAdd.Paint, AddressOf HorizontalApplicationAreaToolbarPanelPaint

        ApplicationAreaActionAreaPanelToAdd.BackColor = Color.FromArgb(246, 246, 246)
        ApplicationAreaActionAreaPanelToAdd.Height = 7
        ApplicationAreaActionAreaPanelToAdd.Dock = DockStyle.Bottom
        Me.ApplicationArea.Controls.Add(ApplicationAreaActionAreaPanelToAdd)
        AddHandler ApplicationAreaActionAreaPanelToAdd.Paint, AddressOf HorizontalApplicationAreaActionAreaPanelPaint
    End Sub

    ''' <summary>
    ''' The splitter's look comes from VerticalSplitterPaint plus two child panels docked at its top
    ''' and bottom. Each panel is exactly as high as its node image, so the image shows once at each
    ''' end.
    ''' </summary>
    Private Sub InitializeVerticalSplitter()
        ' Because Color is a structure, Nothing here is Color.Empty; VerticalSplitterPaint assigns
        ' it again on every paint.
        Splitter.BackColor = Nothing

        m_MyVerticalSplitterNodeTopImage = My.Resources.TopSplitterNode
        m_MyVerticalSplitterNodeBottomImage = My.Resources.BottomSplitterNode


        AddHandler Splitter.Paint, AddressOf Me.VerticalSplitterPaint


        Dim myTopSplitterPanel As New MouseEventTransparentPanel
        myTopSplitterPanel.BackColor = Nothing
        myTopSplitterPanel.Dock = DockStyle.Top
        myTopSplitterPanel.Height = m_MyVerticalSplitterNodeTopImage.Height
        myTopSplitterPanel.BackgroundImage = m_MyVerticalSplitterNodeTopImage
        Splitter.Controls.Add(myTopSplitterPanel)

        Dim myBottomSplitterPanel As New MouseEventTransparentPanel
        myBottomSplitterPanel.BackColor = Nothing
        myBottomSplitterPanel.Dock = DockStyle.Bottom
        myBottomSplitterPanel.Height = m_MyVerticalSplitterNodeBottomImage.Height
        myBottomSplitterPanel.BackgroundImage = m_MyVerticalSplitterNodeBottomImage
        Splitter.Controls.Add(myBottomSplitterPanel)

        ' Recording the width after a drag makes a width the user chose the baseline for later
        ' automatic growth.
        AddHandler Splitter.SplitterMoved, AddressOf SplitterMovedByUser
    End Sub

    ''' <summary>
    ''' Grows the identification area by m_increaseIdentificationAreaHight pixels under a gradient
    ''' background. Its first three children and all their descendants are made transparent so the
    ''' gradient shows through.
    ''' </summary>
    Private Sub InitializeIdentificationArea()
        m_MyImageIdentificationAreaImage = My.Resources.ColorGradient
        IdentificationArea.BackgroundImage = m_MyImageIdentificationAreaImage



        With Me.IdentificationArea
            .Size = New System.Drawing.Size(Me.IdentificationArea.Size.Width, Me.IdentificationArea.Size.Height + m_increaseIdentificationAreaHight)
        End With

        ' Child controls are taken by index from the inherited layout. If the base class orders or
        ' nests them differently, Item fails for a missing index, and CType throws
        ' InvalidCastException for a control that is not a Panel or Label.
        Dim tempTransparentControl As Control = Me.IdentificationArea.Controls.Item(0)
        SetTransparent(tempTransparentControl)
        ' White text is set only on the first child; SetTransparent before it changes only
        ' BackColor.
        tempTransparentControl.ForeColor = Color.White

        Dim tempTransparentControl2 As Control = Me.IdentificationArea.Controls.Item(1)
        SetTransparent(tempTransparentControl2)

        Dim tempTransparentControl4 As Control = Me.IdentificationArea.Controls.Item(2)
        SetTransparent(tempTransparentControl4)

        Dim tempTransparentControl3 As Control = tempTransparentControl.Controls.Item(0)
        ' MyControl000 is the first child of the first child of the first identification-area
        ' child. Its items 0, 1 and 2 are read as the right, middle and left panels.
        MyControl000 = tempTransparentControl3.Controls.Item(0)
        Dim rightPanel As Panel = CType(MyControl000.Controls.Item(0), Panel)
        Dim middlePanel As Panel = CType(MyControl000.Controls.Item(1), Panel)
        Dim leftPanel As Panel = CType(MyControl000.Controls.Item(2), Panel)

        'Right----------
        BottomLineRight = CType(rightPanel.Controls.Item(0), Label)
        MiddleLineRight = CType(middlePanel.Controls.Item(0), Label)
        TopLineRight = CType(leftPanel.Controls.Item(0), Label)

        'Left-----------
        BottomLineLeft = CType(rightPanel.Controls.Item(1), Label)
        MiddleLineLeft = CType(middlePanel.Controls.Item(1), Label)
        TopLineLeft = CType(leftPanel.Controls.Item(1), Label)

    End Sub

    ''' <summary>
    ''' The NodeMouseClick handler is always attached. The four width handlers are attached only
    ''' when automatic calculation is enabled, and calculateNavigationAreaWidth may detach them
    ''' again after its first run.
    ''' </summary>
    Private Sub InitializeNavigationArea()
        m_Tree = Me.NavigationArea.TreeView
        AddHandler m_Tree.NodeMouseClick, AddressOf Me.m_Tree_NodeMouseClick

        If m_CalculateNavigationAreaSizeAutomatic = True Then
            AddHandler m_Tree.AfterExpand, AddressOf myParameterTreeExpand
            AddHandler m_Tree.AfterCollapse, AddressOf myParameterTreeCollapse
            AddHandler m_Tree.AfterSelect, AddressOf myTreeAfterSelect
            AddHandler m_Tree.SizeChanged, AddressOf myTreeSizeChanged
        End If

    End Sub

    ''' <summary>
    ''' The status bar's first child receives a 2-pixel panel docked at its top, one row for each of
    ''' the two status bar pens.
    ''' </summary>
    Private Sub InitializeStatusBar()
        StatusBarTopPanelToAdd.BackColor = Color.FromArgb(246, 246, 246)
        StatusBarTopPanelToAdd.Height = 2
        StatusBarTopPanelToAdd.Dock = DockStyle.Top
        Me.StatusBar.Controls(0).Controls.Add(StatusBarTopPanelToAdd)
        AddHandler StatusBarTopPanelToAdd.Paint, AddressOf HorizontalStatusBarPanelPaint
    End Sub

    ''' <summary>
    ''' Top-panel gradients start with a light row, drop to the darkest gray at row 1 and then
    ''' lighten row by row. Bottom panels darken from top to bottom instead. The splitter darkens
    ''' sharply at column 5 and lightens again toward column 18.
    ''' </summary>
    Private Sub InitializeShadowPens()
        ' Navigation area top panel
        m_HorizontalNavigationAreaTopPanelShadowPens(0) = New Pen(Color.FromArgb(236, 236, 236))
        m_HorizontalNavigationAreaTopPanelShadowPens(1) = New Pen(Color.FromArgb(199, 199, 199))
        m_HorizontalNavigationAreaTopPanelShadowPens(2) = New Pen(Color.FromArgb(203, 203, 203))
        m_HorizontalNavigationAreaTopPanelShadowPens(3) = New Pen(Color.FromArgb(209, 209, 209))
        m_HorizontalNavigationAreaTopPanelShadowPens(4) = New Pen(Color.FromArgb(215, 215, 215))
        m_HorizontalNavigationAreaTopPanelShadowPens(5) = New Pen(Color.FromArgb(221, 221, 221))
        m_HorizontalNavigationAreaTopPanelShadowPens(6) = New Pen(Color.FromArgb(227, 227, 227))
        m_HorizontalNavigationAreaTopPanelShadowPens(7) = New Pen(Color.FromArgb(233, 233, 233))
        m_HorizontalNavigationAreaTopPanelShadowPens(8) = New Pen(Color.FromArgb(237, 237, 237))
        m_HorizontalNavigationAreaTopPanelShadowPens(9) = New Pen(Color.FromArgb(240, 240, 240))
        m_HorizontalNavigationAreaTopPanelShadowPens(10) = New Pen(Color.FromArgb(243, 243, 243))

        ' Navigation area bottom panel
        m_HorizontalNavigationAreaBottomPanelShadowPens(0) = New Pen(Color.FromArgb(239, 239, 239))
        m_HorizontalNavigationAreaBottomPanelShadowPens(1) = New Pen(Color.FromArgb(238, 238, 238))
        m_HorizontalNavigationAreaBottomPanelShadowPens(2) = New Pen(Color.FromArgb(236, 236, 236))
        m_HorizontalNavigationAreaBottomPanelShadowPens(3) = New Pen(Color.FromArgb(230, 230, 230))
        m_HorizontalNavigationAreaBottomPanelShadowPens(4) = New Pen(Color.FromArgb(226, 226, 226))
        m_HorizontalNavigationAreaBottomPanelShadowPens(5) = New Pen(Color.FromArgb(222, 222, 222))
        m_HorizontalNavigationAreaBottomPanelShadowPens(6) = New Pen(Color.FromArgb(222, 222, 222))

        ' Application area top panel
        m_HorizontalApplicationAreaTopPanelShadowPens(0) = New Pen(Color.FromArgb(236, 236, 236))
        m_HorizontalApplicationAreaTopPanelShadowPens(1) = New Pen(Color.FromArgb(199, 199, 199))
        m_HorizontalApplicationAreaTopPanelShadowPens(2) = New Pen(Color.FromArgb(203, 203, 203))
        m_HorizontalApplicationAreaTopPanelShadowPens(3) = New Pen(Color.FromArgb(209, 209, 209))
        m_HorizontalApplicationAreaTopPanelShadowPens(4) = New Pen(Color.FromArgb(215, 215, 215))
        m_HorizontalApplicationAreaTopPanelShadowPens(5) = New Pen(Color.FromArgb(221, 221, 221))
        m_HorizontalApplicationAreaTopPanelShadowPens(6) = New Pen(Color.FromArgb(227, 227, 227))
        m_HorizontalApplicationAreaTopPanelShadowPens(7) = New Pen(Color.FromArgb(233, 233, 233))
        m_HorizontalApplicationAreaTopPanelShadowPens(8) = New Pen(Color.FromArgb(237, 237, 237))
        m_HorizontalApplicationAreaTopPanelShadowPens(9) = New Pen(Color.FromArgb(240, 240, 240))
        m_HorizontalApplicationAreaTopPanelShadowPens(10) = New Pen(Color.FromArgb(243, 243, 243))


        ' Application area bottom panel
        m_HorizontalApplicationAreaBottomPanelShadowPens(0) = New Pen(Color.FromArgb(239, 239, 239))
        m_HorizontalApplicationAreaBottomPanelShadowPens(1) = New Pen(Color.FromArgb(238, 238, 238))
        m_HorizontalApplicationAreaBottomPanelShadowPens(2) = New Pen(Color.FromArgb(236, 236, 236))
        m_HorizontalApplicationAreaBottomPanelShadowPens(3) = New Pen(Color.FromArgb(230, 230, 230))
        m_HorizontalApplicationAreaBottomPanelShadowPens(4) = New Pen(Color.FromArgb(226, 226, 226))
        m_HorizontalApplicationAreaBottomPanelShadowPens(5) = New Pen(Color.FromArgb(222, 222, 222))
        m_HorizontalApplicationAreaBottomPanelShadowPens(6) = New Pen(Color.FromArgb(222, 222, 222))

        ' Vertical splitter
        m_VerticalSplitterShadowPens(0) = New Pen(Color.FromArgb(238, 238, 238))
        m_VerticalSplitterShadowPens(1) = New Pen(Color.FromArgb(238, 238, 238))
        m_VerticalSplitterShadowPens(2) = New Pen(Color.FromArgb(241, 241, 241))
        m_VerticalSplitterShadowPens(3) = New Pen(Color.FromArgb(243, 243, 243))
        m_VerticalSplitterShadowPens(4) = New Pen(Color.FromArgb(235, 235, 235))
        m_VerticalSplitterShadowPens(5) = New Pen(Color.FromArgb(183, 183, 183))
        m_VerticalSplitterShadowPens(6) = New Pen(Color.FromArgb(191, 191, 191))
        m_VerticalSplitterShadowPens(7) = New Pen(Color.FromArgb(195, 195, 195))
        m_VerticalSplitterShadowPens(8) = New Pen(Color.FromArgb(199, 199, 199))
        m_VerticalSplitterShadowPens(9) = New Pen(Color.FromArgb(202, 202, 202))
        m_VerticalSplitterShadowPens(10) = New Pen(Color.FromArgb(205, 205, 205))
        m_VerticalSplitterShadowPens(11) = New Pen(Color.FromArgb(209, 209, 209))
        m_VerticalSplitterShadowPens(12) = New Pen(Color.FromArgb(214, 214, 214))
        m_VerticalSplitterShadowPens(13) = New Pen(Color.FromArgb(219, 219, 219))
        m_VerticalSplitterShadowPens(14) = New Pen(Color.FromArgb(225, 225, 225))
        m_VerticalSplitterShadowPens(15) = New Pen(Color.FromArgb(230, 230, 230))
        m_VerticalSplitterShadowPens(16) = New Pen(Color.FromArgb(236, 236, 236))
        m_VerticalSplitterShadowPens(17) = New Pen(Color.FromArgb(239, 239, 239))
        m_VerticalSplitterShadowPens(18) = New Pen(Color.FromArgb(242, 242, 242))

        ' Status bar
        m_StatusBarTopPanelShadowPens(0) = New Pen(Color.FromArgb(215, 215, 215))
        m_StatusBarTopPanelShadowPens(1) = New Pen(Color.FromArgb(215, 215, 215))

    End Sub



#Region "Menuelement changing"

    ' Tree
    Private Function MaximumTreeViewWide(ByVal myNodes As TreeNodeCollection) As Integer
        ' Walks the subtree of the first root node of m_Tree, starting from 0. Any exception, such
        ' as Item(0) failing on an empty tree, yields 0, which calculateNavigationAreaWidth then
        ' raises to the configured minimum.
        Dim myCount As Integer = 0
        Try
            myCount = Math.Max(myCount, LoopChildrenCalculateWidth(m_Tree.Nodes.Item(0), myCount))
        Catch ex As Exception
            myCount = 0
        End Try
        Return myCount
    End Function

    ''' <summary>
    ''' Returns the widest expanded descendant of node, measured as text width plus (Level + 1)
    ''' indents plus the configured offset, and carries the running maximum down through maxWidth.
    ''' Example: with an indent of 19 and an offset of 20, a level-1 child with text 80 pixels wide
    ''' gives 80 + 2 * 19 + 20 = 138. A collapsed node contributes nothing, and the node's own text
    ''' is not measured.
    ''' </summary>
    Private Function LoopChildrenCalculateWidth(ByVal node As TreeNode, ByVal maxWidth As Integer) As Integer
        Dim levelSize As Integer = calculateLevelSize(node)
        If node.IsExpanded Then
            Dim childNode As TreeNode
            For Each childNode In node.Nodes
                maxWidth = Math.Max(maxWidth, (System.Windows.Forms.TextRenderer.MeasureText(childNode.Text, m_Tree.Font).Width) + (childNode.Level + 1) * levelSize + m_AdditionalNavigationAreaWidthOffset)
                ' Recurses only into children that have nodes; the recursive call returns maxWidth
                ' unchanged when that child is collapsed.
                If childNode.GetNodeCount(False) > 0 Then
                    maxWidth = Math.Max(maxWidth, LoopChildrenCalculateWidth(childNode, maxWidth))
                End If
            Next childNode
        End If
        Return maxWidth

    End Function

    Private Function calculateLevelSize(ByVal node As TreeNode) As Integer
        ' The indent per level is estimated as the right edge of the first root node minus
        ' its text width. This depends on the font. An empty tree throws here, and
        ' MaximumTreeViewWide catches it.
        Dim tempMyLevelSize As Integer = Me.m_Tree.Nodes.Item(0).Bounds.Right - (System.Windows.Forms.TextRenderer.MeasureText(m_Tree.Nodes.Item(0).Text, m_Tree.Font).Width)
        Return tempMyLevelSize

    End Function

    ''' <summary>
    ''' Depth-first: sets BackColor on the control, then on every descendant.
    ''' </summary>
    Private Sub SetTransparent(ByVal a_control As Control)
        a_control.BackColor = Color.Transparent
        For i As Integer = 0 To a_control.Controls.Count - 1
            SetTransparent(a_control.Controls.Item(i))
        Next i
    End Sub

#End Region

#Region "Calculate Navigation Area size by parameter"

    ''' <summary>
    ''' The desired width is the measured tree width, raised to at least the configured minimum. It
    ''' is clamped to a cap of Me.Width divided by the factor, and the factor must be non-zero for
    ''' the conversion to succeed. Example: Width 900 and factor 3 give a cap of 300. A tree needing
    ''' 220 with minimum 150 gives 220, while a tree needing 400 gives 300.
    ''' </summary>
    Private Sub calculateNavigationAreaWidth()
        ' CType rounds the Double to the nearest Integer, with halves going to the even value.
        Dim myCurrentNavigationAreaSize As Integer = CType(Me.Width * (1 / m_MaximumNavigationAreaSizeFactorOfTotalWindowWidth), Integer)

        Dim myNewNavigationAreaSize As Integer = MaximumTreeViewWide(m_Tree.Nodes)
        Dim temp_myMinimumNavigationAreaWidthInPixel As Integer

        If myNewNavigationAreaSize < m_MinimumNavigationAreaWidthInPixel Then
            temp_myMinimumNavigationAreaWidthInPixel = m_MinimumNavigationAreaWidthInPixel
        Else
            temp_myMinimumNavigationAreaWidthInPixel = myNewNavigationAreaSize
        End If

        If temp_myMinimumNavigationAreaWidthInPixel <= myCurrentNavigationAreaSize Then
            ' The new width is applied only when it exceeds the last recorded width, or always
            ' when reduction is allowed. Example: a last width of 250 and a desired width of 220
            ' leave the splitter at 250 unless m_Automatic_Reduce_Navigation_Area_Size is set.
            If (m_LastSplitterWidth < temp_myMinimumNavigationAreaWidthInPixel) Or m_Automatic_Reduce_Navigation_Area_Size = True Then
                Splitter.SplitPosition = temp_myMinimumNavigationAreaWidthInPixel
                ' Stores the position actually set, which becomes the baseline for the next
                ' comparison.
                m_LastSplitterWidth = Splitter.SplitPosition
            End If
        Else

            If (m_LastSplitterWidth < myCurrentNavigationAreaSize) Or m_Automatic_Reduce_Navigation_Area_Size = True Then
                Splitter.SplitPosition = myCurrentNavigationAreaSize
                m_LastSplitterWidth = Splitter.SplitPosition
            End If

        End If
        ' In only-at-beginning mode the handlers are detached after the first calculation, whether
        ' or not it moved the splitter. SplitterMovedByUser stays attached.
        If m_NavigationAresWithCalculationAtBeginning = True Then
            RemoveHandler m_Tree.AfterExpand, AddressOf myParameterTreeExpand
            RemoveHandler m_Tree.AfterCollapse, AddressOf myParameterTreeCollapse
            RemoveHandler m_Tree.AfterSelect, AddressOf myTreeAfterSelect
            RemoveHandler m_Tree.SizeChanged, AddressOf myTreeSizeChanged
        End If

    End Sub

    ''' <summary>
    ''' Expanding or collapsing changes which nodes are visible, and so the measured width; both
    ''' events recalculate.
    ''' </summary>
    Private Sub myParameterTreeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        calculateNavigationAreaWidth()

    End Sub

    Private Sub myParameterTreeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        calculateNavigationAreaWidth()

    End Sub
    Private Sub myTreeAfterSelect(ByVal sender As Object, ByVal e As System.EventArgs)

        calculateNavigationAreaWidth()

    End Sub

    ''' <summary>
    ''' Keeps m_LastSplitterWidth in step with widths set outside calculateNavigationAreaWidth; this
    ''' handler is detached together with the others in only-at-beginning mode.
    ''' </summary>
    Private Sub myTreeSizeChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        m_LastSplitterWidth = Me.NavigationArea.Width
    End Sub
#End Region

    ''' <summary>
    ''' A left click on a collapsed node with children expands it, unless the click hit the
    ''' plus/minus glyph, which the TreeView toggles by itself. Clicking an expanded node does not
    ''' collapse it. With automatic width enabled, the expansion raises AfterExpand and so a width
    ''' recalculation.
    ''' </summary>
    Private Sub m_Tree_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs)
        If e.Button = MouseButtons.Left Then
            If e.Node.Nodes.Count > 0 And Not e.Node.IsExpanded And m_Tree.HitTest(e.Location).Location <> TreeViewHitTestLocations.PlusMinus Then
                e.Node.Expand()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike myTreeSizeChanged, this handler is never detached, so user drags are always recorded.
    ''' </summary>
    Private Sub SplitterMovedByUser(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs)
        m_LastSplitterWidth = Me.NavigationArea.Width
    End Sub

    ''' <summary>
    ''' Draws one horizontal line per pen across the panel's full width, with row y using pen y.
    ''' Rows below the panel's height would be cut off, so pen count and panel height are kept
    ''' equal.
    ''' </summary>
    Private Sub horizontalNavigationAreaToolbarPanelPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim myWidth As Integer = NavigationAreaTopPanelToAdd.Width
        For myHeight As Integer = 0 To m_HorizontalNavigationAreaTopPanelShadowPens.Length - 1
            Dim myPointLeft As New Point(0, myHeight)
            Dim myPointRight As New Point(myWidth, myHeight)
            e.Graphics.DrawLine(m_HorizontalNavigationAreaTopPanelShadowPens(myHeight), myPointLeft, myPointRight)
        Next myHeight

    End Sub


    ''' <summary>
    ''' Same row-per-pen drawing as the navigation-area top panel, using the 11 application-area top
    ''' pens.
    ''' </summary>
    Private Sub HorizontalApplicationAreaToolbarPanelPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim myWidth As Integer = ApplicationAreaToolbarPanelToAdd.Width
        For myHeight As Integer = 0 To m_HorizontalApplicationAreaTopPanelShadowPens.Length - 1
            Dim myPointLeft As New Point(0, myHeight)
            Dim myPointRight As New Point(myWidth, myHeight)
            e.Graphics.DrawLine(m_HorizontalApplicationAreaTopPanelShadowPens(myHeight), myPointLeft, myPointRight)
        Next myHeight

    End Sub

    ''' <summary>
    ''' Same row-per-pen drawing, using the 7 application-area bottom pens on the 7-pixel panel.
    ''' </summary>
    Private Sub HorizontalApplicationAreaActionAreaPanelPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim myWidth As Integer = ApplicationAreaActionAreaPanelToAdd.Width
        For myHeight As Integer = 0 To m_HorizontalApplicationAreaBottomPanelShadowPens.Length - 1
            Dim myPointLeft As New Point(0, myHeight)
            Dim myPointRight As New Point(myWidth, myHeight)
            e.Graphics.DrawLine(m_HorizontalApplicationAreaBottomPanelShadowPens(myHeight), myPointLeft, myPointRight)
        Next myHeight

    End Sub

    ''' <summary>
    ''' Same row-per-pen drawing, using the 7 navigation-area bottom pens on the 7-pixel panel.
    ''' </summary>
    Private Sub horizontalNavigationAreabottomPanelPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim myWidth As Integer = NavigationAreaBottomPanelToAdd.Width
        For myHeight As Integer = 0 To m_HorizontalNavigationAreaBottomPanelShadowPens.Length - 1
            Dim myPointLeft As New Point(0, myHeight)
            Dim myPointRight As New Point(myWidth, myHeight)
            e.Graphics.DrawLine(m_HorizontalNavigationAreaBottomPanelShadowPens(myHeight), myPointLeft, myPointRight)
        Next myHeight

    End Sub

    ''' <summary>
    ''' Unlike the other panel handlers, the line length is the width of this whole control, not of
    ''' the status bar panel.
    ''' </summary>
    Private Sub HorizontalStatusBarPanelPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim myWidth As Integer = Me.Width
        For myHeight As Integer = 0 To m_StatusBarTopPanelShadowPens.Length - 1
            Dim myPointLeft As New Point(0, myHeight)
            Dim myPointRight As New Point(myWidth, myHeight)
            e.Graphics.DrawLine(m_StatusBarTopPanelShadowPens(myHeight), myPointLeft, myPointRight)
        Next myHeight

    End Sub

    ''' <summary>
    ''' Draws 19 vertical lines over the splitter's full client height, with column x using pen x.
    ''' </summary>
    Private Sub VerticalSplitterPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Splitter.BackColor = Nothing
        Dim myHeight As Integer = Splitter.ClientRectangle.Height
        For myWidth As Integer = 0 To m_VerticalSplitterShadowPens.Length - 1
            Dim myPointTop As New Point(myWidth, 0)
            Dim myPointBottom As New Point(myWidth, myHeight)
            e.Graphics.DrawLine(m_VerticalSplitterShadowPens(myWidth), myPointTop, myPointBottom)
        Next myWidth
    End Sub


End Class
