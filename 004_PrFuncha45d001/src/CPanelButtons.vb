''' <summary>
''' A strip of four labels acting as buttons, with pictures taken from an image list. A fixed array,
''' filled by the constructor, stores each button's label, role and Active, Pressed or Disabled
''' state. Mouse-down on an Active label marks it Pressed, updates its picture and raises
''' ButtonClick with the button's array index. Mouse-up turns a Pressed button back to Active. State
''' changes go through SetButtonState, so the stored state and the shown picture stay in step.
''' UnPressAllButtons lets callers reset every button to Active.
''' </summary>
Friend Class CPanelButtons

  Friend Enum eButtonRole
    Right = 0
    Enter
    Down
    Up
  End Enum

  Friend Enum ePanelState
    Disabled = 0
    ButtonPressed
  End Enum

  Friend Enum eButtonState
    Active = 0
    Pressed
    Disabled
  End Enum

  Private Structure TButtonInfo
    Dim lbl As Label
    Dim role As eButtonRole
    Dim state As eButtonState
  End Structure

#Region "MembersCtor"

  Private Const btnRight As Integer = 0
  Private Const btnEnter As Integer = 1
  Private Const btnDown As Integer = 2
  Private Const btnUp As Integer = 3

  Private m_PanelState As ePanelState = PrFunc_ha45d001.CPanelButtons.ePanelState.Disabled
  ''' <summary>
  ''' Slots are indexed by the btn constants, and each slot's role equals its index as set in the
  ''' constructor.
  ''' </summary>
  Private m_Buttons(3) As TButtonInfo

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call.
    
    InitButton(btnRight, Label1, eButtonRole.Right)
    InitButton(btnEnter, Label2, eButtonRole.Enter)
    InitButton(btnDown, Label3, eButtonRole.Down)
    InitButton(btnUp, Label4, eButtonRole.Up)

  End Sub

#End Region

#Region "Public Methods"

  Public Sub UnPressAllButtons()
    Dim i As Integer
    ' Disabled buttons are set to Active here as well.
    For i = LBound(m_Buttons) To UBound(m_Buttons)
      SetButtonState(m_Buttons(i), PrFunc_ha45d001.CPanelButtons.eButtonState.Active)
    Next
  End Sub

#End Region

#Region "Private Methods"

  Private Sub LoadCorrespondingImage(ByVal a_btn As TButtonInfo)
    ' The image list holds three pictures per role, ordered by state: Down (2) and Pressed (1)
    ' pick image 2*3+1 = 7. The structure arrives as a copy, but its label refers to the real
    ' control, so the picture is shown.
    a_btn.lbl.Image = Me.ImageList1.Images.Item(a_btn.role * 3 + a_btn.state)
  End Sub
  ''' <summary>
  ''' Labels are matched by Name, and with no match the function returns 0, the Right button.
  ''' </summary>
  Private Function GetIndexOfButton(ByVal a_lbl As Label) As Integer
    Dim i As Integer
    For i = LBound(m_Buttons) To UBound(m_Buttons)
      If m_Buttons(i).lbl.Name = a_lbl.Name Then
        GetIndexOfButton = i
        Exit For
      End If
    Next i
  End Function

  Private Sub InitButton(ByVal a_idx As Integer, ByVal a_lbl As System.Windows.Forms.Label, ByVal a_role As eButtonRole)
    With m_Buttons(a_idx)
      .lbl = a_lbl
      .state = eButtonState.Active
      .role = a_role
    End With

    LoadCorrespondingImage(m_Buttons(a_idx))
  End Sub

  ''' <summary>
  ''' The structure is passed ByRef so the new state reaches the array slot, not a copy.
  ''' </summary>
  Private Sub SetButtonState(ByRef a_BtnInfo As TButtonInfo, ByVal a_state As eButtonState)
    a_BtnInfo.state = a_state
    LoadCorrespondingImage(a_BtnInfo)
  End Sub

#End Region

#Region "Events"

  Friend Event ButtonClick(ByVal btnIndex As Integer)

  Private Sub OnResizeEvent(ByVal sender As System.Object, ByVal a_args As System.EventArgs) Handles MyBase.Resize
    ' The control is held at a fixed size on every resize.
    Me.Width = 138
    Me.Height = 21
  End Sub

  Private Sub Button_OnMouseDown(ByVal sender As System.Object, ByVal mevent As System.Windows.Forms.MouseEventArgs) Handles Label1.MouseDown, Label2.MouseDown, Label3.MouseDown, Label4.MouseDown
    Dim selectedButton As Integer = GetIndexOfButton(CType(sender, Label))
    Select Case m_Buttons(selectedButton).state
      Case eButtonState.Pressed, eButtonState.Disabled
        Exit Sub
      Case eButtonState.Active
        SetButtonState(m_Buttons(selectedButton), eButtonState.Pressed)
    End Select
    LoadCorrespondingImage(m_Buttons(selectedButton))
    RaiseEvent ButtonClick(selectedButton)
  End Sub
  Private Sub Button_OnMouseUp(ByVal sender As System.Object, ByVal mevent As System.Windows.Forms.MouseEventArgs) Handles Label1.MouseUp, Label2.MouseUp, Label3.MouseUp, Label4.MouseUp
    Dim selectedButton As Integer = GetIndexOfButton(CType(sender, Label))
    Select Case m_Buttons(selectedButton).state
      Case eButtonState.Active, eButtonState.Disabled
        Exit Sub
      Case eButtonState.Pressed
        SetButtonState(m_Buttons(selectedButton), eButtonState.Active)
    End Select
    LoadCorrespondingImage(m_Buttons(selectedButton))
  End Sub

#End Region

End Class 'CPanelButtons
