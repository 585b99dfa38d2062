' Stand-in for the commercial DevComponents DotNetBar library (namespace DevComponents.DotNetBar.Controls):
' the text box and symbol box that URL Manager's forms use, written from those callers.

Namespace DevComponents.DotNetBar.Controls

    ''' <summary>
    ''' Settings of the button shown inside a TextBoxX at its right edge.
    ''' </summary>
    Public Class InputButtonSettings
        Private _text As String = ""
        Private _visible As Boolean
        Friend Event Changed As EventHandler

        Public Property Enabled As Boolean = True
        Public Property Symbol As String = ""
        Public Property SymbolColor As Color = Color.Empty

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A text box that shows WatermarkText while it is empty and unfocused, and the text of
    ''' ButtonCustom inside its right edge.
    ''' </summary>
    Public Class TextBoxX
        Inherits TextBox

        Private ReadOnly watermark As New Label With {.AutoSize = False, .ForeColor = SystemColors.GrayText, .BackColor = SystemColors.Window, .Cursor = Cursors.IBeam}
        Private ReadOnly buttonText As New Label With {.AutoSize = True, .Dock = DockStyle.Right, .ForeColor = Color.Green, .BackColor = SystemColors.Window}
        Private _watermarkText As String = ""

        Public ReadOnly Property Border As New ElementStyle
        Public ReadOnly Property ButtonCustom As New InputButtonSettings
        Public Property DisabledBackColor As Color
        Public Property PreventEnterBeep As Boolean

        Public Sub New()
            Controls.Add(buttonText)
            Controls.Add(watermark)
            AddHandler watermark.Click, Sub() Focus()
            AddHandler ButtonCustom.Changed, Sub() UpdateOverlays()
            UpdateOverlays()
        End Sub

        Public Property WatermarkText As String
            Get
                Return _watermarkText
            End Get
            Set(value As String)
                _watermarkText = value
                UpdateOverlays()
            End Set
        End Property

        Private Sub UpdateOverlays()
            buttonText.Text = ButtonCustom.Text
            buttonText.Visible = ButtonCustom.Visible AndAlso ButtonCustom.Text <> ""
            watermark.Text = _watermarkText
            watermark.Bounds = New Rectangle(1, 0, Math.Max(ClientSize.Width - If(buttonText.Visible, buttonText.Width, 0) - 2, 1), Math.Max(ClientSize.Height, 1))
            watermark.Visible = Text = "" AndAlso Not Focused AndAlso _watermarkText <> ""
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            UpdateOverlays()
            MyBase.OnTextChanged(e)
        End Sub

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            UpdateOverlays()
        End Sub

        Protected Overrides Sub OnLostFocus(e As EventArgs)
            MyBase.OnLostFocus(e)
            UpdateOverlays()
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            UpdateOverlays()
        End Sub
    End Class

    ''' <summary>
    ''' A small clickable control that draws a round mark in its SymbolColor (the icon font of the
    ''' original is not available here).
    ''' </summary>
    Public Class SymbolBox
        Inherits Control

        Private _symbolColor As Color = Color.Empty
        Private _symbol As String = ""

        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public Property SymbolSet As eSymbolSet

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer, True)
        End Sub

        Public Property Symbol As String
            Get
                Return _symbol
            End Get
            Set(value As String)
                _symbol = value
                Invalidate()
            End Set
        End Property

        Public Property SymbolColor As Color
            Get
                Return _symbolColor
            End Get
            Set(value As Color)
                _symbolColor = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim color As Color = If(_symbolColor.IsEmpty, SystemColors.Highlight, _symbolColor)
            If Not Enabled Then color = SystemColors.GrayText
            Dim side As Integer = Math.Max(Math.Min(Width, Height) - 8, 4)
            Dim mark As New Rectangle((Width - side) \ 2, (Height - side) \ 2, side, side)
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Using brush As New SolidBrush(color)
                e.Graphics.FillEllipse(brush, mark)
            End Using
        End Sub
    End Class

End Namespace
