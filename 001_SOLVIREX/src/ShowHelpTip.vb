Imports DevComponents.DotNetBar

Namespace SOLVIREX
''' <summary>
''' Tooltips and short messages shown over a form.
''' </summary>
Public Class ShowHelpTip
    Private Shared ReadOnly tooltips As New Dictionary(Of Control, ToolTip)

    ''' <summary>
    ''' Shows Title and Text when the mouse rests on the control for InitialDelay milliseconds. The
    ''' other settings of the original tooltip (footer, images, colour, size) are accepted and not
    ''' drawn.
    ''' </summary>
    Public Shared Sub SetSuperTooltipText(ControlName As Control, Text As String, Title As String,
                                          Optional FooterText As String = "", Optional BodyImage As Image = Nothing,
                                          Optional FooterImage As Image = Nothing, Optional HeaderImage As Image = Nothing,
                                          Optional InitialDelay As Integer = 500, Optional Font As Font = Nothing,
                                          Optional Color As eTooltipColor = eTooltipColor.Default, Optional CornerType As Integer = 0,
                                          Optional MaximumWidth As Integer = 0, Optional Tag As Object = Nothing)
        Dim tip As ToolTip = Nothing
        If Not tooltips.TryGetValue(ControlName, tip) Then
            tip = New ToolTip()
            tooltips(ControlName) = tip
            AddHandler ControlName.Disposed, Sub() tooltips.Remove(ControlName)
        End If
        tip.ToolTipTitle = Title
        tip.InitialDelay = InitialDelay
        tip.SetToolTip(ControlName, Text)
    End Sub

    ''' <summary>
    ''' Shows the message in a box over the form for Duration milliseconds. The box draws its text with
    ''' GDI+: with visual styles on, Mono draws no text in a bordered label sized to it.
    ''' </summary>
    Public Shared Sub ShowToastNotification(FormName As Form, Message As String, Duration As Integer, Position As eToastPosition,
                                            Optional ShowIcon As Boolean = False, Optional CloseOnClick As Boolean = False)
        Dim toast As New Label With {
            .Name = "ToastNotification",
            .Text = Message,
            .AutoSize = True,
            .Padding = New Padding(16, 10, 16, 10),
            .BackColor = Color.FromArgb(64, 64, 64),
            .ForeColor = Color.White,
            .BorderStyle = BorderStyle.FixedSingle,
            .UseCompatibleTextRendering = True
        }
        FormName.Controls.Add(toast)
        Dim column As Integer = Position Mod 3, row As Integer = Position \ 3
        toast.Location = New Point((FormName.ClientSize.Width - toast.Width) * column \ 2, (FormName.ClientSize.Height - toast.Height) * row \ 2)
        toast.BringToFront()
        Dim timer As New Timer With {.Interval = Math.Max(Duration, 1)}
        AddHandler timer.Tick, Sub()
                                   timer.Dispose()
                                   toast.Dispose()
                               End Sub
        If CloseOnClick Then AddHandler toast.Click, Sub() toast.Dispose()
        timer.Start()
    End Sub
End Class
End Namespace
