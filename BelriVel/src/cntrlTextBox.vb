' Wraps a borderless TextBox in a user control that lays it out with a border, padding and an
' optional icon, and draws grey placeholder ("ghost") text over it while it is empty. The nested
' NativeWindow class hooks the inner TextBox's window. After each native paint, and on text,
' focus, mouse and validation events, it redraws the placeholder. The outer control also passes
' its own focus and paint events to it. Text, MaxLength, PasswordChar, ReadOnly and Select are
' passed through to the inner box, and Blink flashes its background on a timer. The ghost helper
' is created in the constructor, and the GhostText setter writes straight through to it, so that
' property can only be set after construction.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.ComponentModel

Public Class cntrlTextBox

    ''' <summary>
    ''' Subclasses the TextBox's window handle (AssignHandle in the constructor), so WndProc sees
    ''' its messages. It also listens to the box's events through WithEvents, and every redraw path
    ''' ends in CustomPaint.
    ''' </summary>
    Public Class clsGhostTextBox
        Inherits NativeWindow
        Private WithEvents parentTextBox As TextBox
        Private bitmap As Bitmap
        Private textBoxGraphics As Graphics
        Private bufferGraphics As Graphics
        Private _GhostText As String = ""
        Public Property GhostText As String
            Get
                Return _GhostText
            End Get
            Set(ByVal value As String)
                _GhostText = value
                CustomPaint()
            End Set
        End Property
        ''' <summary>
        ''' &amp;HF is WM_PAINT. The box is invalidated and its own text painted by default
        ''' handling, and only then is the ghost drawn on top, so the native paint cannot erase it.
        ''' Other messages pass straight through.
        ''' </summary>
        Protected Overrides Sub WndProc(ByRef m As Message)
            Select Case m.Msg
                Case &HF

                    parentTextBox.Invalidate()
                    MyBase.WndProc(m)

                    CustomPaint()
                    Return
            End Select
            MyBase.WndProc(m)
        End Sub
        Public Sub New(ByVal pTextBox As TextBox, ByVal pGhostText As String)
            parentTextBox = pTextBox
            _GhostText = pGhostText
            ' These buffers only hold until the first paint, because CustomPaint recreates and
            ' disposes the bitmap and both Graphics on each call, sized to the box at that moment.
            bitmap = New Bitmap(pTextBox.Width, pTextBox.Height)
            bufferGraphics = Graphics.FromImage(bitmap)
            bufferGraphics.Clip = New Region(pTextBox.ClientRectangle)
            textBoxGraphics = Graphics.FromHwnd(pTextBox.Handle)
            ' Reading Handle makes sure the TextBox's window exists, and AssignHandle then routes
            ' its messages through WndProc above.
            AssignHandle(pTextBox.Handle)
        End Sub
        Public Sub CustomPaint() Handles parentTextBox.Paint
            ' When the box holds any text, nothing is drawn, so the ghost shows only on an empty
            ' box.
            If parentTextBox.Text <> "" Then Exit Sub
            bitmap = New Bitmap(parentTextBox.Width, parentTextBox.Height)
            bufferGraphics = Graphics.FromImage(bitmap)
            bufferGraphics.SetClip(parentTextBox.ClientRectangle)
            textBoxGraphics = Graphics.FromHwnd(parentTextBox.Handle)
            ' Clearing to white covers whatever the native paint left. The finished bitmap is then
            ' copied to the box in one blit rather than drawn piece by piece.
            bufferGraphics.Clear(Color.White)

            Dim lSize As SizeF = textBoxGraphics.MeasureString("TEST", parentTextBox.Font)
            bufferGraphics.DrawString(_GhostText, parentTextBox.Font, Brushes.Gray, -1, CSng(parentTextBox.Height / 2 - lSize.Height / 2))
            textBoxGraphics.DrawImageUnscaled(bitmap, 0, 0)
            textBoxGraphics.Flush()
            bufferGraphics.Flush()
            textBoxGraphics.Dispose() 'made again on each call
            bufferGraphics.Dispose()
            bitmap.Dispose()

        End Sub
        'here we are redirecting code to the directive that uses this nativewindow!
        Private Sub parentTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles parentTextBox.TextChanged
            CustomPaint()
        End Sub

        Private Sub parentTextBox_MouseDown(ByVal sender As Object, ByVal e As EventArgs) Handles parentTextBox.MouseDown
            CustomPaint()
        End Sub

        Private Sub parentTextBox_HandleCreated(ByVal sender As Object, ByVal e As EventArgs) Handles parentTextBox.HandleCreated
            CustomPaint()
        End Sub

        Private Sub parentTextBox_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles parentTextBox.LostFocus
            CustomPaint()
        End Sub
        Private Sub parentTextBox_Invalidated(sender As Object, e As InvalidateEventArgs) Handles parentTextBox.Invalidated
            CustomPaint()
        End Sub
        Private Sub parentTextBox_Validated(sender As Object, e As EventArgs) Handles parentTextBox.Validated
            CustomPaint()
        End Sub
    End Class

    ''' <summary>
    ''' Field initialisers run before the constructor body, so this takes the BackColor the control
    ''' has before InitializeComponent applies designer settings.
    ''' </summary>
    Public BorderColor As Color = Me.BackColor
    Public BorderSize As Integer = 1

    Public Icon As Image
    Public IconSpacing As Integer = 10

    Public InternalPadding As Integer = 4

    Public GhostTextColor As Color = Color.FromArgb(105, 109, 111)


    Private BorderPen As Pen
    Private IsLoaded As Boolean = False

    Private GhostTextBox As clsGhostTextBox
    Private BlinkColor As Color
    Private SavedBackColor As Color
    Private BlinkCount As Integer
    Private _GhostText As String
    ''' <summary>
    ''' Stores the text and pushes it to the ghost window, which repaints at once.
    ''' </summary>
    Public Property GhostText() As String
        Get
            Return _GhostText
        End Get
        Set(ByVal value As String)
            _GhostText = value
            GhostTextBox.GhostText = value
        End Set
    End Property
    Private _Text As String
    Public Overrides Property Text() As String
        Get
            ' When the stored text equals the placeholder string, callers get "", so the ghost is
            ' never reported as content.
            If _Text = GhostText Then Return ""
            Return _Text
        End Get
        Set(ByVal value As String)
            _Text = value
            TextBox1.Text = value
            ' Assigning TextBox1.Text above already raised TextBox1_TextChanged, which copied the
            ' box back into _Text and raised TextHasChanged. This call writes _Text into the box
            ' once more.
            cntrlTextBox_TextChanged(Nothing, Nothing)
        End Set
    End Property
    Private _ReadOnly As Boolean
    Public Property [ReadOnly]() As Boolean
        Get
            Return Me._ReadOnly
        End Get
        Set(ByVal value As Boolean)
            _ReadOnly = value
            ' Read-only is done by disabling the inner box, so while read-only it also cannot take
            ' focus or a selection.
            TextBox1.Enabled = Not value
        End Set
    End Property
    Private _PasswordChar As String
    Public Property PasswordChar() As String
        Get
            Return _PasswordChar
        End Get
        Set(ByVal value As String)
            _PasswordChar = value
            ' CChar keeps only the first character of the string.
            TextBox1.PasswordChar = CChar(value)
        End Set
    End Property

    Public Property MaxLength() As Integer
        Get
            Return TextBox1.MaxLength
        End Get
        Set(ByVal value As Integer)
            TextBox1.MaxLength = value
        End Set
    End Property

    ''' <summary>
    ''' Shadows the base KeyUp so listeners get the inner TextBox's key events, with the TextBox as
    ''' sender.
    ''' </summary>
    Public Shadows Event KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    Public Event TextHasChanged()
    Public Sub New()

        ' we need to call InitializeComponent because Visual Studios Designer saves its info there
        Me.InitializeComponent()

        BorderPen = New Pen(BorderColor)

        ' I know this should be in OnPaint event, but don't like doing much work there
        ' since OnPaint can be invoked many times
        Me.DoubleBuffered = True

        TextBox1.ForeColor = Me.ForeColor

        ' Built after InitializeComponent has created TextBox1, taking whatever GhostText holds at
        ' this point.
        GhostTextBox = New clsGhostTextBox(TextBox1, GhostText)

        Draw()
    End Sub
    Private Sub cntrlTextBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' set is loaded so we re-draw after user sets properties in designer
        IsLoaded = True
        Me.Draw()
    End Sub

    Private Sub cntrlTextBox_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Draw(e.Graphics)
    End Sub
    ''' <summary>
    ''' Lays out the inner box and paints the background and icon. With no Graphics given, as from
    ''' the constructor and Load, it draws through CreateGraphics.
    ''' </summary>
    Private Sub Draw(Optional ByVal g As Graphics = Nothing)
        Dim r As New Rectangle
        If g Is Nothing Then
            g = Me.CreateGraphics()
        End If

        ' Anchoring is off while the box is placed by hand, then restored further down so later
        ' resizes stretch it.
        TextBox1.Anchor = AnchorStyles.None 'Allows us to fully position the TextBox1
        TextBox1.Font = Me.Font()
        TextBox1.BorderStyle = BorderStyle.None
        TextBox1.Top = BorderSize + InternalPadding


        If Me.Icon Is Nothing Then
            TextBox1.Left = BorderSize + InternalPadding
            ' With BorderSize 1, InternalPadding 4 and a control 200 wide: Left = 5 and Width =
            ' 200 - 2 - 8 = 190.
            TextBox1.Width = Me.Width - (BorderSize * 2) - (InternalPadding * 2)
        Else
            ' The icon takes a square as wide as the box is high, plus IconSpacing. With a box 20
            ' high and spacing 10, Left = 5 + 20 + 10 = 35 and Width = 190 - 30 = 160.
            TextBox1.Left = BorderSize + InternalPadding + TextBox1.Height + IconSpacing
            TextBox1.Width = Me.Width - (BorderSize * 2) - (InternalPadding * 2) - TextBox1.Height - IconSpacing
        End If

        'Set the height of the control to the height of the TextBox1.  It will not resize below
        Me.Height = TextBox1.Height + (BorderSize * 2) + (InternalPadding * 2)
        TextBox1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right 'Resume normal TextBox1 anchor

        ' Fill background with 'base color'
        r.X = BorderSize
        r.Y = BorderSize
        r.Width = Me.Width - (BorderSize * 2)
        r.Height = Me.Height - (BorderSize * 2)

        ' A Gray BackColor is painted as the system Window colour instead.
        If Me.BackColor.Equals(Color.Gray) Then
            g.FillRectangle(New SolidBrush(Color.FromKnownColor(KnownColor.Window)), r)
        Else
            g.FillRectangle(New SolidBrush(Me.BackColor), r)
        End If


        ' draw icon if there is one.
        If Me.Icon IsNot Nothing Then
            ' draw icon in available space
            r.X = BorderSize + InternalPadding
            r.Y = BorderSize + InternalPadding
            ' The icon side equals Me.Height minus border and padding, which is TextBox1.Height,
            ' the space reserved for it above.
            r.Width = Me.Height - (BorderSize * 2) - (InternalPadding * 2)
            r.Height = Me.Height - (BorderSize * 2) - (InternalPadding * 2)

            g.DrawImage(Me.Icon, r)
        End If
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        ' Keeps _Text in step with typing, so the Text getter and the base TextChanged handler see
        ' the latest value.
        _Text = TextBox1.Text
        RaiseEvent TextHasChanged()
    End Sub
    Private Sub cntrlTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.TextChanged
        ' Handles the base control's TextChanged and copies the stored _Text into the inner box.
        TextBox1.Text = _Text
    End Sub

    Private Sub TextBox1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyUp
        RaiseEvent KeyUp(sender, e)
    End Sub


    ''' <summary>
    ''' Both GotFocus handlers run: this one repaints the ghost, and the one further down moves
    ''' focus into TextBox1.
    ''' </summary>
    Private Sub cntrlTextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        GhostTextBox.CustomPaint()
    End Sub

    Private Sub TextBox1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.GotFocus
        GhostTextBox.CustomPaint()
    End Sub

    Private Sub TextBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles TextBox1.Paint
        GhostTextBox.CustomPaint()
    End Sub

    Private Sub TextBox1_Invalidated(ByVal sender As Object, ByVal e As System.Windows.Forms.InvalidateEventArgs) Handles TextBox1.Invalidated
        GhostTextBox.CustomPaint()
    End Sub
    ''' <summary>
    ''' Lets callers force the placeholder to redraw.
    ''' </summary>
    Public Sub CustomPaint()
        GhostTextBox.CustomPaint()
    End Sub

    Private Sub cntrlTextBox_GotFocus() Handles Me.GotFocus
        TextBox1.Focus()
    End Sub

    Private Sub TextBox1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.LostFocus
        GhostTextBox.CustomPaint()
    End Sub

    Public Sub Blink(ByVal pColor As Color)
        ' Blink 3 time change backcolor between pColor and existing
        BlinkColor = pColor
        ' The colour is captured at the first start; the last tick restores it.
        If Not timBlink.Enabled Then SavedBackColor = TextBox1.BackColor
        ' Resetting the count means a repeated call restarts the full run of toggles.
        BlinkCount = 0
        timBlink.Start()
    End Sub
    ''' <summary>
    ''' Each of the first three ticks flips the colour: saved to blink, back to saved, then to blink
    ''' again, with counts 1, 2 and 3. The fourth tick stops the timer and restores the saved
    ''' colour.
    ''' </summary>
    Private Sub timBlink_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timBlink.Tick
        If BlinkCount = 3 Then
            ' Stop blinking
            timBlink.Stop()
            TextBox1.BackColor = SavedBackColor
        Else
            If TextBox1.BackColor.Equals(SavedBackColor) Then
                TextBox1.BackColor = BlinkColor
            Else
                TextBox1.BackColor = SavedBackColor
            End If
            BlinkCount += 1
        End If
    End Sub

    ''' <summary>
    ''' Shadows the control's Select so that a caller chooses a character range in the inner box.
    ''' </summary>
    Public Shadows Sub [Select](ByVal pStart As Integer, ByVal pLength As Integer)
        TextBox1.Select(pStart, pLength)
    End Sub

End Class
