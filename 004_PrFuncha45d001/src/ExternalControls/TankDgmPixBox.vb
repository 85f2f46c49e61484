Option Explicit On

Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports IksDtmPrivateFunctions

Namespace ExternalControls
''' <summary>
''' PictureBox that paints only the prepared bitmap m_bmp4. ReDraw builds it from the image loaded
''' through ImagePath and the values stored by UpdateTank. Tank distances are used directly as pixel
''' rows of the control, and the rightmost SCALE_WIDTH pixels hold the tick scale.
''' </summary>
Public Class TankDgmPixBox
    Inherits System.Windows.Forms.PictureBox


#Region "Internal variables"
    '**********************************************************************
    ' Variables to store the internal state of this control
    '     the internal name for the nomimal dimension has a mandatory underscore suffix,
    '     to distinguish it from the public property name
    '**********************************************************************
    Private _Height As Integer      ' Nominal Height of control
    ''' <summary>
    ''' _Top and _Bottom are fixed tank image rows (45 and 242) onto which tank distances are
    ''' mapped; _Height is their difference, 197.
    ''' </summary>
    Private _Bottom As Integer      ' Nominal Bottom position of control
    Private _Top As Integer         ' Nominal Top position of control

#End Region

#Region "Pixel Scale Internal Values"
    '******************************************************************************
    ' Values needed for drawing the DropDown Pixel Scale control
    '******************************************************************************
    Private myGraphics1 As Graphics = Nothing          ' used for making the band during drawn
    Private myGraphics2 As Graphics = Nothing          ' used for the final drawn on 
    ''' <summary>
    ''' Replaced only by setting ImagePath; ReDraw reads its size and clones it but never draws on
    ''' it.
    ''' </summary>
    Private m_bmp As Bitmap = Nothing                  ' image to store the original tank picture (in bmp format, to avoid using GIF/JPG conversion errors)
    Private m_bmp2 As Bitmap = Nothing                 ' used for making the color band around the tank contents
    Private m_bmp3 As Bitmap = Nothing                 ' used for drawing the tank (flipped depending on control orientation)
    Private m_bmp4 As Bitmap = Nothing                 ' used for drawing the control
#End Region

#Region "Tank Contents variables"
    '******************************************************************************
    ' Values passed in thru properties
    '******************************************************************************
    Private _LevelDistance As Integer = 0
    Private _InterfaceDistance As Integer = 0
    Private _BlockDistance As integer = 0
    Private _TankBottom as Integer = 0
    Private _TankTop As Integer = 0
    Private top_margin as Integer = 0 
    ''' <summary>
    ''' Key colour: anything still this colour in the working bitmap after the bands and tank image
    ''' are drawn becomes transparent, so the tank image must not use it.
    ''' </summary>
    Private red2 As System.Drawing.Color = Color.FromArgb(255, 18, 0)
    ''' <summary>
    ''' Width of the scale strip at the right edge; the tank area is the control width minus this.
    ''' </summary>
    Private const SCALE_WIDTH as Integer = 50
    Private const LEVEL_LEFT_MARGIN as Integer = 24
    Private const INTERFACE_LEFT_MARGIN as Integer = 20
    ''' <summary>
    ''' Smallest span in pixels for which an indicator line is split around its letter.
    ''' </summary>
    Private const MIN_LENGTH as Integer = 75

#End Region

#Region "Tick Properties"
    ''' <summary>
    ''' Tick rows in control pixels; _TickLabels is indexed in parallel and must be at least as
    ''' long.
    ''' </summary>
    Private _PixelTickPositions as Integer()
    Private _TickLabels As String()

#End Region

#Region "ToolTipText variables and properties"
    '******************************************************************************
    ' Variables used to display the ToopTipText control
    '******************************************************************************
    Private Label As New Label
    Private WithEvents TimerAffiche As New Timer      'timer pour gerer le delai d'affichage
    Private WithEvents TimerAffichePlus As New Timer  'timer pour gerer le delai de suppression

#Region "ToolTipText property"

    '******************************************************************************
    ' Return the ToolTipText associated with this control
    '******************************************************************************
    Property ToolTipText() As String
        Get
            Return (Label.Text)
        End Get
        Set(ByVal Value As String)
            Label.Text = Value

            ' Work out best sizing for the text
            Label.Width = 170
            ' INTERFACE_LEFT_MARGIN is 20 here, so the height grows by 12 pixels per 20 characters
            ' at the fixed 170-pixel width; text over 60 characters gets 52 pixels whatever its
            ' length.
            If Label.Text.Length < INTERFACE_LEFT_MARGIN Then
                Label.Height = 16
            ElseIf Label.Text.Length < 40 Then
                Label.Height = 28
            ElseIf Label.Text.Length < 60 Then
                Label.Height = 40
            Else
                Label.Height = 52
            End If
        End Set
    End Property
#End Region

#Region "DelaiAffichageToolTipText property"
    '******************************************************************************
    ' Return the time period in milliseconds before displaying the text
    '******************************************************************************
    Property DelaiAffichageToolTipText() As Integer
        Get
            Return (TimerAffiche.Interval)
        End Get
        Set(ByVal Value As Integer)
            ' Timer.Interval throws for values below 1, so zero cannot be used to mean no delay.
            TimerAffiche.Interval = Value
        End Set
    End Property

#End Region

#Region "DelaiSuppressionToolTipText property"
    '******************************************************************************
    ' Return the time period in milliseconds before hiding the text 
    '******************************************************************************
    Property DelaiSuppressionToolTipText() As Integer
        Get
            Return (TimerAffichePlus.Interval)
        End Get
        Set(ByVal Value As Integer)
            ' Same lower limit of 1 millisecond as the display delay.
            TimerAffichePlus.Interval = Value
        End Set
    End Property

#End Region

#Region "CouleurFondToolTipText property"
    '******************************************************************************
    ' Return the background color for the text
    '******************************************************************************
    Property CouleurFondToolTipText() As System.Drawing.Color
        Get
            Return (Label.BackColor)
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Label.BackColor = Value
        End Set
    End Property

#End Region

#Region "OnMouseEnter override"
    '******************************************************************************
    ' Start the timer which indicates when to show the text 
    '******************************************************************************
    Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
        ' An empty tooltip text never starts the display timer, so nothing appears.
        If Not (Label.Text = "") Then
            TimerAffiche.Start()
        End If
        MyBase.OnMouseEnter(e)
    End Sub
#End Region

#Region "OnMouseLeave override"
    '******************************************************************************
    ' If the user has moved off the control, don't show the text
    '******************************************************************************
    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        ' Remove tip from the display if visible
        If Label.Visible Then
            Label.Visible = False
            TimerAffichePlus.Stop()
        End If
        MyBase.OnMouseLeave(e)
    End Sub
#End Region

#Region "Affichage of Text" 'affichage
    '******************************************************************************
    ' Method used to display the text 
    '     Called by the Timer Tick
    '******************************************************************************
    Public Sub affiche_label(ByVal sender As Object, ByVal e As EventArgs) Handles TimerAffiche.Tick
        ' Stopped first so the tip is shown once per entry instead of on every interval.
        TimerAffiche.Stop()
        'positionnement du label centre
        Label.Left = (Me.Width - Label.Width) \ 2
        Label.Top = (Me.Height - Label.Height) \ 2
        Label.Visible = True
        ' Starts the countdown that hides the tip again, 5000 ms unless changed.
        TimerAffichePlus.Start()
    End Sub
#End Region

#Region "DesAffichage of Text" 'desaffichage
    '******************************************************************************
    ' Method used to suppress the display of the text 
    '     Called by the Timer Tick
    '******************************************************************************
    Public Sub desaffiche_label(ByVal sender As Object, ByVal e As EventArgs) Handles TimerAffichePlus.Tick
        TimerAffichePlus.Stop()
        Label.Visible = False
    End Sub
#End Region

#Region "Dispose" 'FIN
    '******************************************************************************
    ' Dispose of the internal resources
    '     Generally called from the Control dispose call
    '******************************************************************************
    Protected Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not (TimerAffiche Is Nothing) Then
            TimerAffiche.Dispose()
        End If
        If Not (TimerAffichePlus Is Nothing) Then
            TimerAffichePlus.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
#End Region


#End Region

#Region "Image and Bitmaps"
    '******************************************************************************
    ' Property used to set the image used for the background
    '     Note that this will change the dimensions of the control
    '******************************************************************************
    Private _ImagePath As String = String.Empty

    Property ImagePath() As String
        Get
            Return (_ImagePath)
        End Get
        Set(ByVal Value As String)
            _ImagePath = Value
            ' In Visual Basic a null string compares equal to "", so null and empty both skip
            ' loading and keep the previous bitmap. Nothing is redrawn here; UpdateTank or ReDraw
            ' must follow.
            If Value <> String.Empty And Value <> "" And Value <> Nothing Then
                m_bmp = New Bitmap(Value.Replace("\", IO.Path.DirectorySeparatorChar))
                ' The top-left pixel's colour is taken as the image background and made
                ' transparent throughout. A file that is not an image makes the Bitmap constructor
                ' throw.
                m_bmp.MakeTransparent(m_bmp.GetPixel(0, 0))
            End If
        End Set
    End Property

#End Region

#Region "Constructor"

    Public Sub New()
        MyBase.new()

        ' Image rows 45 to 242 correspond to _TankTop to _TankBottom. Example: top 20, bottom 420,
        ' level 220 gives row 45 + 200 * 197 / 400 = 143.5, rounded up to 144.
        _Bottom = 242       ' m_bmp.Height + margin
        _Top = 45           ' bottom margin + margin
        _Height = _Bottom - _Top

        ' Placeholder at the construction size so OnPaint has something to draw; ReDraw replaces
        ' it at the current size.
        m_bmp4 = New Bitmap(Me.Width, Me.Height)
        ' Set back color to transparent so that DrawImage below doesn't draw a  ?? color
        ' underneath the image...
        Me.BackColor = Color.Transparent

        ' Initialize the ToolTipText
        ' Set the tooltip with no text for now
        TimerAffiche.Interval = 500
        TimerAffichePlus.Interval = 5000

        ' AutoSize off so the heights set by ToolTipText are kept.
        Label.AutoSize = False
        Label.Text = ""
        Label.BackColor = SystemColors.Info
        Label.ForeColor = SystemColors.InfoText
        Label.Visible = False
        ' The label is a child control, so it shows over the bitmap painted in OnPaint.
        Me.Controls.Add(Label)
    End Sub
#End Region

#Region "Overide for OnPaint"
    '******************************************************************************
    ' Override OnPaint method, to draw on the background bitmap
    '******************************************************************************
    Protected Overrides Sub OnPaint(ByVal pevent As System.Windows.Forms.PaintEventArgs)
        ' Custom painting - base paint
        If Not (m_bmp4 Is Nothing) Then
            ' Drawn at natural size without the base paint, so after a resize the picture stays as
            ' it was until ReDraw runs again.
            pevent.Graphics.DrawImage(m_bmp4, 0, 0)
        End If
    End Sub
#End Region

#Region "Method to redraw the values"
    '******************************************************************************
    ' Method used to redraw the values stored in this class, after the control is resized  
    ' (to keep the scale correct in a split window, for example)
    '******************************************************************************
    Public Sub UpdateTank(ByVal LevelDistance As Integer, ByVal InterfaceDistance As Integer, ByVal BlockDistance As Integer, ByVal TankBottom As Integer, ByVal TankTop As Integer, ByVal PixelTickPositions() As Integer, ByVal TickLabels() As String)

        ' Replace with passed in values
        If (TankBottom = TankTop) Then 
            ' do not display anything if the control contains no Tank Data
            Exit sub
        End If

        ' Equal top and bottom would make TankHeight zero, and the divisions in ReDraw would then
        ' overflow in CInt. Returning earlier leaves the previous values and picture unchanged.
        Me._TankBottom = TankBottom
        Me._TankTop = TankTop
        Me._BlockDistance = BlockDistance
        Me._LevelDistance = LevelDistance
        Me._InterfaceDistance = InterfaceDistance
        ' The arrays are kept by reference, so later changes by the caller show up on the next
        ' ReDraw.
        Me._PixelTickPositions = PixelTickPositions
        Me._TickLabels = TickLabels

        ReDraw()
    End Sub

    ''' <summary>
    ''' Needs an image loaded through ImagePath and tick arrays from UpdateTank; without them a null
    ''' reference is thrown.
    ''' </summary>
    Public Sub ReDraw()
        ' A Bitmap cannot be created with a zero width or height.
        If Me.Width = 0 Or Me.Height = 0 Then
            Exit Sub
        End If
        ' Now re-draw the values
        Dim i As Integer
        ' Relimiter la bande de couleur
        Dim TankHeight As Integer

        If _Height <> 0 Then
            ' Draw the TankHeight
            TankHeight = _TankBottom - _TankTop
            ' Converts the image rows above _Top into control pixels; the drawn image starts that
            ' far above _TankTop. Example: TankHeight 400 gives ceiling(44 * 400 / 197) =
            ' ceiling(89.3) = 90.
            top_margin = CInt(Math.Ceiling(((_Top - 1) * TankHeight) / _Height))

            ' Initialize the control bitmap (which will include the scale next to the tank)
            m_bmp2 = New Bitmap(m_bmp.Width, m_bmp.Height) 'Image travaill  
            m_bmp4 = New Bitmap(Me.Width, Me.Height) 'image final    
            ' A fresh clone on every call so m_bmp is never drawn on. It is laid over the bands,
            ' and its transparent areas let them show through.
            m_bmp3 = CType(m_bmp.Clone, Bitmap)

            'déclaration de l'image ou il y a des effet visuel de dessin travaill 
            myGraphics1 = Graphics.FromImage(m_bmp2)

            myGraphics2 = Graphics.FromImage(m_bmp4)

            ' Parts not later covered by a band or by the tank image stay red2 and are made
            ' transparent before the working bitmap is copied onto the final one.
            myGraphics1.FillRectangle(New SolidBrush(red2), 0, 0, m_bmp2.Width, m_bmp2.Height)

            ' -1 means no level value: its band, line, letters and arrows are all skipped. The
            ' interface uses the same rule below.
            If Not (_LevelDistance = -1) Then
                ' Rectangle de couleur noire entre _top et le level distance
                myGraphics1.FillRectangle(New SolidBrush(System.Drawing.Color.FromArgb(102, 102, 102)), 0, CInt(Math.Ceiling(_Top + ((_LevelDistance - _TankTop) * _Height) / TankHeight)), m_bmp2.Width, CInt(Math.Ceiling(((_TankBottom - _LevelDistance) * _Height) / TankHeight)))
            End If

            ' Drawn after the level band, so the lighter interface band covers its lower part from
            ' the interface row down.
            If Not (_InterfaceDistance = -1) Then
                ' Rectangle grise entre l'interface et le gun
                myGraphics1.FillRectangle(New SolidBrush(System.Drawing.Color.FromArgb(179, 179, 179)), 0, CInt(Math.Ceiling(_Top + ((_InterfaceDistance - _TankTop) * _Height) / TankHeight)), m_bmp2.Width, CInt(((_TankBottom - _InterfaceDistance) * _Height) / TankHeight))
            End If

            'Bitmap(image de base)au dessus du Graphics2(Final)
            myGraphics1.DrawImage(m_bmp3, 0, 0)
            ' astuce pour rendre transparant
            myGraphics2.FillRectangle(New SolidBrush(Color.LightGray), 0, 0, m_bmp4.Width - SCALE_WIDTH, _BlockDistance)
            ' Fill in the level background with white
            myGraphics2.FillRectangle(New SolidBrush(Color.White), 0, _BlockDistance, m_bmp4.Width - SCALE_WIDTH, _TankBottom - _BlockDistance)
            ' Light grey above _BlockDistance and below _TankBottom, white between. All three stop
            ' SCALE_WIDTH short of the right edge, which stays white for the scale.
            myGraphics2.FillRectangle(New SolidBrush(Color.Lightgray), 0, _TankBottom, m_bmp4.Width - SCALE_WIDTH, m_bmp4.Height - _TankBottom)
            myGraphics2.FillRectangle(New SolidBrush(Color.White), m_bmp4.Width - SCALE_WIDTH, 0, SCALE_WIDTH, m_bmp4.Height)

            ' Draw the tank and colored band
            m_bmp2.MakeTransparent(red2)

            ' Right-aligned against the scale strip and stretched to TankHeight + top_margin.
            ' Example: _TankTop 20 and top_margin 90 put its top at row -70, so the part above the
            ' control is clipped.
            myGraphics2.DrawImage(m_bmp2, m_bmp4.Width - m_bmp2.Width - SCALE_WIDTH, _TankTop - top_margin, m_bmp2.Width, TankHeight + top_margin)
            ' Le trait plein de la division 
            myGraphics2.DrawLine(New Pen(System.Drawing.Color.Black, 2), m_bmp4.Width - SCALE_WIDTH, 0, m_bmp4.Width - SCALE_WIDTH, m_bmp4.Height)
            Dim piStart As Integer = 0
            ' An empty tick array gives piEnd -1 and no ticks are drawn; a null one throws here.
            Dim piEnd As Integer = _PixelTickPositions.Length - 1

            ' Each tick is a 5-pixel mark from the divider, its label 6 pixels right of the
            ' divider and 8 pixels above the tick row.
            For i = piStart To piEnd
                ' Draw Tick line
                myGraphics2.DrawLine(New Pen(System.Drawing.Color.Black, 1), CSng(m_bmp4.Width - SCALE_WIDTH), _PixelTickPositions(i), m_bmp4.Width - SCALE_WIDTH + 5, _PixelTickPositions(i))

                ' Draw Tick label
                myGraphics2.DrawString(_TickLabels(i), New Font("Arial", 6), New SolidBrush(Color.Black), Me.Width - SCALE_WIDTH + 6, _PixelTickPositions(i) - 8)
            Next

            ' Draw level indicators
            If Not (_LevelDistance = -1) Then
                ' Tours bleu
                myGraphics2.DrawLine(New Pen(Color.FromArgb(146, 179, 252), 1), 0, _LevelDistance, m_bmp4.Width - SCALE_WIDTH, _LevelDistance)
                ' Level Left
                Dim levelPen As New Pen(Color.FromArgb(153, 153, 153), 7)
                ' "L" line 31 39 41 
                Dim themeSpace As Integer = _TankBottom - _LevelDistance
                ' Above MIN_LENGTH the line is split by a 20-pixel gap around its midpoint, with
                ' the letter at x 21; otherwise one unbroken line with the letter moved left to x
                ' 9. Example: level 220, bottom 420 gives space 200, segments 225 to 310 and 330
                ' to 416, letter at row 315. This test is strict while the other three use >=, so
                ' a span of exactly 75 stays unbroken here.
                If (themeSpace > MIN_LENGTH) Then
                    ' 8pt font + 5 pixel margin each end
                    myGraphics2.DrawLine(levelPen, 24, _LevelDistance + 5, 24, CSng(_LevelDistance + themeSpace / 2 - 10))
                    ' draw the bottom section of the "L"
                    myGraphics2.DrawLine(levelPen, LEVEL_LEFT_MARGIN, CSng(_LevelDistance + themeSpace / 2 + 10), LEVEL_LEFT_MARGIN, _TankBottom - 4)
                    ' Draw the letter and move it down so that it is centered over the last two
                    ' lines drawn.
                    '44 36 36
                    ' font size 8 + bold
                    myGraphics2.DrawString("L", New Font("Arial", 8, FontStyle.Bold), New SolidBrush(System.Drawing.Color.FromArgb(102, 102, 102)), 21, _LevelDistance + themeSpace / 2 - 5)
                Else
                    ' 8pt font + 5 pixel margin each end
                    myGraphics2.DrawLine(levelPen, LEVEL_LEFT_MARGIN, _LevelDistance + 5, LEVEL_LEFT_MARGIN, _TankBottom - 4)
                    ' Draw the letter and move it down so that it is centered over the last two
                    ' lines drawn.
                    '44 36 36
                    ' font size 8 + bold
                    myGraphics2.DrawString("L", New Font("Arial", 8, FontStyle.Bold), New SolidBrush(System.Drawing.Color.FromArgb(102, 102, 102)), 9, _LevelDistance + themeSpace / 2 - 5)
                End If
                ' Second span, from the tank top to the level, carries the "D" letter under the
                ' same split rule.
                themeSpace = _LevelDistance - _TankTop
                If (themeSpace >= MIN_LENGTH) Then
                    ' Draw Level Delta - 8pt font + 5 pixel margin each end
                    ' Draw the top section of the "D"
                    myGraphics2.DrawLine(levelPen, 24, _TankTop + 5, 24, CSng(_TankTop + themeSpace / 2 - 10))
                    ' draw the bottom section of the "D"
                    myGraphics2.DrawLine(levelPen, 24, CSng(_TankTop + themeSpace / 2 + 10), 24, _LevelDistance - 4)
                    ' Draw the letter and move it down so that it is centered over the last two
                    ' lines drawn.
                    ' font size 8 + bold
                    myGraphics2.DrawString("D", New Font("Arial", 8, FontStyle.Bold), New SolidBrush(System.Drawing.Color.FromArgb(102, 102, 102)), 21, _TankTop + themeSpace / 2 - 5)
                Else
                    ' Draw Level Delta - 8pt font + 5 pixel margin each end
                    ' Draw the top section of the "D"
                    myGraphics2.DrawLine(levelPen, LEVEL_LEFT_MARGIN, _TankTop + 5, LEVEL_LEFT_MARGIN, _LevelDistance - 4)
                    ' Draw the letter and move it down so that it is centered over the last two
                    ' lines drawn.
                    ' font size 8 + bold
                    myGraphics2.DrawString("D", New Font("Arial", 8, FontStyle.Bold), New SolidBrush(System.Drawing.Color.FromArgb(102, 102, 102)), 9, _TankTop + themeSpace / 2 - 5)
                End If
                ' Level Points Black and white until a nicer color scheme is chosen...
                'fleche huaut
                myGraphics2.FillPolygon(New SolidBrush(System.Drawing.Color.FromArgb(102, 102, 102)), New Point() {New Point(LEVEL_LEFT_MARGIN, _TankBottom), New Point(21, _TankBottom - 4), New Point(28, _TankBottom - 4)})
                ' TANK UP 
                myGraphics2.FillPolygon(New SolidBrush(System.Drawing.Color.FromArgb(102, 102, 102)), New Point() {New Point(LEVEL_LEFT_MARGIN, _LevelDistance), New Point(21, _LevelDistance + 5), New Point(28, _LevelDistance + 5)})
                ' TANK DWN  
                myGraphics2.FillPolygon(New SolidBrush(System.Drawing.Color.FromArgb(102, 102, 102)), New Point() {New Point(LEVEL_LEFT_MARGIN, _LevelDistance), New Point(21, _LevelDistance - 4), New Point(28 , _LevelDistance - 4)})
                ' Arrowheads about 4 to 5 pixels tall at x 21 to 28: pointing down at the tank
                ' bottom and at the level from above, pointing up at the level from below and at
                ' the tank top, capping both ends of the two lines.
                myGraphics2.FillPolygon(New SolidBrush(System.Drawing.Color.FromArgb(102, 102, 102)), New Point() {New Point(LEVEL_LEFT_MARGIN, _TankTop), New Point(21, _TankTop + 5), New Point(28 , _TankTop + 5)})
            End If
            If Not (_InterfaceDistance = -1) Then

                ' Interface marks repeat the level layout 4 pixels further left, with the line at
                ' x 20 and letters IL and ID.
                myGraphics2.DrawLine(New Pen(Color.FromArgb(246, 195, 35), 1), 0, _InterfaceDistance, m_bmp4.Width - SCALE_WIDTH, _InterfaceDistance)

                ' Level Left
                Dim IpPen As New Pen(System.Drawing.Color.FromArgb(153, 153, 153), 7)
                Dim ThemeSpace As Integer = _TankBottom - _InterfaceDistance
                ' Here a span of exactly MIN_LENGTH is already split.
                If (ThemeSpace >= MIN_LENGTH) Then
                    ' IL 43 36 37
                    ' font size 8 + bold 
                    myGraphics2.DrawLine(IpPen, 20, _InterfaceDistance + 5, 20, CSng(_InterfaceDistance + ThemeSpace / 2 - 10))
                    ' draw the bottom section of the "L"
                    myGraphics2.DrawLine(IpPen, 20, CSng(_InterfaceDistance + ThemeSpace / 2 + 10), 20, _TankBottom - 4)
                    ' Draw the letter and move it down so that it is centered over the last two
                    ' lines drawn.
                    myGraphics2.DrawString("IL", New Font("Arial", 8, FontStyle.Bold), New SolidBrush(System.Drawing.Color.FromArgb(102, 102, 102)), 17, _InterfaceDistance + ThemeSpace / 2 - 5)
                Else
                    ' IL 43 36 37
                    ' font size 8 + bold 
                    myGraphics2.DrawLine(IpPen, INTERFACE_LEFT_MARGIN, _InterfaceDistance + 5, INTERFACE_LEFT_MARGIN, _TankBottom - 4)
                    ' Draw the letter and move it down so that it is centered over the last two
                    ' lines drawn.
                    myGraphics2.DrawString("IL", New Font("Arial", 8, FontStyle.Bold), New SolidBrush(System.Drawing.Color.FromArgb(102, 102, 102)), 5, _InterfaceDistance + ThemeSpace / 2 - 5)
                End If
                ThemeSpace = _InterfaceDistance - _TankTop
                If (ThemeSpace >= MIN_LENGTH) Then
                    ' Draw Level Delta - 8pt font + 5 pixel margin each end
                    ' Draw the top section of the "D"
                    ' ID 43 36 37
                    ' font size 8 + bold 
                    myGraphics2.DrawLine(IpPen, 20, _TankTop + 5, 20, CSng(_TankTop + ThemeSpace / 2 - 10))
                    ' draw the bottom section of the "D"
                    myGraphics2.DrawLine(IpPen, 20, CSng(_TankTop + ThemeSpace / 2 + 10), 20, _InterfaceDistance - 4)
                    ' Draw the letter and move it down so that it is centered over the last two
                    ' lines drawn.
                    myGraphics2.DrawString("ID", New Font("Arial", 8, FontStyle.Bold), New SolidBrush(System.Drawing.Color.FromArgb(102, 102, 102)), 17, _TankTop + ThemeSpace / 2 - 5)
                Else
                    ' Draw Level Delta - 8pt font + 5 pixel margin each end
                    ' Draw the top section of the "D"
                    ' ID 43 36 37
                    ' font size 8 + bold 
                    myGraphics2.DrawLine(IpPen, INTERFACE_LEFT_MARGIN, _TankTop + 5, INTERFACE_LEFT_MARGIN, _InterfaceDistance - 4)
                    ' Draw the letter and move it down so that it is centered over the last two
                    ' lines drawn.
                    myGraphics2.DrawString("ID", New Font("Arial", 8, FontStyle.Bold), New SolidBrush(System.Drawing.Color.FromArgb(102, 102, 102)), 5, _TankTop + ThemeSpace / 2 - 5)
                End If
                ' Fleche Level Points Black and white until a nicer color scheme is chosen...
                myGraphics2.FillPolygon(New SolidBrush(System.Drawing.Color.FromArgb(102, 102, 102)), New Point() {New Point(INTERFACE_LEFT_MARGIN, _TankBottom), New Point(17, _TankBottom - 4), New Point(LEVEL_LEFT_MARGIN, _TankBottom - 4)})
                myGraphics2.FillPolygon(New SolidBrush(System.Drawing.Color.FromArgb(102, 102, 102)), New Point() {New Point(INTERFACE_LEFT_MARGIN, _InterfaceDistance), New Point(17, _InterfaceDistance + 5), New Point(LEVEL_LEFT_MARGIN, _InterfaceDistance + 5)})
                myGraphics2.FillPolygon(New SolidBrush(System.Drawing.Color.FromArgb(102, 102, 102)), New Point() {New Point(INTERFACE_LEFT_MARGIN, _InterfaceDistance), New Point(17, _InterfaceDistance - 4), New Point(LEVEL_LEFT_MARGIN, _InterfaceDistance - 4)})
                ' Same four arrowheads as for the level, at x 17 to 24.
                myGraphics2.FillPolygon(New SolidBrush(System.Drawing.Color.FromArgb(102, 102, 102)), New Point() {New Point(INTERFACE_LEFT_MARGIN, _TankTop), New Point(17, _TankTop + 5), New Point(LEVEL_LEFT_MARGIN, _TankTop + 5)})
            End If

            ' Tours noir
            myGraphics2.DrawLine(New Pen(Color.FromArgb(102, 102, 102), 1), 0, _TankBottom, m_bmp4.Width - SCALE_WIDTH, _TankBottom)
            ' Tank bottom and block lines are drawn last so they stay on top of the bands and
            ' indicators.
            myGraphics2.DrawLine(New Pen(Color.FromArgb(102, 102, 102), 1), 0, _BlockDistance, m_bmp4.Width - SCALE_WIDTH, _BlockDistance)
            ' Repaints at once through OnPaint, which copies m_bmp4 to the screen.
            Me.Refresh()
        End If
    End Sub
#End Region

End Class

End Namespace
