' Stand-in for ComponentOne's C1.Win.C1FlexGrid.C1FlexGrid control: a small owner-drawn grid with
' a fixed header row, typed cells (empty = Nothing) and an in-place text editor. Written from what
' the callers in 004_PrFuncha45d001 use.
Imports System.Collections.Generic
Imports System.ComponentModel

Namespace Global.C1.Win.C1FlexGrid

  Public Class C1FlexGrid
    Inherits Control
    Implements ISupportInitialize

#Region "Fields"
    Friend m_Cells As New List(Of Object())
    Private m_Rows As RowCollection
    Private m_Cols As ColumnCollection
    Private m_Row As Integer = 1
    Private m_Col As Integer
    Private m_Top As Integer               ' first scrollable row shown
    Private m_Editor As New TextBox With {.Visible = False, .BorderStyle = System.Windows.Forms.BorderStyle.None}
    Private m_Editing As Boolean
    Private m_Committing As Boolean
    Private m_VBar As New VScrollBar With {.Visible = False}
    Private m_ColumnInfo As String = ""
    ''' <summary>
    ''' StyleInfo is only stored and never parsed here, unlike the library grid, where setting it
    ''' changes the grid's styles.
    ''' </summary>
    Public Property StyleInfo As String = ""
    Public Property ExtendLastCol As Boolean
    ''' <summary>
    ''' Only the Vertical flag is read, by OnPaint, so this stub never shows a horizontal scroll bar
    ''' and never scrolls columns, unlike the library grid.
    ''' </summary>
    Public Property ScrollBars As ScrollBars = ScrollBars.Both
    ''' <summary>
    ''' AllowDragging is only stored and nothing reads it, so columns and rows cannot be dragged
    ''' here, unlike the library grid.
    ''' </summary>
    Public Property AllowDragging As AllowDraggingEnum
#End Region

#Region "Events"
    Public Event ValidateEdit As ValidateEditEventHandler
    Public Event AfterEdit As RowColEventHandler
    Public Event AfterRowColChange As RangeEventHandler
#End Region

#Region "Construction and data"
    Public Sub New()
      SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
      m_Rows = New RowCollection(Me)
      m_Cols = New ColumnCollection(Me)
      BackColor = SystemColors.Window
      Controls.Add(m_Editor) : Controls.Add(m_VBar)
      AddHandler m_Editor.KeyDown, AddressOf Editor_KeyDown
      AddHandler m_Editor.LostFocus, Sub() FinishEdit()
      AddHandler m_VBar.Scroll, Sub(a_S As Object, a_E As ScrollEventArgs)
                                  m_Top = a_E.NewValue
                                  Invalidate()
                                End Sub
      m_Cols.Resize(10)
      m_Rows.Count = 50
    End Sub

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
      Invalidate()
    End Sub

    ''' <summary>Cell value: Integer, Double, String or Nothing (empty). Row 0 is the header.</summary>
    Default Public Property Item(a_Row As Integer, a_Col As Integer) As Object
      Get
        Return m_Cells(a_Row)(a_Col)
      End Get
      Set(a_Value As Object)
        m_Cells(a_Row)(a_Col) = a_Value
        Invalidate()
      End Set
    End Property

    Public ReadOnly Property Rows As RowCollection
      Get
        Return m_Rows
      End Get
    End Property

    Public ReadOnly Property Cols As ColumnCollection
      Get
        Return m_Cols
      End Get
    End Property

    ''' <summary>The in-place text box used while editing.</summary>
    Public ReadOnly Property Editor As Control
      Get
        Return m_Editor
      End Get
    End Property

    ''' <summary>Designer column layout: "count,fixed,...,Columns:0{Width:60;Caption:"..";AllowEditing:False;Style:"DataType:System.Double;";}	1{...}".</summary>
    Public Property ColumnInfo As String
      Get
        Return m_ColumnInfo
      End Get
      Set(a_Value As String)
        m_ColumnInfo = If(a_Value, "")
        Dim l_Head() As String = m_ColumnInfo.Split(","c)
        Dim l_N As Integer
        If Integer.TryParse(l_Head(0), l_N) Then m_Cols.Resize(l_N)
        If l_Head.Length > 1 Then Integer.TryParse(l_Head(1), m_Cols.Fixed)
        Dim l_At As Integer = m_ColumnInfo.IndexOf("Columns:")
        If l_At < 0 Then Return
        For Each l_Block As String In m_ColumnInfo.Substring(l_At + 8).Split({vbTab}, StringSplitOptions.RemoveEmptyEntries)
          Dim l_B As Integer = l_Block.IndexOf("{"c)
          Dim l_I As Integer
          If l_B < 0 OrElse Not Integer.TryParse(l_Block.Substring(0, l_B), l_I) OrElse l_I >= m_Cols.Count Then Continue For
          Dim l_C As Column = m_Cols(l_I)
          For Each l_Item As String In SplitOutsideQuotes(l_Block.Substring(l_B + 1).TrimEnd("}"c))
            Dim l_K As Integer = l_Item.IndexOf(":"c)
            If l_K < 0 Then Continue For
            Dim l_V As String = l_Item.Substring(l_K + 1).Trim(""""c)
            Select Case l_Item.Substring(0, l_K)
              Case "Width" : Integer.TryParse(l_V, l_C.m_Width)
              Case "Caption" : l_C.Caption = l_V
              Case "AllowEditing" : l_C.m_AllowEditing = l_V <> "False"
              Case "Style"
                Dim l_D As Integer = l_V.IndexOf("DataType:")
                If l_D >= 0 Then l_C.m_DataType = Type.GetType(l_V.Substring(l_D + 9).Split(";"c)(0))
            End Select
          Next
        Next
        Invalidate()
      End Set
    End Property

    Private Shared Function SplitOutsideQuotes(a_Text As String) As List(Of String)
      Dim l_List As New List(Of String)
      Dim l_Start As Integer = 0, l_Quoted As Boolean = False
      For l_I As Integer = 0 To a_Text.Length - 1
        If a_Text(l_I) = """"c Then l_Quoted = Not l_Quoted
        If a_Text(l_I) = ";"c AndAlso Not l_Quoted Then l_List.Add(a_Text.Substring(l_Start, l_I - l_Start)) : l_Start = l_I + 1
      Next
      If l_Start < a_Text.Length Then l_List.Add(a_Text.Substring(l_Start))
      Return l_List
    End Function
#End Region

#Region "Cursor"
    Public Property Row As Integer
      Get
        Return m_Row
      End Get
      Set(a_Value As Integer)
        [Select](a_Value, m_Col)
      End Set
    End Property

    Public Property Col As Integer
      Get
        Return m_Col
      End Get
      Set(a_Value As Integer)
        [Select](m_Row, a_Value)
      End Set
    End Property

    ''' <summary>Moves the cursor, scrolls it into view and raises AfterRowColChange when it moved.</summary>
    Public Overloads Sub [Select](a_Row As Integer, a_Col As Integer)
      If m_Editing Then FinishEdit()
      a_Row = Math.Max(m_Rows.Fixed, Math.Min(m_Rows.Count - 1, a_Row))
      a_Col = Math.Max(0, Math.Min(m_Cols.Count - 1, a_Col))
      If a_Row = m_Row AndAlso a_Col = m_Col Then Return
      m_Row = a_Row : m_Col = a_Col
      Dim l_Visible As Integer = VisibleRows()
      If m_Row < m_Top + m_Rows.Fixed Then m_Top = m_Row - m_Rows.Fixed
      If m_Row >= m_Top + m_Rows.Fixed + l_Visible Then m_Top = m_Row - m_Rows.Fixed - l_Visible + 1
      Invalidate()
      RaiseEvent AfterRowColChange(Me, New RangeEventArgs)
    End Sub
#End Region

#Region "Layout and painting"
    Private Function VisibleRows() As Integer
      Return Math.Max(1, ClientSize.Height \ m_Rows.DefaultSize - m_Rows.Fixed)
    End Function

    Private Function ColRect(a_Col As Integer) As Rectangle
      Dim l_X As Integer = 0
      For l_I As Integer = 0 To a_Col - 1
        l_X += m_Cols(l_I).m_Width
      Next
      Dim l_W As Integer = m_Cols(a_Col).m_Width
      If ExtendLastCol AndAlso a_Col = m_Cols.Count - 1 Then l_W = Math.Max(l_W, ClientSize.Width - If(m_VBar.Visible, m_VBar.Width, 0) - l_X)
      Return New Rectangle(l_X, 0, l_W, m_Rows.DefaultSize)
    End Function

    Private Function CellRect(a_Row As Integer, a_Col As Integer) As Rectangle
      Dim l_R As Rectangle = ColRect(a_Col)
      l_R.Y = If(a_Row < m_Rows.Fixed, a_Row, a_Row - m_Top) * m_Rows.DefaultSize
      Return l_R
    End Function

    Private Function HitTest(a_P As Point, ByRef a_Row As Integer, ByRef a_Col As Integer) As Boolean
      Dim l_R As Integer = a_P.Y \ m_Rows.DefaultSize
      a_Row = If(l_R < m_Rows.Fixed, l_R, l_R + m_Top)
      For a_Col = 0 To m_Cols.Count - 1
        Dim l_C As Rectangle = ColRect(a_Col)
        If a_P.X >= l_C.Left AndAlso a_P.X < l_C.Right Then Return a_Row < m_Rows.Count
      Next
      Return False
    End Function

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
      Dim l_Scroll As Integer = m_Rows.Count - m_Rows.Fixed - VisibleRows()
      m_VBar.Visible = (ScrollBars And ScrollBars.Vertical) <> 0 AndAlso l_Scroll > 0
      m_Top = Math.Max(0, Math.Min(m_Top, Math.Max(0, l_Scroll)))
      If m_VBar.Visible Then
        m_VBar.Bounds = New Rectangle(ClientSize.Width - m_VBar.Width, 0, m_VBar.Width, ClientSize.Height)
        m_VBar.Maximum = l_Scroll + VisibleRows() - 1 : m_VBar.LargeChange = VisibleRows() : m_VBar.Value = m_Top
      End If
      Dim l_G As Graphics = e.Graphics
      Using l_Fmt As New StringFormat With {.LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.NoWrap}
        For l_R As Integer = 0 To m_Rows.Count - 1
          If l_R >= m_Rows.Fixed AndAlso (l_R < m_Rows.Fixed + m_Top OrElse l_R >= m_Rows.Fixed + m_Top + VisibleRows() + 1) Then Continue For
          For l_C As Integer = 0 To m_Cols.Count - 1
            Dim l_Rect As Rectangle = CellRect(l_R, l_C)
            Dim l_Fixed As Boolean = l_R < m_Rows.Fixed OrElse l_C < m_Cols.Fixed
            Dim l_Cur As Boolean = l_R = m_Row AndAlso l_C = m_Col AndAlso Not l_Fixed
            Dim l_Back As Color = If(l_Fixed, SystemColors.Control, If(l_Cur, SystemColors.Highlight, If(m_Cols(l_C).StyleDisplay.BackColor.IsEmpty, BackColor, m_Cols(l_C).StyleDisplay.BackColor)))
            Using l_B As New SolidBrush(l_Back)
              l_G.FillRectangle(l_B, l_Rect)
            End Using
            l_G.DrawRectangle(SystemPens.ControlDark, l_Rect.X, l_Rect.Y, l_Rect.Width - 1, l_Rect.Height - 1)
            l_Fmt.Alignment = If(l_Fixed, StringAlignment.Center, StringAlignment.Near)
            Dim l_V As Object = m_Cells(l_R)(l_C)
            If l_V IsNot Nothing Then
              Using l_B As New SolidBrush(If(l_Cur, SystemColors.HighlightText, ForeColor))
                l_G.DrawString(Convert.ToString(l_V), Font, l_B, New RectangleF(l_Rect.X + 2, l_Rect.Y, l_Rect.Width - 4, l_Rect.Height), l_Fmt)
              End Using
            End If
          Next
        Next
      End Using
      MyBase.OnPaint(e)
    End Sub
#End Region

#Region "Mouse, keys and editing"
    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
      Focus()
      Dim l_R, l_C As Integer
      If HitTest(e.Location, l_R, l_C) AndAlso l_R >= m_Rows.Fixed AndAlso l_C >= m_Cols.Fixed Then
        Dim l_Same As Boolean = l_R = m_Row AndAlso l_C = m_Col
        [Select](l_R, l_C)
        If l_Same AndAlso e.Button = MouseButtons.Left Then StartEdit(Nothing)
      End If
      MyBase.OnMouseDown(e)
    End Sub

    Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
      MyBase.OnMouseWheel(e)
      m_Top = Math.Max(0, m_Top - Math.Sign(e.Delta) * 3)
      Invalidate()
    End Sub

    Protected Overrides Function IsInputKey(a_Key As Keys) As Boolean
      Return a_Key = Keys.Up OrElse a_Key = Keys.Down OrElse a_Key = Keys.Left OrElse a_Key = Keys.Right OrElse MyBase.IsInputKey(a_Key)
    End Function

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
      MyBase.OnKeyDown(e)
      Select Case e.KeyCode
        Case Keys.Up : [Select](m_Row - 1, m_Col)
        Case Keys.Down : [Select](m_Row + 1, m_Col)
        Case Keys.Left : [Select](m_Row, m_Col - 1)
        Case Keys.Right : [Select](m_Row, m_Col + 1)
        Case Keys.F2, Keys.Enter : StartEdit(Nothing)
      End Select
    End Sub

    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
      MyBase.OnKeyPress(e)
      If Not Char.IsControl(e.KeyChar) Then StartEdit(e.KeyChar.ToString()) : e.Handled = True
    End Sub

    Private Sub StartEdit(a_Text As String)
      If m_Editing OrElse m_Row < m_Rows.Fixed OrElse m_Col < m_Cols.Fixed OrElse Not m_Cols(m_Col).m_AllowEditing Then Return
      m_Editing = True
      m_Editor.Font = Font
      m_Editor.Bounds = Rectangle.Inflate(CellRect(m_Row, m_Col), -2, -2)
      m_Editor.Text = If(a_Text, Convert.ToString(m_Cells(m_Row)(m_Col)))
      m_Editor.Visible = True
      m_Editor.Focus()
      m_Editor.SelectionStart = m_Editor.Text.Length
    End Sub

    Private Sub Editor_KeyDown(a_Sender As Object, a_E As KeyEventArgs)
      Dim l_Move As Integer = 0
      Select Case a_E.KeyCode
        Case Keys.Escape
          m_Editing = False : m_Editor.Visible = False : Focus() : Return
        Case Keys.Enter : l_Move = 0
        Case Keys.Up : l_Move = -1
        Case Keys.Down : l_Move = 1
        Case Keys.Tab : l_Move = 2
        Case Else : Return
      End Select
      a_E.Handled = True : a_E.SuppressKeyPress = True
      If Not FinishEdit() Then Return
      Focus()
      If l_Move = 2 Then [Select](m_Row, m_Col + 1) Else [Select](m_Row + l_Move, m_Col)
    End Sub

    ''' <summary>Raises ValidateEdit, commits the editor text converted to the column type ("" = Nothing), then raises AfterEdit.</summary>
    Private Function FinishEdit() As Boolean
      If Not m_Editing OrElse m_Committing Then Return True
      m_Committing = True
      Try
        Dim l_R As Integer = m_Row, l_C As Integer = m_Col
        Dim l_E As New ValidateEditEventArgs(l_R, l_C)
        RaiseEvent ValidateEdit(Me, l_E)
        If l_E.Cancel Then Return False
        Dim l_Text As String = m_Editor.Text
        Dim l_Type As Type = If(m_Cols(l_C).m_DataType, GetType(String))
        If l_Text = "" Then
          m_Cells(l_R)(l_C) = Nothing
        ElseIf l_Type Is GetType(String) Then
          m_Cells(l_R)(l_C) = l_Text
        Else
          Try
            m_Cells(l_R)(l_C) = Convert.ChangeType(l_Text, l_Type, Globalization.CultureInfo.CurrentCulture)
          Catch
          End Try
        End If
        m_Editing = False
        m_Editor.Visible = False
        Invalidate()
        RaiseEvent AfterEdit(Me, New RowColEventArgs(l_R, l_C))
        Return True
      Finally
        m_Committing = False
      End Try
    End Function
#End Region

  End Class

#Region "Rows and columns"
  Public Class RowCollection
    Private m_Grid As C1FlexGrid
    Private m_Fixed As Integer = 1
    Private m_DefaultSize As Integer = 18

    Friend Sub New(a_Grid As C1FlexGrid)
      m_Grid = a_Grid
    End Sub

    Default Public ReadOnly Property Item(a_Index As Integer) As Row
      Get
        Return New Row(m_Grid, a_Index)
      End Get
    End Property

    Public Property Count As Integer
      Get
        Return m_Grid.m_Cells.Count
      End Get
      Set(a_Value As Integer)
        Dim l_Cells As List(Of Object()) = m_Grid.m_Cells
        If a_Value < l_Cells.Count Then l_Cells.RemoveRange(a_Value, l_Cells.Count - a_Value)
        Do While l_Cells.Count < a_Value
          l_Cells.Add(New Object(m_Grid.Cols.Count - 1) {})
        Loop
        m_Grid.Invalidate()
      End Set
    End Property

    Public Property Fixed As Integer
      Get
        Return m_Fixed
      End Get
      Set(a_Value As Integer)
        m_Fixed = a_Value
        m_Grid.Invalidate()
      End Set
    End Property

    ''' <summary>Row height in pixels.</summary>
    Public Property DefaultSize As Integer
      Get
        Return m_DefaultSize
      End Get
      Set(a_Value As Integer)
        m_DefaultSize = Math.Max(4, a_Value)
        m_Grid.Invalidate()
      End Set
    End Property
  End Class

  Public Class Row
    Private m_Grid As C1FlexGrid
    Private m_Index As Integer

    Friend Sub New(a_Grid As C1FlexGrid, a_Index As Integer)
      m_Grid = a_Grid : m_Index = a_Index
    End Sub

    Default Public Property Item(a_Col As Integer) As Object
      Get
        Return m_Grid(m_Index, a_Col)
      End Get
      Set(a_Value As Object)
        m_Grid(m_Index, a_Col) = a_Value
      End Set
    End Property
  End Class

  Public Class ColumnCollection
    Private m_Grid As C1FlexGrid
    Private m_List As New List(Of Column)
    ''' <summary>
    ''' Cols.Fixed is a Friend field that starts at 0, so no column is fixed unless ColumnInfo sets
    ''' one; the library exposes Fixed as a public property that defaults to one fixed column.
    ''' </summary>
    Friend Fixed As Integer

    Friend Sub New(a_Grid As C1FlexGrid)
      m_Grid = a_Grid
    End Sub

    Default Public ReadOnly Property Item(a_Index As Integer) As Column
      Get
        Return m_List(a_Index)
      End Get
    End Property

    ''' <summary>
    ''' Count is Friend and read-only here, and the column count changes only through Resize or
    ''' ColumnInfo; the library's Cols.Count is a public property that callers can set.
    ''' </summary>
    Friend ReadOnly Property Count As Integer
      Get
        Return m_List.Count
      End Get
    End Property

    Friend Sub Resize(a_Count As Integer)
      Do While m_List.Count < a_Count
        m_List.Add(New Column(m_Grid, m_List.Count))
      Loop
      If m_List.Count > a_Count Then m_List.RemoveRange(a_Count, m_List.Count - a_Count)
      For l_R As Integer = 0 To m_Grid.m_Cells.Count - 1
        Array.Resize(m_Grid.m_Cells(l_R), a_Count)
      Next
    End Sub
  End Class

  Public Class Column
    Private m_Grid As C1FlexGrid
    Private m_Index As Integer
    Private m_StyleDisplay As New CellStyle
    Friend m_Width As Integer = 80
    Friend m_AllowEditing As Boolean = True
    Friend m_DataType As Type

    Friend Sub New(a_Grid As C1FlexGrid, a_Index As Integer)
      m_Grid = a_Grid : m_Index = a_Index
    End Sub

    ''' <summary>Header text: the same as cell (0, column).</summary>
    Public Property Caption As String
      Get
        Return Convert.ToString(m_Grid(0, m_Index))
      End Get
      Set(a_Value As String)
        If m_Grid.Rows.Count > 0 Then m_Grid(0, m_Index) = a_Value
      End Set
    End Property

    Public ReadOnly Property StyleDisplay As CellStyle
      Get
        Return m_StyleDisplay
      End Get
    End Property
  End Class

  Public Class CellStyle
    Public Property BackColor As Color
  End Class
#End Region

#Region "Events and enums"
  Public Delegate Sub ValidateEditEventHandler(sender As Object, e As ValidateEditEventArgs)
  Public Delegate Sub RowColEventHandler(sender As Object, e As RowColEventArgs)
  Public Delegate Sub RangeEventHandler(sender As Object, e As RangeEventArgs)

  Public Class ValidateEditEventArgs
    Inherits CancelEventArgs
    Private m_Row, m_Col As Integer

    Friend Sub New(a_Row As Integer, a_Col As Integer)
      m_Row = a_Row : m_Col = a_Col
    End Sub

    Public ReadOnly Property Row As Integer
      Get
        Return m_Row
      End Get
    End Property

    Public ReadOnly Property Col As Integer
      Get
        Return m_Col
      End Get
    End Property
  End Class

  Public Class RowColEventArgs
    Inherits EventArgs
    Private m_Row, m_Col As Integer

    Friend Sub New(a_Row As Integer, a_Col As Integer)
      m_Row = a_Row : m_Col = a_Col
    End Sub

    Public ReadOnly Property Row As Integer
      Get
        Return m_Row
      End Get
    End Property

    Public ReadOnly Property Col As Integer
      Get
        Return m_Col
      End Get
    End Property
  End Class

  ''' <summary>
  ''' This stub's RangeEventArgs has no members, unlike the library's, which carries the OldRange
  ''' and NewRange of the cursor move.
  ''' </summary>
  Public Class RangeEventArgs
    Inherits EventArgs
  End Class

  Public Enum AllowDraggingEnum
    None
    Columns
    Rows
    Both
  End Enum
#End Region

End Namespace
