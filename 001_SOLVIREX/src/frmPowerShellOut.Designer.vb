Namespace SOLVIREX
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPowerShellOut
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPowerShellOut))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnXClose = New DevComponents.DotNetBar.ButtonX()
        Me.txtPSOut = New System.Windows.Forms.TextBox()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnXClose)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 351)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(540, 43)
        Me.Panel1.TabIndex = 5
        '
        'btnXClose
        '
        Me.btnXClose.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnXClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnXClose.ColorTable = CType(3, DevComponents.DotNetBar.eButtonColor)
        Me.btnXClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnXClose.Location = New System.Drawing.Point(446, 7)
        Me.btnXClose.Name = "btnXClose"
        Me.btnXClose.Size = New System.Drawing.Size(86, 30)
        Me.btnXClose.Style = CType(8, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.btnXClose.TabIndex = 1
        Me.btnXClose.Text = "關閉(&Q)"
        '
        'txtPSOut
        '
        Me.txtPSOut.BackColor = System.Drawing.SystemColors.Window
        Me.txtPSOut.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtPSOut.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPSOut.Location = New System.Drawing.Point(0, 0)
        Me.txtPSOut.Multiline = True
        Me.txtPSOut.Name = "txtPSOut"
        Me.txtPSOut.ReadOnly = True
        Me.txtPSOut.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtPSOut.Size = New System.Drawing.Size(540, 351)
        Me.txtPSOut.TabIndex = 6
        '
        'frmPowerShellOut
        '
        Me.AcceptButton = Me.btnXClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.btnXClose
        Me.ClientSize = New System.Drawing.Size(540, 394)
        Me.Controls.Add(Me.txtPSOut)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("微軟正黑體", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.MinimizeBox = False
        Me.Name = "frmPowerShellOut"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PowerShell 狀態"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnXClose As DevComponents.DotNetBar.ButtonX
    Public WithEvents txtPSOut As System.Windows.Forms.TextBox
End Class
End Namespace
