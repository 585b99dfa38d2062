<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHostEditorPermitList
    Inherits System.Windows.Forms.Form

    'Form 覆寫 Dispose 以清除元件清單。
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

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx
        Me.sbHelp = New DevComponents.DotNetBar.Controls.SymbolBox
        Me.lblStatus = New System.Windows.Forms.Label
        Me.btnXApply = New DevComponents.DotNetBar.ButtonX
        Me.btnXRestore = New DevComponents.DotNetBar.ButtonX
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.btnXCancel = New DevComponents.DotNetBar.ButtonX
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.gbNetwork = New System.Windows.Forms.GroupBox
        Me.lblConnectionID = New System.Windows.Forms.Label
        Me.CBNIC = New System.Windows.Forms.ComboBox
        Me.lblConnectionStatus = New System.Windows.Forms.Label
        Me.lblDNS = New System.Windows.Forms.Label
        Me.cbDisableChangeIP = New System.Windows.Forms.CheckBox
        Me.PanelEx1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.gbNetwork.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelEx1
        '
        Me.PanelEx1.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelEx1.Controls.Add(Me.sbHelp)
        Me.PanelEx1.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelEx1.Font = New System.Drawing.Font("Segoe UI", 11.0!, System.Drawing.FontStyle.Bold)
        Me.PanelEx1.Location = New System.Drawing.Point(0, 0)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Size = New System.Drawing.Size(624, 43)
        Me.PanelEx1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx1.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.PanelEx1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx1.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.PanelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx1.Style.GradientAngle = 90
        Me.PanelEx1.TabIndex = 2
        Me.PanelEx1.Text = "PermitHostsTitle"
        '
        'sbHelp
        '
        Me.sbHelp.BackColor = System.Drawing.Color.Transparent
        Me.sbHelp.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.sbHelp.Location = New System.Drawing.Point(587, 7)
        Me.sbHelp.Name = "sbHelp"
        Me.sbHelp.Size = New System.Drawing.Size(28, 28)
        Me.sbHelp.Symbol = ""
        Me.sbHelp.TabIndex = 115
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(14, 355)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(0, 15)
        Me.lblStatus.TabIndex = 2
        '
        'btnXApply
        '
        Me.btnXApply.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnXApply.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.btnXApply.Location = New System.Drawing.Point(530, 7)
        Me.btnXApply.Name = "btnXApply"
        Me.btnXApply.Size = New System.Drawing.Size(86, 30)
        Me.btnXApply.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnXApply.TabIndex = 4
        Me.btnXApply.Text = "HostEditor_Common_Apply"
        '
        'btnXRestore
        '
        Me.btnXRestore.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnXRestore.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.btnXRestore.Location = New System.Drawing.Point(437, 7)
        Me.btnXRestore.Name = "btnXRestore"
        Me.btnXRestore.Size = New System.Drawing.Size(86, 30)
        Me.btnXRestore.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnXRestore.TabIndex = 3
        Me.btnXRestore.Text = "Cancel32"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.Panel2.Controls.Add(Me.btnXCancel)
        Me.Panel2.Controls.Add(Me.btnXRestore)
        Me.Panel2.Controls.Add(Me.btnXApply)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 374)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(624, 44)
        Me.Panel2.TabIndex = 9
        '
        'btnXCancel
        '
        Me.btnXCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnXCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.btnXCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnXCancel.Location = New System.Drawing.Point(344, 7)
        Me.btnXCancel.Name = "btnXCancel"
        Me.btnXCancel.Size = New System.Drawing.Size(86, 30)
        Me.btnXCancel.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnXCancel.TabIndex = 5
        Me.btnXCancel.Text = "Closebutton"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Window
        Me.Panel1.Controls.Add(Me.gbNetwork)
        Me.Panel1.Controls.Add(Me.cbDisableChangeIP)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 43)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(624, 331)
        Me.Panel1.TabIndex = 10
        '
        'gbNetwork
        '
        Me.gbNetwork.BackColor = System.Drawing.Color.Transparent
        Me.gbNetwork.Controls.Add(Me.lblConnectionID)
        Me.gbNetwork.Controls.Add(Me.CBNIC)
        Me.gbNetwork.Controls.Add(Me.lblConnectionStatus)
        Me.gbNetwork.Controls.Add(Me.lblDNS)
        Me.gbNetwork.Location = New System.Drawing.Point(15, 17)
        Me.gbNetwork.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.gbNetwork.Name = "gbNetwork"
        Me.gbNetwork.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.gbNetwork.Size = New System.Drawing.Size(595, 150)
        Me.gbNetwork.TabIndex = 0
        Me.gbNetwork.TabStop = False
        Me.gbNetwork.Text = "gbNetwork"
        '
        'lblConnectionID
        '
        Me.lblConnectionID.AutoSize = True
        Me.lblConnectionID.BackColor = System.Drawing.Color.Transparent
        Me.lblConnectionID.Location = New System.Drawing.Point(45, 77)
        Me.lblConnectionID.Name = "lblConnectionID"
        Me.lblConnectionID.Size = New System.Drawing.Size(0, 15)
        Me.lblConnectionID.TabIndex = 1
        '
        'CBNIC
        '
        Me.CBNIC.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBNIC.FormattingEnabled = True
        Me.CBNIC.Location = New System.Drawing.Point(31, 39)
        Me.CBNIC.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CBNIC.Name = "CBNIC"
        Me.CBNIC.Size = New System.Drawing.Size(533, 23)
        Me.CBNIC.TabIndex = 0
        '
        'lblConnectionStatus
        '
        Me.lblConnectionStatus.AutoSize = True
        Me.lblConnectionStatus.BackColor = System.Drawing.Color.Transparent
        Me.lblConnectionStatus.Location = New System.Drawing.Point(309, 77)
        Me.lblConnectionStatus.Name = "lblConnectionStatus"
        Me.lblConnectionStatus.Size = New System.Drawing.Size(0, 15)
        Me.lblConnectionStatus.TabIndex = 2
        '
        'lblDNS
        '
        Me.lblDNS.AutoSize = True
        Me.lblDNS.BackColor = System.Drawing.Color.Transparent
        Me.lblDNS.Location = New System.Drawing.Point(46, 117)
        Me.lblDNS.Name = "lblDNS"
        Me.lblDNS.Size = New System.Drawing.Size(30, 15)
        Me.lblDNS.TabIndex = 3
        Me.lblDNS.Text = "DNS"
        '
        'cbDisableChangeIP
        '
        Me.cbDisableChangeIP.AutoSize = True
        Me.cbDisableChangeIP.BackColor = System.Drawing.Color.Transparent
        Me.cbDisableChangeIP.Location = New System.Drawing.Point(17, 185)
        Me.cbDisableChangeIP.Name = "cbDisableChangeIP"
        Me.cbDisableChangeIP.Size = New System.Drawing.Size(260, 19)
        Me.cbDisableChangeIP.TabIndex = 1
        Me.cbDisableChangeIP.Text = "cbDisableChangeIP"
        Me.cbDisableChangeIP.UseVisualStyleBackColor = True
        '
        'frmHostEditorPermitList
        '
        Me.AcceptButton = Me.btnXApply
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.CancelButton = Me.btnXCancel
        Me.ClientSize = New System.Drawing.Size(624, 418)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.PanelEx1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmHostEditorPermitList"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.PanelEx1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.gbNetwork.ResumeLayout(False)
        Me.gbNetwork.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents btnXApply As DevComponents.DotNetBar.ButtonX
    Friend WithEvents btnXRestore As DevComponents.DotNetBar.ButtonX
    Friend WithEvents PanelEx1 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents gbNetwork As System.Windows.Forms.GroupBox
    Friend WithEvents lblConnectionID As System.Windows.Forms.Label
    Friend WithEvents CBNIC As System.Windows.Forms.ComboBox
    Friend WithEvents lblConnectionStatus As System.Windows.Forms.Label
    Friend WithEvents lblDNS As System.Windows.Forms.Label
    Friend WithEvents cbDisableChangeIP As System.Windows.Forms.CheckBox
    Friend WithEvents btnXCancel As DevComponents.DotNetBar.ButtonX
    Friend WithEvents sbHelp As DevComponents.DotNetBar.Controls.SymbolBox
End Class
