<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmHostEditorFile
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
        Me.txtHosts = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnXSave = New DevComponents.DotNetBar.ButtonX()
        Me.btnXCancel = New DevComponents.DotNetBar.ButtonX()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtHosts
        '
        Me.txtHosts.AcceptsReturn = True
        Me.txtHosts.AcceptsTab = True
        Me.txtHosts.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtHosts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtHosts.Font = New System.Drawing.Font("Consolas", 9.75!)
        Me.txtHosts.Location = New System.Drawing.Point(0, 0)
        Me.txtHosts.Multiline = True
        Me.txtHosts.Name = "txtHosts"
        Me.txtHosts.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtHosts.Size = New System.Drawing.Size(640, 436)
        Me.txtHosts.TabIndex = 0
        Me.txtHosts.WordWrap = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.btnXSave)
        Me.Panel1.Controls.Add(Me.btnXCancel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 436)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(640, 44)
        Me.Panel1.TabIndex = 1
        '
        'btnXSave
        '
        Me.btnXSave.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnXSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnXSave.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.btnXSave.Location = New System.Drawing.Point(454, 7)
        Me.btnXSave.Name = "btnXSave"
        Me.btnXSave.Size = New System.Drawing.Size(86, 30)
        Me.btnXSave.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnXSave.TabIndex = 0
        Me.btnXSave.Text = "Save"
        '
        'btnXCancel
        '
        Me.btnXCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnXCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnXCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.btnXCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnXCancel.Location = New System.Drawing.Point(546, 7)
        Me.btnXCancel.Name = "btnXCancel"
        Me.btnXCancel.Size = New System.Drawing.Size(86, 30)
        Me.btnXCancel.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnXCancel.TabIndex = 1
        Me.btnXCancel.Text = "Close"
        '
        'frmHostEditorFile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.btnXCancel
        Me.ClientSize = New System.Drawing.Size(640, 480)
        Me.Controls.Add(Me.txtHosts)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.MinimizeBox = False
        Me.Name = "frmHostEditorFile"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "hosts"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtHosts As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnXSave As DevComponents.DotNetBar.ButtonX
    Friend WithEvents btnXCancel As DevComponents.DotNetBar.ButtonX
End Class
