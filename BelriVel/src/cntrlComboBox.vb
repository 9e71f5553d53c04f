Public Class cntrlComboBox
    ''' <summary>
    ''' The default is read while the field initialises, so it is the control's back colour at
    ''' construction, and New builds BorderPen from it.
    ''' </summary>
    Public BorderColor As System.Drawing.Color = Me.BackColor
    Public BorderSize As Integer = 1
    Public Icon As System.Drawing.Image
    Public IconSpacing = 10
    Public InternalPadding As Integer = 4
    Public GhostText As String = ""
    Public GhostTextColor As Color = Color.FromArgb(105, 109, 111)

    Private BorderPen As System.Drawing.Pen
    ''' <summary>
    ''' True while ghost text is waiting to be shown (initially, or after the box is emptied). It is
    ''' cleared once Draw shows the ghost text or any text is written.
    ''' </summary>
    Private ShowGhostText As Boolean = True
    ''' <summary>
    ''' Set once this control's own Text is assigned. From then on, gaining focus no longer blanks
    ''' the inner box.
    ''' </summary>
    Private IgnoreGhostText As Boolean = False
    ''' <summary>
    ''' Keeps ComboBox1_GotFocus from clearing text for focus changes that happen before the Load
    ''' event.
    ''' </summary>
    Private IsLoaded As Boolean = False
    ''' <summary>
    ''' Shadows the inherited KeyUp so subscribers receive key-up events from the inner ComboBox1,
    ''' which holds the keyboard focus.
    ''' </summary>
    Public Shadows Event KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)

    Sub New()
        InitializeComponent()

        BorderPen = New System.Drawing.Pen(BorderColor)
        Me.DoubleBuffered = True
        ComboBox1.ForeColor = Me.ForeColor
        ' Called without a Graphics, so Draw creates its own; this lays out the inner box and
        ' shows the ghost text before the first paint.
        Draw()
    End Sub

    Private Sub cntrlComboBox_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        IsLoaded = True
    End Sub

    Private Sub cntrlComboBox_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        Draw(e.Graphics)
    End Sub

    ''' <summary>
    ''' Positions ComboBox1 inside the border and padding, shrinks or grows this control's height to
    ''' fit it, then paints a white interior, the optional icon and, once, the ghost text.
    ''' </summary>
    Private Sub Draw(Optional g As Graphics = Nothing)
        Dim r As New Rectangle

        If g Is Nothing Then
            g = Me.CreateGraphics()
        End If

        ' Anchoring is switched off while repositioning so that setting Me.Height below does not
        ' stretch ComboBox1; it is restored afterwards.
        ComboBox1.Anchor = AnchorStyles.None
        ComboBox1.Font = Me.Font
        ComboBox1.Top = BorderSize + InternalPadding

        If Icon Is Nothing Then
            ComboBox1.Left = BorderSize + InternalPadding
            ComboBox1.Width = Me.Width - BorderSize * 2 - InternalPadding * 2
        Else
            ' With BorderSize 1, InternalPadding 4, IconSpacing 10 and a 21-pixel combo, Left is
            ' 1+4+21+10-5 = 31 and Width is Me.Width-31.
            ComboBox1.Left = BorderSize + InternalPadding + ComboBox1.Height + IconSpacing - 5

            ComboBox1.Width = Me.Width - BorderSize * 2 - InternalPadding * 2 - ComboBox1.Height - IconSpacing + 10
        End If

        ' For the same numbers the control height becomes 21+2+8 = 31.
        Me.Height = ComboBox1.Height + BorderSize * 2 + InternalPadding * 2
        ComboBox1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right

        r.X = BorderSize
        r.Y = BorderSize
        r.Width = Me.Width - BorderSize * 2
        r.Height = Me.Height - BorderSize * 2

        g.FillRectangle(Brushes.White, r)

        If Icon IsNot Nothing Then
            r.X = BorderSize + InternalPadding
            r.Y = BorderSize + InternalPadding + 1
            ' The icon is a square. With the numbers above its side is 31-3-2-8 = 18 pixels.
            r.Width = Me.Height - 3 - BorderSize * 2 - InternalPadding * 2
            r.Height = Me.Height - 3 - BorderSize * 2 - InternalPadding * 2

            g.DrawImage(Icon, r)
        End If

        If GhostText <> "" And ShowGhostText = True Then
            ComboBox1.ForeColor = GhostTextColor
            ComboBox1.Text = GhostText
            ComboBox1.SelectionStart = 0
            ShowGhostText = False
        End If
    End Sub

    Private Sub ComboBox1_TextChanged(sender As Object, e As EventArgs) Handles ComboBox1.TextChanged
        ShowGhostText = False

        ' Typing while the ghost text shows (caret at 0) yields the typed character followed by
        ' GhostText; only the typed character is kept.
        If Mid(ComboBox1.Text, 2) = GhostText Then
            ComboBox1.Text = Mid(ComboBox1.Text, 1, 1)
            ComboBox1.Select(2, 1)
        End If

        ' Writing Me.Text raises this control's TextChanged, which sets IgnoreGhostText, so after
        ' the first edit focus no longer clears the text. The ghost text is not mirrored.
        If ComboBox1.Text <> GhostText Or GhostText = "" Then Me.Text = ComboBox1.Text

        If ComboBox1.Text <> GhostText Then
            ComboBox1.ForeColor = Me.ForeColor
        End If

        ' An emptied box shows the ghost text again, with the caret at the start, and re-arms
        ' ShowGhostText.
        If ComboBox1.Text = "" And GhostText <> "" Then
            ShowGhostText = True
            ComboBox1.ForeColor = GhostTextColor
            ComboBox1.Text = GhostText
            ComboBox1.SelectionStart = 0
            ComboBox1.SelectionLength = 0
        End If
    End Sub

    Private Sub ComboBox1_GotFocus(sender As Object, e As EventArgs) Handles ComboBox1.GotFocus
        If Not IgnoreGhostText Then
            If ShowGhostText = False And IsLoaded = True Then
                ComboBox1.ForeColor = Me.ForeColor
                ComboBox1.Text = ""
                ShowGhostText = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Assigning this control's Text copies it into the inner box and moves the caret to the end.
    ''' </summary>
    Private Sub cntrlComboBox_TextChanged(sender As Object, e As EventArgs) Handles MyBase.TextChanged
        ShowGhostText = False
        IgnoreGhostText = True

        ComboBox1.Text = Me.Text
        ComboBox1.Select(ComboBox1.Text.Length, 0)
    End Sub

    ''' <summary>
    ''' Key presses on the outer control are redirected into the inner box.
    ''' </summary>
    Private Sub cntrlComboBox_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ComboBox1.Focus()
    End Sub

    ''' <summary>
    ''' Clicking on the ghost text puts the caret at its start, then applies the same clearing rules
    ''' as gaining focus.
    ''' </summary>
    Private Sub ComboBox1_MouseDown(sender As Object, e As MouseEventArgs) Handles ComboBox1.MouseDown
        If ComboBox1.Text = GhostText Then
            ComboBox1.SelectionStart = 0
        End If

        ComboBox1_GotFocus(Nothing, Nothing)
    End Sub

    Private Sub ComboBox1_KeyUp(sender As Object, e As KeyEventArgs) Handles ComboBox1.KeyUp
        RaiseEvent KeyUp(sender, e)
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        Me.Text = ComboBox1.Text 'Mono's DropDownList raises no TextChanged for a new selection, as Windows does
        ComboBox1.Select(ComboBox1.Text.Length, 0)
    End Sub

    ''' <summary>
    ''' Keeps the caret after the selected item's text instead of highlighting it.
    ''' </summary>
    Private Sub ComboBox1_SelectedValueChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedValueChanged
        ComboBox1.Select(ComboBox1.Text.Length, 0)
    End Sub
End Class
