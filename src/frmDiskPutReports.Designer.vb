<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDiskPutReports
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDiskPutReports))
        Me.objStatusStrip = New System.Windows.Forms.StatusStrip()
        Me.objProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.lblMessageStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TxtFolder = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.CmbExcelTitle = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblPrevYMD = New System.Windows.Forms.Label()
        Me.objGrid = New System.Windows.Forms.DataGridView()
        Me.CmdStop = New System.Windows.Forms.Button()
        Me.CmdClose = New System.Windows.Forms.Button()
        Me.CmdExcel = New System.Windows.Forms.Button()
        Me.cmdGet = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.CmdUnCheckAll = New System.Windows.Forms.Button()
        Me.CmdCheckAll = New System.Windows.Forms.Button()
        Me.LstDrive = New System.Windows.Forms.CheckedListBox()
        Me.ChkPutDrive = New System.Windows.Forms.CheckBox()
        Me.cmdRef = New System.Windows.Forms.Button()
        Me.cmdOpen = New System.Windows.Forms.Button()
        Me.objToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label5 = New System.Windows.Forms.Label()
        Me.objStatusStrip.SuspendLayout()
        CType(Me.objGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'objStatusStrip
        '
        Me.objStatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.objProgressBar, Me.lblMessageStatus})
        Me.objStatusStrip.Location = New System.Drawing.Point(0, 291)
        Me.objStatusStrip.Name = "objStatusStrip"
        Me.objStatusStrip.Size = New System.Drawing.Size(438, 22)
        Me.objStatusStrip.TabIndex = 0
        Me.objStatusStrip.Text = "StatusStrip1"
        '
        'objProgressBar
        '
        Me.objProgressBar.Name = "objProgressBar"
        Me.objProgressBar.Size = New System.Drawing.Size(100, 16)
        '
        'lblMessageStatus
        '
        Me.lblMessageStatus.BackColor = System.Drawing.Color.Green
        Me.lblMessageStatus.ForeColor = System.Drawing.Color.White
        Me.lblMessageStatus.Name = "lblMessageStatus"
        Me.lblMessageStatus.Size = New System.Drawing.Size(12, 17)
        Me.lblMessageStatus.Text = "-"
        '
        'TxtFolder
        '
        Me.TxtFolder.BackColor = System.Drawing.Color.Navy
        Me.TxtFolder.ForeColor = System.Drawing.Color.White
        Me.TxtFolder.Location = New System.Drawing.Point(12, 112)
        Me.TxtFolder.Multiline = True
        Me.TxtFolder.Name = "TxtFolder"
        Me.TxtFolder.ReadOnly = True
        Me.TxtFolder.Size = New System.Drawing.Size(370, 36)
        Me.TxtFolder.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 97)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(146, 12)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "調査結果ファイル格納フォルダ"
        '
        'lblMessage
        '
        Me.lblMessage.BackColor = System.Drawing.Color.Yellow
        Me.lblMessage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMessage.ForeColor = System.Drawing.Color.Blue
        Me.lblMessage.Location = New System.Drawing.Point(218, 216)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(220, 26)
        Me.lblMessage.TabIndex = 107
        Me.lblMessage.Text = "処理中です..."
        Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CmbExcelTitle
        '
        Me.CmbExcelTitle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbExcelTitle.FormattingEnabled = True
        Me.CmbExcelTitle.Location = New System.Drawing.Point(125, 25)
        Me.CmbExcelTitle.Name = "CmbExcelTitle"
        Me.CmbExcelTitle.Size = New System.Drawing.Size(195, 20)
        Me.CmbExcelTitle.TabIndex = 108
        Me.CmbExcelTitle.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(80, 29)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(42, 12)
        Me.Label2.TabIndex = 109
        Me.Label2.Text = "レポート"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(80, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(41, 12)
        Me.Label3.TabIndex = 110
        Me.Label3.Text = "取込日"
        '
        'lblPrevYMD
        '
        Me.lblPrevYMD.BackColor = System.Drawing.Color.Green
        Me.lblPrevYMD.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPrevYMD.ForeColor = System.Drawing.Color.White
        Me.lblPrevYMD.Location = New System.Drawing.Point(125, 5)
        Me.lblPrevYMD.Name = "lblPrevYMD"
        Me.lblPrevYMD.Size = New System.Drawing.Size(195, 17)
        Me.lblPrevYMD.TabIndex = 111
        Me.lblPrevYMD.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'objGrid
        '
        Me.objGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.objGrid.Location = New System.Drawing.Point(326, 30)
        Me.objGrid.Name = "objGrid"
        Me.objGrid.RowTemplate.Height = 21
        Me.objGrid.Size = New System.Drawing.Size(34, 28)
        Me.objGrid.TabIndex = 112
        '
        'CmdStop
        '
        Me.CmdStop.Image = My.Resources.Resources.audiodev_1
        Me.CmdStop.Location = New System.Drawing.Point(350, 68)
        Me.CmdStop.Name = "CmdStop"
        Me.CmdStop.Size = New System.Drawing.Size(47, 40)
        Me.CmdStop.TabIndex = 113
        Me.CmdStop.TabStop = False
        Me.CmdStop.UseVisualStyleBackColor = True
        '
        'CmdClose
        '
        Me.CmdClose.BackColor = System.Drawing.Color.Silver
        Me.CmdClose.Location = New System.Drawing.Point(384, 3)
        Me.CmdClose.Name = "CmdClose"
        Me.CmdClose.Size = New System.Drawing.Size(48, 42)
        Me.CmdClose.TabIndex = 3
        Me.CmdClose.TabStop = False
        Me.CmdClose.Text = "閉じる"
        Me.CmdClose.UseVisualStyleBackColor = False
        '
        'CmdExcel
        '
        Me.CmdExcel.Image = My.Resources.Resources.EXCEL_0
        Me.CmdExcel.Location = New System.Drawing.Point(326, 3)
        Me.CmdExcel.Name = "CmdExcel"
        Me.CmdExcel.Size = New System.Drawing.Size(48, 42)
        Me.CmdExcel.TabIndex = 2
        Me.CmdExcel.TabStop = False
        Me.objToolTip.SetToolTip(Me.CmdExcel, "Excel出力")
        Me.CmdExcel.UseVisualStyleBackColor = True
        '
        'cmdGet
        '
        Me.cmdGet.Image = My.Resources.Resources.accessibilitycpl_2
        Me.cmdGet.Location = New System.Drawing.Point(12, 3)
        Me.cmdGet.Name = "cmdGet"
        Me.cmdGet.Size = New System.Drawing.Size(48, 42)
        Me.cmdGet.TabIndex = 1
        Me.cmdGet.TabStop = False
        Me.objToolTip.SetToolTip(Me.cmdGet, "ファイルの取り込み")
        Me.cmdGet.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.Maroon
        Me.Label4.Location = New System.Drawing.Point(15, 273)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(379, 12)
        Me.Label4.TabIndex = 114
        Me.Label4.Text = "※　ファイル名は、<コンピュータ名>aldafenDiskSpace_<YYYYMMDD>.csv の形式" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'CmdUnCheckAll
        '
        Me.CmdUnCheckAll.BackColor = System.Drawing.SystemColors.Control
        Me.CmdUnCheckAll.Location = New System.Drawing.Point(106, 152)
        Me.CmdUnCheckAll.Name = "CmdUnCheckAll"
        Me.CmdUnCheckAll.Size = New System.Drawing.Size(88, 23)
        Me.CmdUnCheckAll.TabIndex = 117
        Me.CmdUnCheckAll.TabStop = False
        Me.CmdUnCheckAll.Text = "Un Check All"
        Me.CmdUnCheckAll.UseVisualStyleBackColor = False
        '
        'CmdCheckAll
        '
        Me.CmdCheckAll.BackColor = System.Drawing.SystemColors.Control
        Me.CmdCheckAll.Location = New System.Drawing.Point(12, 152)
        Me.CmdCheckAll.Name = "CmdCheckAll"
        Me.CmdCheckAll.Size = New System.Drawing.Size(88, 23)
        Me.CmdCheckAll.TabIndex = 116
        Me.CmdCheckAll.TabStop = False
        Me.CmdCheckAll.Text = "Check All"
        Me.CmdCheckAll.UseVisualStyleBackColor = False
        '
        'LstDrive
        '
        Me.LstDrive.ColumnWidth = 80
        Me.LstDrive.FormattingEnabled = True
        Me.LstDrive.Location = New System.Drawing.Point(12, 179)
        Me.LstDrive.MultiColumn = True
        Me.LstDrive.Name = "LstDrive"
        Me.LstDrive.Size = New System.Drawing.Size(414, 88)
        Me.LstDrive.TabIndex = 115
        Me.LstDrive.TabStop = False
        '
        'ChkPutDrive
        '
        Me.ChkPutDrive.AutoSize = True
        Me.ChkPutDrive.Location = New System.Drawing.Point(125, 51)
        Me.ChkPutDrive.Name = "ChkPutDrive"
        Me.ChkPutDrive.Size = New System.Drawing.Size(128, 16)
        Me.ChkPutDrive.TabIndex = 118
        Me.ChkPutDrive.Text = "選択ドライブのみ出力"
        Me.ChkPutDrive.UseVisualStyleBackColor = True
        '
        'cmdRef
        '
        Me.cmdRef.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRef.Location = New System.Drawing.Point(384, 109)
        Me.cmdRef.Name = "cmdRef"
        Me.cmdRef.Size = New System.Drawing.Size(48, 21)
        Me.cmdRef.TabIndex = 119
        Me.cmdRef.TabStop = False
        Me.cmdRef.Text = "参照"
        Me.cmdRef.UseVisualStyleBackColor = False
        '
        'cmdOpen
        '
        Me.cmdOpen.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOpen.Location = New System.Drawing.Point(384, 130)
        Me.cmdOpen.Name = "cmdOpen"
        Me.cmdOpen.Size = New System.Drawing.Size(48, 21)
        Me.cmdOpen.TabIndex = 120
        Me.cmdOpen.TabStop = False
        Me.cmdOpen.Text = "開く"
        Me.cmdOpen.UseVisualStyleBackColor = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.Green
        Me.Label5.Location = New System.Drawing.Point(126, 74)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(137, 12)
        Me.Label5.TabIndex = 121
        Me.Label5.Text = "※　月別は使用容量・最大"
        '
        'frmDiskPutReports
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(438, 313)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cmdOpen)
        Me.Controls.Add(Me.cmdRef)
        Me.Controls.Add(Me.ChkPutDrive)
        Me.Controls.Add(Me.CmdUnCheckAll)
        Me.Controls.Add(Me.CmdCheckAll)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.CmdStop)
        Me.Controls.Add(Me.objGrid)
        Me.Controls.Add(Me.lblPrevYMD)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.CmbExcelTitle)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TxtFolder)
        Me.Controls.Add(Me.CmdClose)
        Me.Controls.Add(Me.CmdExcel)
        Me.Controls.Add(Me.cmdGet)
        Me.Controls.Add(Me.objStatusStrip)
        Me.Controls.Add(Me.LstDrive)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDiskPutReports"
        Me.Text = "aldafenDiskPutReports"
        Me.objStatusStrip.ResumeLayout(False)
        Me.objStatusStrip.PerformLayout()
        CType(Me.objGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents objStatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents lblMessageStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents objProgressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents cmdGet As System.Windows.Forms.Button
    Friend WithEvents CmdExcel As System.Windows.Forms.Button
    Friend WithEvents CmdClose As System.Windows.Forms.Button
    Friend WithEvents TxtFolder As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents CmbExcelTitle As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblPrevYMD As System.Windows.Forms.Label
    Friend WithEvents objGrid As System.Windows.Forms.DataGridView
    Friend WithEvents CmdStop As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents CmdUnCheckAll As System.Windows.Forms.Button
    Friend WithEvents CmdCheckAll As System.Windows.Forms.Button
    Friend WithEvents LstDrive As System.Windows.Forms.CheckedListBox
    Friend WithEvents ChkPutDrive As System.Windows.Forms.CheckBox
    Friend WithEvents cmdRef As System.Windows.Forms.Button
    Friend WithEvents cmdOpen As System.Windows.Forms.Button
    Friend WithEvents objToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents Label5 As System.Windows.Forms.Label

End Class
