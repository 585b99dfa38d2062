<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmFavCheckerOptions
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
        Me.lblTimeout = New System.Windows.Forms.Label()
        Me.nudTimeout = New System.Windows.Forms.NumericUpDown()
        Me.lblThreadNumber = New System.Windows.Forms.Label()
        Me.nudThreadNumber = New System.Windows.Forms.NumericUpDown()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnXOK = New DevComponents.DotNetBar.ButtonX()
        Me.btnXCancel = New DevComponents.DotNetBar.ButtonX()
        CType(Me.nudTimeout, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudThreadNumber, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTimeout
        '
        Me.lblTimeout.AutoSize = True
        Me.lblTimeout.Location = New System.Drawing.Point(20, 22)
        Me.lblTimeout.Name = "lblTimeout"
        Me.lblTimeout.Size = New System.Drawing.Size(105, 15)
        Me.lblTimeout.TabIndex = 0
        Me.lblTimeout.Text = "Timeout (seconds)"
        '
        'nudTimeout
        '
        Me.nudTimeout.Location = New System.Drawing.Point(190, 20)
        Me.nudTimeout.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.nudTimeout.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudTimeout.Name = "nudTimeout"
        Me.nudTimeout.Size = New System.Drawing.Size(70, 23)
        Me.nudTimeout.TabIndex = 1
        Me.nudTimeout.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'lblThreadNumber
        '
        Me.lblThreadNumber.AutoSize = True
        Me.lblThreadNumber.Location = New System.Drawing.Point(20, 58)
        Me.lblThreadNumber.Name = "lblThreadNumber"
        Me.lblThreadNumber.Size = New System.Drawing.Size(100, 15)
        Me.lblThreadNumber.TabIndex = 2
        Me.lblThreadNumber.Text = "Number of threads"
        '
        'nudThreadNumber
        '
        Me.nudThreadNumber.Location = New System.Drawing.Point(190, 56)
        Me.nudThreadNumber.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.nudThreadNumber.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudThreadNumber.Name = "nudThreadNumber"
        Me.nudThreadNumber.Size = New System.Drawing.Size(70, 23)
        Me.nudThreadNumber.TabIndex = 3
        Me.nudThreadNumber.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.btnXOK)
        Me.Panel1.Controls.Add(Me.btnXCancel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 98)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(290, 44)
        Me.Panel1.TabIndex = 4
        '
        'btnXOK
        '
        Me.btnXOK.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnXOK.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.btnXOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnXOK.Location = New System.Drawing.Point(104, 7)
        Me.btnXOK.Name = "btnXOK"
        Me.btnXOK.Size = New System.Drawing.Size(86, 30)
        Me.btnXOK.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnXOK.TabIndex = 0
        Me.btnXOK.Text = "OK"
        '
        'btnXCancel
        '
        Me.btnXCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnXCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.btnXCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnXCancel.Location = New System.Drawing.Point(196, 7)
        Me.btnXCancel.Name = "btnXCancel"
        Me.btnXCancel.Size = New System.Drawing.Size(86, 30)
        Me.btnXCancel.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnXCancel.TabIndex = 1
        Me.btnXCancel.Text = "Cancel"
        '
        'frmFavCheckerOptions
        '
        Me.AcceptButton = Me.btnXOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.CancelButton = Me.btnXCancel
        Me.ClientSize = New System.Drawing.Size(290, 142)
        Me.Controls.Add(Me.lblTimeout)
        Me.Controls.Add(Me.nudTimeout)
        Me.Controls.Add(Me.lblThreadNumber)
        Me.Controls.Add(Me.nudThreadNumber)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFavCheckerOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Options"
        CType(Me.nudTimeout, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudThreadNumber, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblTimeout As System.Windows.Forms.Label
    Friend WithEvents nudTimeout As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblThreadNumber As System.Windows.Forms.Label
    Friend WithEvents nudThreadNumber As System.Windows.Forms.NumericUpDown
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnXOK As DevComponents.DotNetBar.ButtonX
    Friend WithEvents btnXCancel As DevComponents.DotNetBar.ButtonX
End Class
