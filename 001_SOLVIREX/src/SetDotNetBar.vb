Imports DevComponents.DotNetBar

Namespace SOLVIREX
''' <summary>
''' Suite-wide look of the DotNetBar controls.
''' </summary>
Public Class SetDotNetBar
    ''' <summary>
    ''' The colour of the suite's symbols.
    ''' </summary>
    Public Shared ReadOnly SymbolIconColor As Color = Color.FromArgb(0, 114, 198)

    ''' <summary>
    ''' Gives every symbol box, panel item and tab of the form the suite's symbol colour.
    ''' </summary>
    Public Shared Sub SetSymbolIconColor(FormName As Form)
        SetControlsSymbolColor(FormName.Controls)
    End Sub

    Private Shared Sub SetControlsSymbolColor(Controls As Control.ControlCollection)
        For Each ctrl As Control In Controls
            If TypeOf ctrl Is Controls.SymbolBox Then
                DirectCast(ctrl, Controls.SymbolBox).SymbolColor = SymbolIconColor
            ElseIf TypeOf ctrl Is ItemPanel Then
                SetItemsSymbolColor(DirectCast(ctrl, ItemPanel).Items)
            ElseIf TypeOf ctrl Is SuperTabControl Then
                SetItemsSymbolColor(DirectCast(ctrl, SuperTabControl).Tabs)
            End If
            SetControlsSymbolColor(ctrl.Controls)
        Next
    End Sub

    Private Shared Sub SetItemsSymbolColor(Items As SubItemsCollection)
        For Each item As BaseItem In Items
            item.SymbolColor = SymbolIconColor
            SetItemsSymbolColor(item.SubItems)
        Next
    End Sub
End Class
End Namespace
