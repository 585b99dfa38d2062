<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmHostEditor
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
        Me.components = New System.ComponentModel.Container()
        Me.TimerFindText = New System.Windows.Forms.Timer(Me.components)
        Me.atHostEditor = New DevComponents.AdvTree.AdvTree()
        Me.chHost = New DevComponents.AdvTree.ColumnHeader()
        Me.chIP = New DevComponents.AdvTree.ColumnHeader()
        Me.chComments = New DevComponents.AdvTree.ColumnHeader()
        Me.chStatus = New DevComponents.AdvTree.ColumnHeader()
        Me.NodeConnector1 = New DevComponents.AdvTree.NodeConnector()
        Me.ElementStyle1 = New DevComponents.DotNetBar.ElementStyle()
        Me.ElementStyle2 = New DevComponents.DotNetBar.ElementStyle()
        Me.ipHost = New DevComponents.DotNetBar.ItemPanel()
        Me.btnXPermit = New DevComponents.DotNetBar.ButtonX()
        Me.tbxFind = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.sbHelp = New DevComponents.DotNetBar.Controls.SymbolBox()
        Me.biAddHost = New DevComponents.DotNetBar.ButtonItem()
        Me.biAddPermitted = New DevComponents.DotNetBar.ButtonItem()
        Me.biAddBlocked = New DevComponents.DotNetBar.ButtonItem()
        Me.biEdit = New DevComponents.DotNetBar.ButtonItem()
        Me.biEditHost = New DevComponents.DotNetBar.ButtonItem()
        Me.biEditComments = New DevComponents.DotNetBar.ButtonItem()
        Me.biEnableDisable = New DevComponents.DotNetBar.ButtonItem()
        Me.biRemove = New DevComponents.DotNetBar.ButtonItem()
        Me.biSave = New DevComponents.DotNetBar.ButtonItem()
        Me.biBlock = New DevComponents.DotNetBar.ButtonItem()
        Me.biResolve = New DevComponents.DotNetBar.ButtonItem()
        Me.biVerify = New DevComponents.DotNetBar.ButtonItem()
        Me.biVerifySelected = New DevComponents.DotNetBar.ButtonItem()
        Me.biVerifyAll = New DevComponents.DotNetBar.ButtonItem()
        Me.biOpenHost = New DevComponents.DotNetBar.ButtonItem()
        Me.biBackup = New DevComponents.DotNetBar.ButtonItem()
        Me.biRestore = New DevComponents.DotNetBar.ButtonItem()
        Me.biHostsFile = New DevComponents.DotNetBar.ButtonItem()
        Me.ControlContainerItem1 = New DevComponents.DotNetBar.ControlContainerItem()
        Me.ControlContainerItem2 = New DevComponents.DotNetBar.ControlContainerItem()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        CType(Me.atHostEditor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ipHost.SuspendLayout()
        Me.SuspendLayout()
        '
        'TimerFindText
        '
        '
        'atHostEditor
        '
        Me.atHostEditor.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline
        Me.atHostEditor.BackColor = System.Drawing.SystemColors.Window
        Me.atHostEditor.BackgroundStyle.Class = "TreeBorderKey"
        Me.atHostEditor.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.atHostEditor.Columns.Add(Me.chHost)
        Me.atHostEditor.Columns.Add(Me.chIP)
        Me.atHostEditor.Columns.Add(Me.chComments)
        Me.atHostEditor.Columns.Add(Me.chStatus)
        Me.atHostEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.atHostEditor.DoubleClickTogglesNode = False
        Me.atHostEditor.DragDropEnabled = False
        Me.atHostEditor.DragDropNodeCopyEnabled = False
        Me.atHostEditor.ExpandWidth = 0
        Me.atHostEditor.GridColumnLines = False
        Me.atHostEditor.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.atHostEditor.Location = New System.Drawing.Point(0, 0)
        Me.atHostEditor.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.atHostEditor.Name = "atHostEditor"
        Me.atHostEditor.NodesConnector = Me.NodeConnector1
        Me.atHostEditor.NodeStyle = Me.ElementStyle1
        Me.atHostEditor.PathSeparator = ";"
        Me.atHostEditor.Size = New System.Drawing.Size(740, 590)
        Me.atHostEditor.Styles.Add(Me.ElementStyle1)
        Me.atHostEditor.Styles.Add(Me.ElementStyle2)
        Me.atHostEditor.TabIndex = 1
        '
        'chHost
        '
        Me.chHost.Name = "chHost"
        Me.chHost.Text = "稱號"
        Me.chHost.Width.Absolute = 150
        '
        'chIP
        '
        Me.chIP.Name = "chIP"
        Me.chIP.Text = "IP"
        Me.chIP.Width.Absolute = 100
        '
        'chComments
        '
        Me.chComments.Name = "chComments"
        Me.chComments.Text = "註釋"
        Me.chComments.Width.Absolute = 130
        '
        'chStatus
        '
        Me.chStatus.Name = "chStatus"
        Me.chStatus.Text = "狀態"
        Me.chStatus.Width.Absolute = 100
        '
        'NodeConnector1
        '
        Me.NodeConnector1.LineColor = System.Drawing.SystemColors.WindowText
        '
        'ElementStyle1
        '
        Me.ElementStyle1.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle1.Name = "ElementStyle1"
        Me.ElementStyle1.TextColor = System.Drawing.SystemColors.WindowText
        '
        'ElementStyle2
        '
        Me.ElementStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.ElementStyle2.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(138, Byte), Integer), CType(CType(168, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.ElementStyle2.BackColorGradientAngle = 90
        Me.ElementStyle2.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle2.BorderBottomWidth = 1
        Me.ElementStyle2.BorderColor = System.Drawing.Color.DarkGray
        Me.ElementStyle2.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle2.BorderLeftWidth = 1
        Me.ElementStyle2.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle2.BorderRightWidth = 1
        Me.ElementStyle2.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ElementStyle2.BorderTopWidth = 1
        Me.ElementStyle2.CornerDiameter = 4
        Me.ElementStyle2.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle2.Description = "Shadowed"
        Me.ElementStyle2.Name = "ElementStyle2"
        Me.ElementStyle2.PaddingBottom = 1
        Me.ElementStyle2.PaddingLeft = 1
        Me.ElementStyle2.PaddingRight = 1
        Me.ElementStyle2.PaddingTop = 1
        Me.ElementStyle2.TextColor = System.Drawing.Color.Black
        '
        'ipHost
        '
        Me.ipHost.AutoScroll = True
        Me.ipHost.BackgroundStyle.Class = "PanelDockContainerSelected"
        Me.ipHost.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ipHost.ContainerControlProcessDialogKey = True
        Me.ipHost.Controls.Add(Me.btnXPermit)
        Me.ipHost.Controls.Add(Me.tbxFind)
        Me.ipHost.Controls.Add(Me.sbHelp)
        Me.ipHost.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.ipHost.Dock = System.Windows.Forms.DockStyle.Right
        Me.ipHost.DragDropSupport = True
        Me.ipHost.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.biAddHost, Me.biEdit, Me.biEnableDisable, Me.biRemove, Me.biSave, Me.biBlock, Me.biResolve, Me.biVerify, Me.biOpenHost, Me.biBackup, Me.biRestore, Me.biHostsFile, Me.ControlContainerItem1, Me.ControlContainerItem2})
        Me.ipHost.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ipHost.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ipHost.Location = New System.Drawing.Point(529, 0)
        Me.ipHost.Name = "ipHost"
        Me.ipHost.ReserveLeftSpace = False
        Me.ipHost.Size = New System.Drawing.Size(211, 590)
        Me.ipHost.TabIndex = 2
        '
        'btnXPermit
        '
        Me.btnXPermit.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnXPermit.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.btnXPermit.Location = New System.Drawing.Point(48, 527)
        Me.btnXPermit.Name = "btnXPermit"
        Me.btnXPermit.Size = New System.Drawing.Size(118, 30)
        Me.btnXPermit.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnXPermit.TabIndex = 1
        Me.btnXPermit.Text = "白名單..."
        '
        'tbxFind
        '
        Me.tbxFind.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.tbxFind.Border.Class = "TextBoxBorder"
        Me.tbxFind.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.tbxFind.ButtonCustom.Enabled = False
        Me.tbxFind.ButtonCustom.Symbol = ""
        Me.tbxFind.ButtonCustom.SymbolColor = System.Drawing.Color.Green
        Me.tbxFind.ButtonCustom.Visible = True
        Me.tbxFind.DisabledBackColor = System.Drawing.Color.White
        Me.tbxFind.ForeColor = System.Drawing.Color.Black
        Me.tbxFind.Location = New System.Drawing.Point(4, 400)
        Me.tbxFind.Margin = New System.Windows.Forms.Padding(2)
        Me.tbxFind.Name = "tbxFind"
        Me.tbxFind.PreventEnterBeep = True
        Me.tbxFind.Size = New System.Drawing.Size(148, 23)
        Me.tbxFind.TabIndex = 0
        Me.tbxFind.WatermarkText = "搜索詞..."
        '
        'sbHelp
        '
        Me.sbHelp.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.sbHelp.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.sbHelp.Location = New System.Drawing.Point(4, 426)
        Me.sbHelp.Name = "sbHelp"
        Me.sbHelp.Size = New System.Drawing.Size(28, 28)
        Me.sbHelp.Symbol = ""
        Me.sbHelp.TabIndex = 115
        '
        'biAddHost
        '
        Me.biAddHost.AutoExpandOnClick = True
        Me.biAddHost.BeginGroup = True
        Me.biAddHost.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.biAddHost.Name = "biAddHost"
        Me.biAddHost.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.biAddPermitted, Me.biAddBlocked})
        Me.biAddHost.Symbol = ""
        Me.biAddHost.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
        Me.biAddHost.Text = "&增加"
        '
        'biAddPermitted
        '
        Me.biAddPermitted.Name = "biAddPermitted"
        Me.biAddPermitted.Symbol = ""
        Me.biAddPermitted.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
        Me.biAddPermitted.SymbolSize = 16.0!
        Me.biAddPermitted.Text = "允许"
        '
        'biAddBlocked
        '
        Me.biAddBlocked.BeginGroup = True
        Me.biAddBlocked.Name = "biAddBlocked"
        Me.biAddBlocked.Symbol = ""
        Me.biAddBlocked.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
        Me.biAddBlocked.SymbolSize = 16.0!
        Me.biAddBlocked.Text = "阻止"
        '
        'biEdit
        '
        Me.biEdit.AutoExpandOnClick = True
        Me.biEdit.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.biEdit.Name = "biEdit"
        Me.biEdit.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.biEditHost, Me.biEditComments})
        Me.biEdit.Symbol = ""
        Me.biEdit.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
        Me.biEdit.Text = "&編輯"
        '
        'biEditHost
        '
        Me.biEditHost.Name = "biEditHost"
        Me.biEditHost.Symbol = ""
        Me.biEditHost.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
        Me.biEditHost.SymbolSize = 16.0!
        Me.biEditHost.Text = "稱號"
        '
        'biEditComments
        '
        Me.biEditComments.Name = "biEditComments"
        Me.biEditComments.Symbol = ""
        Me.biEditComments.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
        Me.biEditComments.SymbolSize = 16.0!
        Me.biEditComments.Text = "註釋"
        '
        'biEnableDisable
        '
        Me.biEnableDisable.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.biEnableDisable.Name = "biEnableDisable"
        Me.biEnableDisable.Symbol = ""
        Me.biEnableDisable.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
        Me.biEnableDisable.Text = "啟用"
        '
        'biRemove
        '
        Me.biRemove.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.biRemove.Name = "biRemove"
        Me.biRemove.Symbol = ""
        Me.biRemove.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
        Me.biRemove.Text = "移除"
        '
        'biSave
        '
        Me.biSave.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.biSave.Name = "biSave"
        Me.biSave.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlS)
        Me.biSave.Symbol = ""
        Me.biSave.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
        Me.biSave.Text = "新增如貼貼"
        '
        'biBlock
        '
        Me.biBlock.BeginGroup = True
        Me.biBlock.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.biBlock.Name = "biBlock"
        Me.biBlock.Symbol = ""
        Me.biBlock.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
        Me.biBlock.Text = "阻止"
        '
        'biResolve
        '
        Me.biResolve.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.biResolve.Name = "biResolve"
        Me.biResolve.Symbol = ""
        Me.biResolve.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
        Me.biResolve.Text = "解決"
        '
        'biVerify
        '
        Me.biVerify.AutoExpandOnClick = True
        Me.biVerify.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.biVerify.Name = "biVerify"
        Me.biVerify.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.biVerifySelected, Me.biVerifyAll})
        Me.biVerify.Symbol = ""
        Me.biVerify.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
        Me.biVerify.Text = "驗證"
        '
        'biVerifySelected
        '
        Me.biVerifySelected.Name = "biVerifySelected"
        Me.biVerifySelected.Symbol = ""
        Me.biVerifySelected.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
        Me.biVerifySelected.SymbolSize = 16.0!
        Me.biVerifySelected.Text = "所選"
        '
        'biVerifyAll
        '
        Me.biVerifyAll.Name = "biVerifyAll"
        Me.biVerifyAll.Symbol = ""
        Me.biVerifyAll.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
        Me.biVerifyAll.SymbolSize = 16.0!
        Me.biVerifyAll.Text = "全部"
        '
        'biOpenHost
        '
        Me.biOpenHost.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.biOpenHost.Name = "biOpenHost"
        Me.biOpenHost.Symbol = ""
        Me.biOpenHost.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
        Me.biOpenHost.Text = "開啟所選"
        '
        'biBackup
        '
        Me.biBackup.BeginGroup = True
        Me.biBackup.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.biBackup.Name = "biBackup"
        Me.biBackup.Symbol = ""
        Me.biBackup.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
        Me.biBackup.Text = "備份到&磁碟..."
        '
        'biRestore
        '
        Me.biRestore.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.biRestore.Name = "biRestore"
        Me.biRestore.Symbol = ""
        Me.biRestore.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
        Me.biRestore.Text = "從磁碟&恢復..."
        '
        'biHostsFile
        '
        Me.biHostsFile.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.biHostsFile.Name = "biHostsFile"
        Me.biHostsFile.Symbol = ""
        Me.biHostsFile.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
        Me.biHostsFile.Text = "訪問檔案主機"
        '
        'ControlContainerItem1
        '
        Me.ControlContainerItem1.AllowItemResize = False
        Me.ControlContainerItem1.BeginGroup = True
        Me.ControlContainerItem1.Control = Me.tbxFind
        Me.ControlContainerItem1.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ControlContainerItem1.Name = "ControlContainerItem1"
        '
        'ControlContainerItem2
        '
        Me.ControlContainerItem2.AllowItemResize = False
        Me.ControlContainerItem2.Control = Me.sbHelp
        Me.ControlContainerItem2.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ControlContainerItem2.Name = "ControlContainerItem2"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "Hosts.bak"
        '
        'frmHostEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(740, 590)
        Me.Controls.Add(Me.ipHost)
        Me.Controls.Add(Me.atHostEditor)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.MaximizeBox = False
        Me.Name = "frmHostEditor"
        CType(Me.atHostEditor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ipHost.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TimerFindText As Timer
    Friend WithEvents atHostEditor As DevComponents.AdvTree.AdvTree
    Friend WithEvents chHost As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents chIP As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents chStatus As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents NodeConnector1 As DevComponents.AdvTree.NodeConnector
    Friend WithEvents ElementStyle1 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents ElementStyle2 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents ipHost As DevComponents.DotNetBar.ItemPanel
    Friend WithEvents btnXPermit As DevComponents.DotNetBar.ButtonX
    Friend WithEvents biAddHost As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biAddPermitted As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biAddBlocked As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biOpenHost As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biVerify As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biVerifySelected As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biVerifyAll As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biEdit As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biRemove As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biSave As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ControlContainerItem1 As DevComponents.DotNetBar.ControlContainerItem
    Friend WithEvents ControlContainerItem2 As DevComponents.DotNetBar.ControlContainerItem
    Friend WithEvents biEditHost As DevComponents.DotNetBar.ButtonItem
    Private WithEvents tbxFind As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents biHostsFile As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents sbHelp As DevComponents.DotNetBar.Controls.SymbolBox
    Friend WithEvents chComments As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents biEditComments As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biEnableDisable As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biBlock As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biResolve As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biBackup As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents biRestore As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
End Class
