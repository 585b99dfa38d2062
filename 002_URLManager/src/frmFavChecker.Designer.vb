<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFavChecker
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
        Me.components = New System.ComponentModel.Container()
        Me.TabCPIE11Property2 = New DevComponents.DotNetBar.TabControlPanel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.TimerFindText = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.sbToggle = New DevComponents.DotNetBar.Controls.SymbolBox()
        Me.cbSelectAll = New System.Windows.Forms.CheckBox()
        Me.btnxStartCheck = New DevComponents.DotNetBar.ButtonX()
        Me.tbxFind = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.btnxOpen = New DevComponents.DotNetBar.ButtonX()
        Me.btnxOptions = New DevComponents.DotNetBar.ButtonX()
        Me.btnxDelete = New DevComponents.DotNetBar.ButtonX()
        Me.SuperTabControl1 = New DevComponents.DotNetBar.SuperTabControl()
        Me.SuperTabControlPanel2 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.atEdgeBookmarks = New DevComponents.AdvTree.AdvTree()
        Me.chEdgeName = New DevComponents.AdvTree.ColumnHeader()
        Me.chEdgeUrl = New DevComponents.AdvTree.ColumnHeader()
        Me.chEdgeCreationDate = New DevComponents.AdvTree.ColumnHeader()
        Me.chEdgeType = New DevComponents.AdvTree.ColumnHeader()
        Me.chEdgeGuid = New DevComponents.AdvTree.ColumnHeader()
        Me.chEdgeID = New DevComponents.AdvTree.ColumnHeader()
        Me.chEdgeIP = New DevComponents.AdvTree.ColumnHeader()
        Me.chEdgeResponse = New DevComponents.AdvTree.ColumnHeader()
        Me.NodeConnector2 = New DevComponents.AdvTree.NodeConnector()
        Me.ElementStyle3 = New DevComponents.DotNetBar.ElementStyle()
        Me.ElementStyle4 = New DevComponents.DotNetBar.ElementStyle()
        Me.stiEdgeChromium = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel3 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.atChromeBookmarks = New DevComponents.AdvTree.AdvTree()
        Me.chChromeName = New DevComponents.AdvTree.ColumnHeader()
        Me.chChromeUrl = New DevComponents.AdvTree.ColumnHeader()
        Me.chChromeCreationDate = New DevComponents.AdvTree.ColumnHeader()
        Me.chChromeType = New DevComponents.AdvTree.ColumnHeader()
        Me.chChromeGuid = New DevComponents.AdvTree.ColumnHeader()
        Me.chChromeID = New DevComponents.AdvTree.ColumnHeader()
        Me.chChromeIP = New DevComponents.AdvTree.ColumnHeader()
        Me.chChromeResponse = New DevComponents.AdvTree.ColumnHeader()
        Me.NodeConnector3 = New DevComponents.AdvTree.NodeConnector()
        Me.ElementStyle5 = New DevComponents.DotNetBar.ElementStyle()
        Me.ElementStyle6 = New DevComponents.DotNetBar.ElementStyle()
        Me.stiChrome = New DevComponents.DotNetBar.SuperTabItem()
        Me.TabCPIE11Property2.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.SuperTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuperTabControl1.SuspendLayout()
        Me.SuperTabControlPanel2.SuspendLayout()
        CType(Me.atEdgeBookmarks, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuperTabControlPanel3.SuspendLayout()
        CType(Me.atChromeBookmarks, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.sbToggle)
        Me.Panel1.Controls.Add(Me.cbSelectAll)
        Me.Panel1.Controls.Add(Me.btnxStartCheck)
        Me.Panel1.Controls.Add(Me.tbxFind)
        Me.Panel1.Controls.Add(Me.btnxOpen)
        Me.Panel1.Controls.Add(Me.btnxOptions)
        Me.Panel1.Controls.Add(Me.btnxDelete)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 545)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(740, 45)
        Me.Panel1.TabIndex = 50
        '
        'sbToggle
        '
        Me.sbToggle.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.sbToggle.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.sbToggle.Cursor = System.Windows.Forms.Cursors.Hand
        Me.sbToggle.Location = New System.Drawing.Point(8, 8)
        Me.sbToggle.Name = "sbToggle"
        Me.sbToggle.Size = New System.Drawing.Size(28, 28)
        Me.sbToggle.Symbol = Global.Microsoft.VisualBasic.ChrW(58958)
        Me.sbToggle.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
        Me.sbToggle.TabIndex = 218
        '
        'cbSelectAll
        '
        Me.cbSelectAll.AutoSize = True
        Me.cbSelectAll.Location = New System.Drawing.Point(50, 13)
        Me.cbSelectAll.Name = "cbSelectAll"
        Me.cbSelectAll.Size = New System.Drawing.Size(74, 19)
        Me.cbSelectAll.TabIndex = 11
        Me.cbSelectAll.Text = "SelectAll"
        Me.cbSelectAll.UseVisualStyleBackColor = True
        '
        'btnxStartCheck
        '
        Me.btnxStartCheck.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnxStartCheck.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnxStartCheck.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.btnxStartCheck.Location = New System.Drawing.Point(645, 7)
        Me.btnxStartCheck.Name = "btnxStartCheck"
        Me.btnxStartCheck.Size = New System.Drawing.Size(86, 29)
        Me.btnxStartCheck.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnxStartCheck.TabIndex = 10
        Me.btnxStartCheck.Text = "Check"
        '
        'tbxFind
        '
        Me.tbxFind.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tbxFind.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.tbxFind.Border.Class = "TextBoxBorder"
        Me.tbxFind.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.tbxFind.ButtonCustom.Symbol = Global.Microsoft.VisualBasic.ChrW(61443)
        Me.tbxFind.ButtonCustom.SymbolColor = System.Drawing.Color.Green
        Me.tbxFind.ButtonCustom.Visible = True
        Me.tbxFind.DisabledBackColor = System.Drawing.Color.White
        Me.tbxFind.ForeColor = System.Drawing.Color.Black
        Me.tbxFind.Location = New System.Drawing.Point(134, 10)
        Me.tbxFind.Margin = New System.Windows.Forms.Padding(2)
        Me.tbxFind.Name = "tbxFind"
        Me.tbxFind.PreventEnterBeep = True
        Me.tbxFind.Size = New System.Drawing.Size(148, 23)
        Me.tbxFind.TabIndex = 6
        Me.tbxFind.WatermarkText = "Find"
        '
        'btnxOpen
        '
        Me.btnxOpen.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnxOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnxOpen.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.btnxOpen.Location = New System.Drawing.Point(461, 7)
        Me.btnxOpen.Name = "btnxOpen"
        Me.btnxOpen.Size = New System.Drawing.Size(86, 29)
        Me.btnxOpen.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnxOpen.TabIndex = 8
        Me.btnxOpen.Text = "Open"
        '
        'btnxOptions
        '
        Me.btnxOptions.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnxOptions.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnxOptions.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.btnxOptions.Location = New System.Drawing.Point(369, 7)
        Me.btnxOptions.Name = "btnxOptions"
        Me.btnxOptions.Size = New System.Drawing.Size(86, 29)
        Me.btnxOptions.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnxOptions.TabIndex = 7
        Me.btnxOptions.Text = "Options"
        '
        'btnxDelete
        '
        Me.btnxDelete.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnxDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnxDelete.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.btnxDelete.Location = New System.Drawing.Point(553, 7)
        Me.btnxDelete.Name = "btnxDelete"
        Me.btnxDelete.Size = New System.Drawing.Size(86, 29)
        Me.btnxDelete.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnxDelete.TabIndex = 9
        Me.btnxDelete.Text = "Delete"
        '
        'SuperTabControl1
        '
        '
        '
        '
        '
        '
        '
        Me.SuperTabControl1.ControlBox.CloseBox.Name = ""
        '
        '
        '
        Me.SuperTabControl1.ControlBox.MenuBox.Name = ""
        Me.SuperTabControl1.ControlBox.Name = ""
        Me.SuperTabControl1.ControlBox.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SuperTabControl1.ControlBox.MenuBox, Me.SuperTabControl1.ControlBox.CloseBox})
        Me.SuperTabControl1.ControlBox.Visible = False
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel2)
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel3)
        Me.SuperTabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControl1.Location = New System.Drawing.Point(0, 0)
        Me.SuperTabControl1.Name = "SuperTabControl1"
        Me.SuperTabControl1.ReorderTabsEnabled = True
        Me.SuperTabControl1.SelectedTabFont = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.SuperTabControl1.SelectedTabIndex = 0
        Me.SuperTabControl1.Size = New System.Drawing.Size(740, 545)
        Me.SuperTabControl1.TabFont = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.SuperTabControl1.TabIndex = 51
        Me.SuperTabControl1.Tabs.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.stiEdgeChromium, Me.stiChrome})
        '
        'SuperTabControlPanel2
        '
        Me.SuperTabControlPanel2.Controls.Add(Me.atEdgeBookmarks)
        Me.SuperTabControlPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel2.Location = New System.Drawing.Point(0, 40)
        Me.SuperTabControlPanel2.Name = "SuperTabControlPanel2"
        Me.SuperTabControlPanel2.Size = New System.Drawing.Size(740, 505)
        Me.SuperTabControlPanel2.TabIndex = 0
        Me.SuperTabControlPanel2.TabItem = Me.stiEdgeChromium
        '
        'atEdgeBookmarks
        '
        Me.atEdgeBookmarks.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline
        Me.atEdgeBookmarks.BackColor = System.Drawing.SystemColors.Window
        '
        '
        '
        Me.atEdgeBookmarks.BackgroundStyle.Class = "TreeBorderKey"
        Me.atEdgeBookmarks.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.atEdgeBookmarks.Columns.Add(Me.chEdgeName)
        Me.atEdgeBookmarks.Columns.Add(Me.chEdgeUrl)
        Me.atEdgeBookmarks.Columns.Add(Me.chEdgeCreationDate)
        Me.atEdgeBookmarks.Columns.Add(Me.chEdgeType)
        Me.atEdgeBookmarks.Columns.Add(Me.chEdgeGuid)
        Me.atEdgeBookmarks.Columns.Add(Me.chEdgeID)
        Me.atEdgeBookmarks.Columns.Add(Me.chEdgeIP)
        Me.atEdgeBookmarks.Columns.Add(Me.chEdgeResponse)
        Me.atEdgeBookmarks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.atEdgeBookmarks.DragDropEnabled = False
        Me.atEdgeBookmarks.DragDropNodeCopyEnabled = False
        Me.atEdgeBookmarks.GridColumnLines = False
        Me.atEdgeBookmarks.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.atEdgeBookmarks.Location = New System.Drawing.Point(0, 0)
        Me.atEdgeBookmarks.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.atEdgeBookmarks.Name = "atEdgeBookmarks"
        Me.atEdgeBookmarks.NodesConnector = Me.NodeConnector2
        Me.atEdgeBookmarks.NodeStyle = Me.ElementStyle3
        Me.atEdgeBookmarks.PathSeparator = ";"
        Me.atEdgeBookmarks.Size = New System.Drawing.Size(740, 505)
        Me.atEdgeBookmarks.Styles.Add(Me.ElementStyle3)
        Me.atEdgeBookmarks.Styles.Add(Me.ElementStyle4)
        Me.atEdgeBookmarks.TabIndex = 6
        '
        'chEdgeName
        '
        Me.chEdgeName.Name = "chEdgeName"
        Me.chEdgeName.Text = "Name"
        Me.chEdgeName.Width.Absolute = 250
        '
        'chEdgeUrl
        '
        Me.chEdgeUrl.Name = "chEdgeUrl"
        Me.chEdgeUrl.Text = "URL"
        Me.chEdgeUrl.Width.Absolute = 120
        '
        'chEdgeCreationDate
        '
        Me.chEdgeCreationDate.Name = "chEdgeCreationDate"
        Me.chEdgeCreationDate.Text = "Date Created"
        Me.chEdgeCreationDate.Width.Absolute = 130
        '
        'chEdgeType
        '
        Me.chEdgeType.Name = "chEdgeType"
        Me.chEdgeType.Text = "Type"
        Me.chEdgeType.Width.Absolute = 100
        '
        'chEdgeGuid
        '
        Me.chEdgeGuid.Name = "chEdgeGuid"
        Me.chEdgeGuid.Text = "Guid"
        Me.chEdgeGuid.Width.Absolute = 80
        '
        'chEdgeID
        '
        Me.chEdgeID.Name = "chEdgeID"
        Me.chEdgeID.Text = "ID"
        Me.chEdgeID.Width.Absolute = 70
        '
        'chEdgeIP
        '
        Me.chEdgeIP.Name = "chEdgeIP"
        Me.chEdgeIP.Text = "IP"
        Me.chEdgeIP.Width.Absolute = 80
        '
        'chEdgeResponse
        '
        Me.chEdgeResponse.Name = "chEdgeResponse"
        Me.chEdgeResponse.Text = "Response Time"
        Me.chEdgeResponse.Width.Absolute = 130
        '
        'NodeConnector2
        '
        Me.NodeConnector2.LineColor = System.Drawing.SystemColors.WindowText
        '
        'ElementStyle3
        '
        Me.ElementStyle3.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle3.Name = "ElementStyle3"
        Me.ElementStyle3.TextColor = System.Drawing.SystemColors.WindowText
        '
        'ElementStyle4
        '
        Me.ElementStyle4.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.ElementStyle4.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(138, Byte), Integer), CType(CType(168, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.ElementStyle4.BackColorGradientAngle = 90
        Me.ElementStyle4.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle4.BorderBottomWidth = 1
        Me.ElementStyle4.BorderColor = System.Drawing.Color.DarkGray
        Me.ElementStyle4.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle4.BorderLeftWidth = 1
        Me.ElementStyle4.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle4.BorderRightWidth = 1
        Me.ElementStyle4.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle4.BorderTopWidth = 1
        Me.ElementStyle4.CornerDiameter = 4
        Me.ElementStyle4.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle4.Description = "Blue"
        Me.ElementStyle4.Name = "TreeNodeStyleBlue"
        Me.ElementStyle4.PaddingBottom = 1
        Me.ElementStyle4.PaddingLeft = 1
        Me.ElementStyle4.PaddingRight = 1
        Me.ElementStyle4.PaddingTop = 1
        Me.ElementStyle4.TextColor = System.Drawing.Color.Black
        '
        'stiEdgeChromium
        '
        Me.stiEdgeChromium.AttachedControl = Me.SuperTabControlPanel2
        Me.stiEdgeChromium.GlobalItem = False
        Me.stiEdgeChromium.Name = "stiEdgeChromium"
        Me.stiEdgeChromium.Symbol = Global.Microsoft.VisualBasic.ChrW(58944)
        Me.stiEdgeChromium.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
        Me.stiEdgeChromium.Text = "Edge Chromium"
        '
        'SuperTabControlPanel3
        '
        Me.SuperTabControlPanel3.Controls.Add(Me.atChromeBookmarks)
        Me.SuperTabControlPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel3.Location = New System.Drawing.Point(0, 40)
        Me.SuperTabControlPanel3.Name = "SuperTabControlPanel3"
        Me.SuperTabControlPanel3.Size = New System.Drawing.Size(740, 505)
        Me.SuperTabControlPanel3.TabIndex = 0
        Me.SuperTabControlPanel3.TabItem = Me.stiChrome
        '
        'atChromeBookmarks
        '
        Me.atChromeBookmarks.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline
        Me.atChromeBookmarks.BackColor = System.Drawing.SystemColors.Window
        '
        '
        '
        Me.atChromeBookmarks.BackgroundStyle.Class = "TreeBorderKey"
        Me.atChromeBookmarks.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.atChromeBookmarks.Columns.Add(Me.chChromeName)
        Me.atChromeBookmarks.Columns.Add(Me.chChromeUrl)
        Me.atChromeBookmarks.Columns.Add(Me.chChromeCreationDate)
        Me.atChromeBookmarks.Columns.Add(Me.chChromeType)
        Me.atChromeBookmarks.Columns.Add(Me.chChromeGuid)
        Me.atChromeBookmarks.Columns.Add(Me.chChromeID)
        Me.atChromeBookmarks.Columns.Add(Me.chChromeIP)
        Me.atChromeBookmarks.Columns.Add(Me.chChromeResponse)
        Me.atChromeBookmarks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.atChromeBookmarks.DragDropEnabled = False
        Me.atChromeBookmarks.DragDropNodeCopyEnabled = False
        Me.atChromeBookmarks.GridColumnLines = False
        Me.atChromeBookmarks.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.atChromeBookmarks.Location = New System.Drawing.Point(0, 0)
        Me.atChromeBookmarks.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.atChromeBookmarks.Name = "atChromeBookmarks"
        Me.atChromeBookmarks.NodesConnector = Me.NodeConnector3
        Me.atChromeBookmarks.NodeStyle = Me.ElementStyle5
        Me.atChromeBookmarks.PathSeparator = ";"
        Me.atChromeBookmarks.Size = New System.Drawing.Size(740, 505)
        Me.atChromeBookmarks.Styles.Add(Me.ElementStyle5)
        Me.atChromeBookmarks.Styles.Add(Me.ElementStyle6)
        Me.atChromeBookmarks.TabIndex = 5
        '
        'chChromeName
        '
        Me.chChromeName.Name = "chChromeName"
        Me.chChromeName.Text = "Name"
        Me.chChromeName.Width.Absolute = 250
        '
        'chChromeUrl
        '
        Me.chChromeUrl.Name = "chChromeUrl"
        Me.chChromeUrl.Text = "URL"
        Me.chChromeUrl.Width.Absolute = 120
        '
        'chChromeCreationDate
        '
        Me.chChromeCreationDate.Name = "chChromeCreationDate"
        Me.chChromeCreationDate.Text = "Date Created"
        Me.chChromeCreationDate.Width.Absolute = 130
        '
        'chChromeType
        '
        Me.chChromeType.Name = "chChromeType"
        Me.chChromeType.Text = "Type"
        Me.chChromeType.Width.Absolute = 150
        '
        'chChromeGuid
        '
        Me.chChromeGuid.Name = "chChromeGuid"
        Me.chChromeGuid.Text = "Guid"
        Me.chChromeGuid.Width.Absolute = 80
        '
        'chChromeID
        '
        Me.chChromeID.Name = "chChromeID"
        Me.chChromeID.Text = "ID"
        Me.chChromeID.Width.Absolute = 70
        '
        'chChromeIP
        '
        Me.chChromeIP.Name = "chChromeIP"
        Me.chChromeIP.Text = "IP"
        Me.chChromeIP.Width.Absolute = 110
        '
        'chChromeResponse
        '
        Me.chChromeResponse.Name = "chChromeResponse"
        Me.chChromeResponse.Text = "Response Time"
        Me.chChromeResponse.Width.Absolute = 130
        '
        'NodeConnector3
        '
        Me.NodeConnector3.LineColor = System.Drawing.SystemColors.WindowText
        '
        'ElementStyle5
        '
        Me.ElementStyle5.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle5.Name = "ElementStyle5"
        Me.ElementStyle5.TextColor = System.Drawing.SystemColors.WindowText
        '
        'ElementStyle6
        '
        Me.ElementStyle6.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.ElementStyle6.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(138, Byte), Integer), CType(CType(168, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.ElementStyle6.BackColorGradientAngle = 90
        Me.ElementStyle6.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle6.BorderBottomWidth = 1
        Me.ElementStyle6.BorderColor = System.Drawing.Color.DarkGray
        Me.ElementStyle6.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle6.BorderLeftWidth = 1
        Me.ElementStyle6.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle6.BorderRightWidth = 1
        Me.ElementStyle6.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle6.BorderTopWidth = 1
        Me.ElementStyle6.CornerDiameter = 4
        Me.ElementStyle6.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle6.Description = "Blue"
        Me.ElementStyle6.Name = "TreeNodeStyleBlue"
        Me.ElementStyle6.PaddingBottom = 1
        Me.ElementStyle6.PaddingLeft = 1
        Me.ElementStyle6.PaddingRight = 1
        Me.ElementStyle6.PaddingTop = 1
        Me.ElementStyle6.TextColor = System.Drawing.Color.Black
        '
        'stiChrome
        '
        Me.stiChrome.AttachedControl = Me.SuperTabControlPanel3
        Me.stiChrome.GlobalItem = False
        Me.stiChrome.Name = "stiChrome"
        Me.stiChrome.Symbol = Global.Microsoft.VisualBasic.ChrW(59235)
        Me.stiChrome.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
        Me.stiChrome.Text = "Google Chrome"
        '
        'frmFavChecker
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(740, 590)
        Me.Controls.Add(Me.SuperTabControl1)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "frmFavChecker"
        Me.TabCPIE11Property2.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.SuperTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperTabControl1.ResumeLayout(False)
        Me.SuperTabControlPanel2.ResumeLayout(False)
        CType(Me.atEdgeBookmarks, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperTabControlPanel3.ResumeLayout(False)
        CType(Me.atChromeBookmarks, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TabCPIE11Property2 As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents Panel4 As Panel
    Friend WithEvents TimerFindText As Timer
    Friend WithEvents Panel1 As Panel
    Friend WithEvents btnxStartCheck As DevComponents.DotNetBar.ButtonX
    Private WithEvents tbxFind As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents btnxOpen As DevComponents.DotNetBar.ButtonX
    Friend WithEvents btnxOptions As DevComponents.DotNetBar.ButtonX
    Friend WithEvents btnxDelete As DevComponents.DotNetBar.ButtonX
    Friend WithEvents SuperTabControl1 As DevComponents.DotNetBar.SuperTabControl
    Friend WithEvents SuperTabControlPanel3 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents stiChrome As DevComponents.DotNetBar.SuperTabItem
    Private WithEvents atChromeBookmarks As DevComponents.AdvTree.AdvTree
    Private WithEvents chChromeName As DevComponents.AdvTree.ColumnHeader
    Private WithEvents chChromeUrl As DevComponents.AdvTree.ColumnHeader
    Private WithEvents chChromeType As DevComponents.AdvTree.ColumnHeader
    Private WithEvents chChromeGuid As DevComponents.AdvTree.ColumnHeader
    Private WithEvents chChromeID As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents NodeConnector3 As DevComponents.AdvTree.NodeConnector
    Friend WithEvents ElementStyle5 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents ElementStyle6 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents chChromeIP As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents chChromeResponse As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents cbSelectAll As CheckBox
    Friend WithEvents SuperTabControlPanel2 As DevComponents.DotNetBar.SuperTabControlPanel
    Private WithEvents atEdgeBookmarks As DevComponents.AdvTree.AdvTree
    Private WithEvents chEdgeName As DevComponents.AdvTree.ColumnHeader
    Private WithEvents chEdgeUrl As DevComponents.AdvTree.ColumnHeader
    Private WithEvents chEdgeType As DevComponents.AdvTree.ColumnHeader
    Private WithEvents chEdgeGuid As DevComponents.AdvTree.ColumnHeader
    Private WithEvents chEdgeID As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents chEdgeIP As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents chEdgeResponse As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents NodeConnector2 As DevComponents.AdvTree.NodeConnector
    Friend WithEvents ElementStyle3 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents ElementStyle4 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents stiEdgeChromium As DevComponents.DotNetBar.SuperTabItem
    Private WithEvents chEdgeCreationDate As DevComponents.AdvTree.ColumnHeader
    Private WithEvents chChromeCreationDate As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents sbToggle As DevComponents.DotNetBar.Controls.SymbolBox
End Class
