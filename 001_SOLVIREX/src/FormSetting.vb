Namespace SOLVIREX
''' <summary>
''' Settings shared by the suite's forms. A module, so that its members can be called with or without
''' the FormSetting qualifier.
''' </summary>
Public Module FormSetting
    ''' <summary>
    ''' The row height for the current screen, set by PrepareAdvTreeNodeHeightContext.
    ''' </summary>
    Private nodeHeightContext As Integer

    ''' <summary>
    ''' Runs the program's main form until it closes.
    ''' </summary>
    Public Sub StartMainForm(Of T As {Form, New})()
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        Application.Run(New T())
    End Sub

    ''' <summary>
    ''' Every control of the form takes the form's font size, keeping its own font family and style.
    ''' </summary>
    Public Sub SetFormAllControlsFontSize(FormName As Form)
        SetControlsFontSize(FormName.Controls, FormName.Font.Size)
    End Sub

    Private Sub SetControlsFontSize(Controls As Control.ControlCollection, Size As Single)
        For Each ctrl As Control In Controls
            If ctrl.Font.Size <> Size Then ctrl.Font = New Font(ctrl.Font.FontFamily, Size, ctrl.Font.Style)
            SetControlsFontSize(ctrl.Controls, Size)
        Next
    End Sub

    ''' <summary>
    ''' Places FollowControl on the same line after FrontControl, Gap pixels from its right edge.
    ''' </summary>
    Public Sub ControlLocationFollowFront(FrontControl As Control, FollowControl As Control, Gap As Integer)
        FollowControl.Left = FrontControl.Right + Gap
    End Sub

    ''' <summary>
    ''' Gives the tree's columns the widths saved by WriteAdvTreeColumnWidths under the key; with
    ''' RestoreSaved False, or nothing saved, the designer's widths stay.
    ''' </summary>
    Public Sub SetAdvTreeColumnWidths(Tree As DevComponents.AdvTree.AdvTree, RegistryKeyName As String, RestoreSaved As Boolean)
        If Not RestoreSaved Then Exit Sub
        Dim saved As String = OperateRegistry.REG_SZ_GetValue(Microsoft.Win32.Registry.CurrentUser, RegistryKeyName, ColumnWidthsValueName(Tree), "")
        If saved = "" Then Exit Sub
        Dim widths() As String = saved.Split(","c)
        For i As Integer = 0 To Math.Min(widths.Length, Tree.Columns.Count) - 1
            Dim width As Integer
            If Integer.TryParse(widths(i), width) AndAlso width > 0 Then Tree.Columns(i).Width.Absolute = width
        Next
    End Sub

    Public Sub WriteAdvTreeColumnWidths(Tree As DevComponents.AdvTree.AdvTree, RegistryKeyName As String)
        Dim widths As IEnumerable(Of String) = Tree.Columns.Select(Function(c) c.Width.Absolute.ToString)
        OperateRegistry.REG_SZ_SetValue(Microsoft.Win32.Registry.CurrentUser, RegistryKeyName, ColumnWidthsValueName(Tree), String.Join(",", widths))
    End Sub

    Private Function ColumnWidthsValueName(Tree As DevComponents.AdvTree.AdvTree) As String
        Return $"{Tree.Name} Column Widths"
    End Function

    ''' <summary>
    ''' A little space between the rows, grown with the screen's scale.
    ''' </summary>
    Public Sub SetAdvTreeNodeSpacing(Tree As DevComponents.AdvTree.AdvTree)
        Tree.NodeSpacing = CInt(2 * ScreenScale(Tree))
    End Sub

    ''' <summary>
    ''' Works out once the row height that fits the default font on this screen, for
    ''' SetAdvTreeNodeHeightFromContext.
    ''' </summary>
    Public Sub PrepareAdvTreeNodeHeightContext()
        nodeHeightContext = Control.DefaultFont.Height + CInt(6 * ScreenScale(Nothing))
    End Sub

    Public Sub SetAdvTreeNodeHeightFromContext(NodeName As DevComponents.AdvTree.Node)
        NodeName.MinHeight = nodeHeightContext
    End Sub

    ''' <summary>
    ''' Draws the plus and minus of the expand buttons for the screen's scale.
    ''' </summary>
    Public Sub SetAdvTreeExpandButtonImages(Tree As DevComponents.AdvTree.AdvTree)
        Tree.ExpandButtonImage = DrawGlyph(Tree, False, True)
        Tree.CollapseButtonImage = DrawGlyph(Tree, False, False)
    End Sub

    ''' <summary>
    ''' Draws the ticked and empty check boxes for the screen's scale.
    ''' </summary>
    Public Sub SetAdvTreeCheckboxImages(Tree As DevComponents.AdvTree.AdvTree)
        Tree.CheckBoxImageChecked = DrawGlyph(Tree, True, True)
        Tree.CheckBoxImageUnChecked = DrawGlyph(Tree, True, False)
    End Sub

    Private Function DrawGlyph(Tree As DevComponents.AdvTree.AdvTree, IsCheckBox As Boolean, Marked As Boolean) As Image
        Dim side As Integer = CInt(13 * ScreenScale(Tree))
        Dim glyph As New Bitmap(side, side)
        Using g As Graphics = Graphics.FromImage(glyph), pen As New Pen(SystemColors.ControlText, Math.Max(side \ 8, 1))
            g.Clear(SystemColors.Window)
            g.DrawRectangle(SystemPens.ControlDark, 0, 0, side - 1, side - 1)
            Dim middle As Integer = side \ 2
            If IsCheckBox Then
                If Marked Then g.DrawLines(pen, {New Point(3, middle), New Point(middle - 1, side - 4), New Point(side - 3, 3)})
            Else
                g.DrawLine(pen, 3, middle, side - 4, middle)
                If Marked Then g.DrawLine(pen, middle, 3, middle, side - 4)
            End If
        End Using
        Return glyph
    End Function

    Private Function ScreenScale(ctrl As Control) As Single
        Using g As Graphics = If(ctrl Is Nothing, Graphics.FromHwnd(IntPtr.Zero), ctrl.CreateGraphics())
            Return Math.Max(g.DpiX / 96.0F, 1.0F)
        End Using
    End Function

    ''' <summary>
    ''' Shows the wait cursor over the form, the control that started the work included. The
    ''' control's Enabled state is left to the caller, which may change it while the work runs.
    ''' </summary>
    Public Sub WaitCursor(TurnOn As Boolean, FormName As Form, Sender As Object)
        FormName.UseWaitCursor = TurnOn
        FormName.Cursor = If(TurnOn, Cursors.WaitCursor, Cursors.Default)
        Application.DoEvents()
    End Sub
End Module
End Namespace
