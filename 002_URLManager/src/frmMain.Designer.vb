<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.tsScreens = New System.Windows.Forms.ToolStrip()
        Me.tsbFavChecker = New System.Windows.Forms.ToolStripButton()
        Me.tsbHostEditor = New System.Windows.Forms.ToolStripButton()
        Me.Bar2 = New DevComponents.DotNetBar.Bar()
        Me.liStatus = New DevComponents.DotNetBar.LabelItem()
        Me.liPB = New DevComponents.DotNetBar.ProgressBarItem()
        Me.tsScreens.SuspendLayout()
        Me.SuspendLayout()
        '
        'tsScreens
        '
        Me.tsScreens.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsScreens.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbFavChecker, Me.tsbHostEditor})
        Me.tsScreens.Location = New System.Drawing.Point(0, 0)
        Me.tsScreens.Name = "tsScreens"
        Me.tsScreens.Size = New System.Drawing.Size(760, 25)
        Me.tsScreens.TabIndex = 1
        '
        'tsbFavChecker
        '
        Me.tsbFavChecker.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbFavChecker.Name = "tsbFavChecker"
        Me.tsbFavChecker.Text = "Bookmark Checker"
        '
        'tsbHostEditor
        '
        Me.tsbHostEditor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbHostEditor.Name = "tsbHostEditor"
        Me.tsbHostEditor.Text = "Hosts Editor"
        '
        'Bar2
        '
        Me.Bar2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Bar2.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.liStatus, Me.liPB})
        Me.Bar2.Location = New System.Drawing.Point(0, 619)
        Me.Bar2.Name = "Bar2"
        Me.Bar2.Size = New System.Drawing.Size(760, 26)
        Me.Bar2.TabIndex = 2
        '
        'liStatus
        '
        Me.liStatus.Name = "liStatus"
        '
        'liPB
        '
        Me.liPB.Name = "liPB"
        Me.liPB.Visible = False
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(760, 645)
        Me.Controls.Add(Me.Bar2)
        Me.Controls.Add(Me.tsScreens)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.IsMdiContainer = True
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.tsScreens.ResumeLayout(False)
        Me.tsScreens.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents tsScreens As ToolStrip
    Friend WithEvents tsbFavChecker As ToolStripButton
    Friend WithEvents tsbHostEditor As ToolStripButton
    Friend WithEvents Bar2 As DevComponents.DotNetBar.Bar
    Friend WithEvents liStatus As DevComponents.DotNetBar.LabelItem
    Friend WithEvents liPB As DevComponents.DotNetBar.ProgressBarItem
End Class
