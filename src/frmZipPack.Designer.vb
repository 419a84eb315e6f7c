<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmZipPack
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmZipPack))
        Me.CmdStart = New System.Windows.Forms.Button()
        Me.CmdClose = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblTempPath = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.CmbLhaFile = New System.Windows.Forms.ComboBox()
        Me.TxtPathTemp = New System.Windows.Forms.TextBox()
        Me.TxtPathPut = New System.Windows.Forms.TextBox()
        Me.LstFile = New System.Windows.Forms.ListBox()
        Me.objMenuPopUp = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.objMenuOpenFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.objMenuDel = New System.Windows.Forms.ToolStripMenuItem()
        Me.objMenuDelAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.CmdRefPut = New System.Windows.Forms.Button()
        Me.CmdRefTemp = New System.Windows.Forms.Button()
        Me.LstCopy = New System.Windows.Forms.ListBox()
        Me.LstLog = New System.Windows.Forms.ListBox()
        Me.CmdTemp = New System.Windows.Forms.Button()
        Me.objToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.CmdCloseLog = New System.Windows.Forms.Button()
        Me.CmdDelList = New System.Windows.Forms.Button()
        Me.CmdAddnew = New System.Windows.Forms.Button()
        Me.CmdPathOpenPut = New System.Windows.Forms.Button()
        Me.CmdStartAll = New System.Windows.Forms.Button()
        Me.ChkUpper = New System.Windows.Forms.CheckBox()
        Me.txtURL = New System.Windows.Forms.TextBox()
        Me.CmdURL = New System.Windows.Forms.Button()
        Me.ChkHistory = New System.Windows.Forms.CheckBox()
        Me.rdoLha = New System.Windows.Forms.RadioButton()
        Me.rdoZip = New System.Windows.Forms.RadioButton()
        Me.CmdURL2 = New System.Windows.Forms.Button()
        Me.txtURL2 = New System.Windows.Forms.TextBox()
        Me.objStatus = New System.Windows.Forms.StatusStrip()
        Me.lblMessageStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ChkPDFConvert = New System.Windows.Forms.CheckBox()
        Me.ChkPDFCopy = New System.Windows.Forms.CheckBox()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.ChkPPt = New System.Windows.Forms.CheckBox()
        Me.chkFolderOK = New System.Windows.Forms.CheckBox()
        Me.objMenuPopUp.SuspendLayout()
        Me.objStatus.SuspendLayout()
        Me.SuspendLayout()
        '
        'CmdStart
        '
        Me.CmdStart.Image = CType(resources.GetObject("CmdStart.Image"), System.Drawing.Image)
        Me.CmdStart.Location = New System.Drawing.Point(431, 7)
        Me.CmdStart.Name = "CmdStart"
        Me.CmdStart.Size = New System.Drawing.Size(43, 43)
        Me.CmdStart.TabIndex = 0
        Me.CmdStart.TabStop = False
        Me.objToolTip.SetToolTip(Me.CmdStart, "圧縮の開始")
        Me.CmdStart.UseVisualStyleBackColor = True
        '
        'CmdClose
        '
        Me.CmdClose.Image = CType(resources.GetObject("CmdClose.Image"), System.Drawing.Image)
        Me.CmdClose.Location = New System.Drawing.Point(524, 7)
        Me.CmdClose.Name = "CmdClose"
        Me.CmdClose.Size = New System.Drawing.Size(43, 43)
        Me.CmdClose.TabIndex = 1
        Me.CmdClose.TabStop = False
        Me.objToolTip.SetToolTip(Me.CmdClose, "終わります。")
        Me.CmdClose.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(10, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(83, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "圧縮ファイル名"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(118, 53)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(247, 12)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "※　圧縮ファイルには、フォルダ名は付与されません。"
        '
        'lblTempPath
        '
        Me.lblTempPath.AutoSize = True
        Me.lblTempPath.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTempPath.Location = New System.Drawing.Point(10, 157)
        Me.lblTempPath.Name = "lblTempPath"
        Me.lblTempPath.Size = New System.Drawing.Size(110, 13)
        Me.lblTempPath.TabIndex = 4
        Me.lblTempPath.Text = "一時保管フォルダ名"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(11, 181)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(97, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "出力先フォルダ名"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(12, 203)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(97, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "圧縮ファイルリスト"
        '
        'CmbLhaFile
        '
        Me.CmbLhaFile.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CmbLhaFile.FormattingEnabled = True
        Me.CmbLhaFile.Location = New System.Drawing.Point(116, 9)
        Me.CmbLhaFile.Name = "CmbLhaFile"
        Me.CmbLhaFile.Size = New System.Drawing.Size(249, 21)
        Me.CmbLhaFile.Sorted = True
        Me.CmbLhaFile.TabIndex = 7
        Me.objToolTip.SetToolTip(Me.CmbLhaFile, "圧縮ファイル名の指定(処理後リストに追加されます)")
        '
        'TxtPathTemp
        '
        Me.TxtPathTemp.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TxtPathTemp.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtPathTemp.ForeColor = System.Drawing.Color.White
        Me.TxtPathTemp.Location = New System.Drawing.Point(116, 154)
        Me.TxtPathTemp.Name = "TxtPathTemp"
        Me.TxtPathTemp.ReadOnly = True
        Me.TxtPathTemp.Size = New System.Drawing.Size(358, 20)
        Me.TxtPathTemp.TabIndex = 8
        Me.TxtPathTemp.TabStop = False
        '
        'TxtPathPut
        '
        Me.TxtPathPut.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TxtPathPut.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtPathPut.ForeColor = System.Drawing.Color.White
        Me.TxtPathPut.Location = New System.Drawing.Point(116, 178)
        Me.TxtPathPut.Name = "TxtPathPut"
        Me.TxtPathPut.ReadOnly = True
        Me.TxtPathPut.Size = New System.Drawing.Size(358, 20)
        Me.TxtPathPut.TabIndex = 9
        Me.TxtPathPut.TabStop = False
        '
        'LstFile
        '
        Me.LstFile.AllowDrop = True
        Me.LstFile.ContextMenuStrip = Me.objMenuPopUp
        Me.LstFile.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LstFile.FormattingEnabled = True
        Me.LstFile.Location = New System.Drawing.Point(116, 203)
        Me.LstFile.Name = "LstFile"
        Me.LstFile.Size = New System.Drawing.Size(451, 173)
        Me.LstFile.TabIndex = 10
        Me.LstFile.TabStop = False
        Me.objToolTip.SetToolTip(Me.LstFile, "ドラッグ&ドロップでファイルを追加して下さい。")
        '
        'objMenuPopUp
        '
        Me.objMenuPopUp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.objMenuOpenFolder, Me.ToolStripMenuItem1, Me.objMenuDel, Me.objMenuDelAll})
        Me.objMenuPopUp.Name = "objMenuPopUp"
        Me.objMenuPopUp.Size = New System.Drawing.Size(138, 76)
        '
        'objMenuOpenFolder
        '
        Me.objMenuOpenFolder.Name = "objMenuOpenFolder"
        Me.objMenuOpenFolder.Size = New System.Drawing.Size(137, 22)
        Me.objMenuOpenFolder.Text = "フォルダを開く"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(134, 6)
        '
        'objMenuDel
        '
        Me.objMenuDel.Name = "objMenuDel"
        Me.objMenuDel.Size = New System.Drawing.Size(137, 22)
        Me.objMenuDel.Text = "選択の削除"
        '
        'objMenuDelAll
        '
        Me.objMenuDelAll.Name = "objMenuDelAll"
        Me.objMenuDelAll.Size = New System.Drawing.Size(137, 22)
        Me.objMenuDelAll.Text = "全て削除"
        '
        'CmdRefPut
        '
        Me.CmdRefPut.Location = New System.Drawing.Point(480, 178)
        Me.CmdRefPut.Name = "CmdRefPut"
        Me.CmdRefPut.Size = New System.Drawing.Size(43, 21)
        Me.CmdRefPut.TabIndex = 11
        Me.CmdRefPut.TabStop = False
        Me.CmdRefPut.Text = "参照"
        Me.objToolTip.SetToolTip(Me.CmdRefPut, "フォルダ参照")
        Me.CmdRefPut.UseVisualStyleBackColor = True
        '
        'CmdRefTemp
        '
        Me.CmdRefTemp.Location = New System.Drawing.Point(480, 154)
        Me.CmdRefTemp.Name = "CmdRefTemp"
        Me.CmdRefTemp.Size = New System.Drawing.Size(43, 21)
        Me.CmdRefTemp.TabIndex = 12
        Me.CmdRefTemp.TabStop = False
        Me.CmdRefTemp.Text = "参照"
        Me.objToolTip.SetToolTip(Me.CmdRefTemp, "フォルダ参照")
        Me.CmdRefTemp.UseVisualStyleBackColor = True
        '
        'LstCopy
        '
        Me.LstCopy.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LstCopy.FormattingEnabled = True
        Me.LstCopy.ItemHeight = 12
        Me.LstCopy.Location = New System.Drawing.Point(16, 278)
        Me.LstCopy.Name = "LstCopy"
        Me.LstCopy.Size = New System.Drawing.Size(94, 88)
        Me.LstCopy.TabIndex = 13
        '
        'LstLog
        '
        Me.LstLog.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.LstLog.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LstLog.FormattingEnabled = True
        Me.LstLog.Location = New System.Drawing.Point(168, 229)
        Me.LstLog.Name = "LstLog"
        Me.LstLog.Size = New System.Drawing.Size(399, 147)
        Me.LstLog.TabIndex = 14
        Me.LstLog.TabStop = False
        Me.objToolTip.SetToolTip(Me.LstLog, "処理ログの表示")
        '
        'CmdTemp
        '
        Me.CmdTemp.Location = New System.Drawing.Point(524, 154)
        Me.CmdTemp.Name = "CmdTemp"
        Me.CmdTemp.Size = New System.Drawing.Size(43, 21)
        Me.CmdTemp.TabIndex = 15
        Me.CmdTemp.TabStop = False
        Me.CmdTemp.Text = "Temp"
        Me.objToolTip.SetToolTip(Me.CmdTemp, "Tempフォルダを一時フォルダにする")
        Me.CmdTemp.UseVisualStyleBackColor = True
        '
        'CmdCloseLog
        '
        Me.CmdCloseLog.BackColor = System.Drawing.Color.Silver
        Me.CmdCloseLog.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.CmdCloseLog.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CmdCloseLog.Location = New System.Drawing.Point(474, 229)
        Me.CmdCloseLog.Name = "CmdCloseLog"
        Me.CmdCloseLog.Size = New System.Drawing.Size(93, 21)
        Me.CmdCloseLog.TabIndex = 16
        Me.CmdCloseLog.TabStop = False
        Me.CmdCloseLog.Text = "ログを閉じる"
        Me.objToolTip.SetToolTip(Me.CmdCloseLog, "処理ログを開く/閉じる")
        Me.CmdCloseLog.UseVisualStyleBackColor = False
        '
        'CmdDelList
        '
        Me.CmdDelList.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CmdDelList.Location = New System.Drawing.Point(371, 31)
        Me.CmdDelList.Name = "CmdDelList"
        Me.CmdDelList.Size = New System.Drawing.Size(37, 23)
        Me.CmdDelList.TabIndex = 18
        Me.CmdDelList.TabStop = False
        Me.CmdDelList.Text = "削除"
        Me.objToolTip.SetToolTip(Me.CmdDelList, "カレントの圧縮ファイル名リスト定義を削除します。")
        Me.CmdDelList.UseVisualStyleBackColor = True
        '
        'CmdAddnew
        '
        Me.CmdAddnew.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CmdAddnew.Location = New System.Drawing.Point(371, 7)
        Me.CmdAddnew.Name = "CmdAddnew"
        Me.CmdAddnew.Size = New System.Drawing.Size(37, 23)
        Me.CmdAddnew.TabIndex = 19
        Me.CmdAddnew.TabStop = False
        Me.CmdAddnew.Text = "追加"
        Me.objToolTip.SetToolTip(Me.CmdAddnew, "カレントの圧縮ファイル名リスト定義を削除します。")
        Me.CmdAddnew.UseVisualStyleBackColor = True
        '
        'CmdPathOpenPut
        '
        Me.CmdPathOpenPut.Location = New System.Drawing.Point(524, 178)
        Me.CmdPathOpenPut.Name = "CmdPathOpenPut"
        Me.CmdPathOpenPut.Size = New System.Drawing.Size(43, 21)
        Me.CmdPathOpenPut.TabIndex = 20
        Me.CmdPathOpenPut.TabStop = False
        Me.CmdPathOpenPut.Text = "開く"
        Me.objToolTip.SetToolTip(Me.CmdPathOpenPut, "出力先フォルダを開く")
        Me.CmdPathOpenPut.UseVisualStyleBackColor = True
        '
        'CmdStartAll
        '
        Me.CmdStartAll.Image = CType(resources.GetObject("CmdStartAll.Image"), System.Drawing.Image)
        Me.CmdStartAll.Location = New System.Drawing.Point(478, 7)
        Me.CmdStartAll.Name = "CmdStartAll"
        Me.CmdStartAll.Size = New System.Drawing.Size(43, 43)
        Me.CmdStartAll.TabIndex = 21
        Me.CmdStartAll.TabStop = False
        Me.objToolTip.SetToolTip(Me.CmdStartAll, "全ての圧縮処理開始")
        Me.CmdStartAll.UseVisualStyleBackColor = True
        '
        'ChkUpper
        '
        Me.ChkUpper.AutoSize = True
        Me.ChkUpper.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ChkUpper.Location = New System.Drawing.Point(116, 35)
        Me.ChkUpper.Name = "ChkUpper"
        Me.ChkUpper.Size = New System.Drawing.Size(182, 17)
        Me.ChkUpper.TabIndex = 17
        Me.ChkUpper.TabStop = False
        Me.ChkUpper.Text = "圧縮ファイル名を大文字にする"
        Me.ChkUpper.UseVisualStyleBackColor = True
        '
        'txtURL
        '
        Me.txtURL.BackColor = System.Drawing.Color.White
        Me.txtURL.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtURL.ForeColor = System.Drawing.Color.Black
        Me.txtURL.Location = New System.Drawing.Point(116, 382)
        Me.txtURL.Name = "txtURL"
        Me.txtURL.Size = New System.Drawing.Size(451, 20)
        Me.txtURL.TabIndex = 22
        Me.txtURL.TabStop = False
        '
        'CmdURL
        '
        Me.CmdURL.Location = New System.Drawing.Point(16, 381)
        Me.CmdURL.Name = "CmdURL"
        Me.CmdURL.Size = New System.Drawing.Size(91, 23)
        Me.CmdURL.TabIndex = 23
        Me.CmdURL.TabStop = False
        Me.CmdURL.Text = "リンクを開く"
        Me.CmdURL.UseVisualStyleBackColor = True
        '
        'ChkHistory
        '
        Me.ChkHistory.AutoSize = True
        Me.ChkHistory.Checked = True
        Me.ChkHistory.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkHistory.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ChkHistory.Location = New System.Drawing.Point(116, 69)
        Me.ChkHistory.Name = "ChkHistory"
        Me.ChkHistory.Size = New System.Drawing.Size(304, 17)
        Me.ChkHistory.TabIndex = 24
        Me.ChkHistory.TabStop = False
        Me.ChkHistory.Text = "圧縮ファイルの履歴を作成する(出力先フォルダに作成)"
        Me.ChkHistory.UseVisualStyleBackColor = True
        '
        'rdoLha
        '
        Me.rdoLha.AutoSize = True
        Me.rdoLha.Location = New System.Drawing.Point(30, 56)
        Me.rdoLha.Name = "rdoLha"
        Me.rdoLha.Size = New System.Drawing.Size(65, 16)
        Me.rdoLha.TabIndex = 25
        Me.rdoLha.Text = "Lha形式"
        Me.rdoLha.UseVisualStyleBackColor = True
        '
        'rdoZip
        '
        Me.rdoZip.AutoSize = True
        Me.rdoZip.Checked = True
        Me.rdoZip.Location = New System.Drawing.Point(30, 34)
        Me.rdoZip.Name = "rdoZip"
        Me.rdoZip.Size = New System.Drawing.Size(63, 16)
        Me.rdoZip.TabIndex = 26
        Me.rdoZip.TabStop = True
        Me.rdoZip.Text = "Zip形式"
        Me.rdoZip.UseVisualStyleBackColor = True
        '
        'CmdURL2
        '
        Me.CmdURL2.Location = New System.Drawing.Point(16, 408)
        Me.CmdURL2.Name = "CmdURL2"
        Me.CmdURL2.Size = New System.Drawing.Size(91, 23)
        Me.CmdURL2.TabIndex = 29
        Me.CmdURL2.TabStop = False
        Me.CmdURL2.Text = "リンクを開く"
        Me.CmdURL2.UseVisualStyleBackColor = True
        '
        'txtURL2
        '
        Me.txtURL2.BackColor = System.Drawing.Color.White
        Me.txtURL2.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtURL2.ForeColor = System.Drawing.Color.Black
        Me.txtURL2.Location = New System.Drawing.Point(116, 409)
        Me.txtURL2.Name = "txtURL2"
        Me.txtURL2.Size = New System.Drawing.Size(451, 20)
        Me.txtURL2.TabIndex = 28
        Me.txtURL2.TabStop = False
        '
        'objStatus
        '
        Me.objStatus.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblMessageStatus})
        Me.objStatus.Location = New System.Drawing.Point(0, 435)
        Me.objStatus.Name = "objStatus"
        Me.objStatus.Size = New System.Drawing.Size(579, 22)
        Me.objStatus.TabIndex = 30
        Me.objStatus.Text = "StatusStrip1"
        '
        'lblMessageStatus
        '
        Me.lblMessageStatus.Name = "lblMessageStatus"
        Me.lblMessageStatus.Size = New System.Drawing.Size(0, 17)
        '
        'ChkPDFConvert
        '
        Me.ChkPDFConvert.AutoSize = True
        Me.ChkPDFConvert.Checked = True
        Me.ChkPDFConvert.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkPDFConvert.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ChkPDFConvert.Location = New System.Drawing.Point(116, 101)
        Me.ChkPDFConvert.Name = "ChkPDFConvert"
        Me.ChkPDFConvert.Size = New System.Drawing.Size(333, 17)
        Me.ChkPDFConvert.TabIndex = 31
        Me.ChkPDFConvert.TabStop = False
        Me.ChkPDFConvert.Text = "PDFファイルが指定されているとき、PowerPointをチェックする"
        Me.ChkPDFConvert.UseVisualStyleBackColor = True
        '
        'ChkPDFCopy
        '
        Me.ChkPDFCopy.AutoSize = True
        Me.ChkPDFCopy.Checked = True
        Me.ChkPDFCopy.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkPDFCopy.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ChkPDFCopy.Location = New System.Drawing.Point(116, 117)
        Me.ChkPDFCopy.Name = "ChkPDFCopy"
        Me.ChkPDFCopy.Size = New System.Drawing.Size(230, 17)
        Me.ChkPDFCopy.TabIndex = 32
        Me.ChkPDFCopy.TabStop = False
        Me.ChkPDFCopy.Text = "PDFファイルを出力先フォルダに複写する"
        Me.ChkPDFCopy.UseVisualStyleBackColor = True
        '
        'lblMessage
        '
        Me.lblMessage.BackColor = System.Drawing.Color.Yellow
        Me.lblMessage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMessage.Location = New System.Drawing.Point(431, 85)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(136, 23)
        Me.lblMessage.TabIndex = 33
        Me.lblMessage.Text = "圧縮中..."
        Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblMessage.Visible = False
        '
        'ChkPPt
        '
        Me.ChkPPt.AutoSize = True
        Me.ChkPPt.Checked = True
        Me.ChkPPt.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkPPt.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ChkPPt.Location = New System.Drawing.Point(116, 85)
        Me.ChkPPt.Name = "ChkPPt"
        Me.ChkPPt.Size = New System.Drawing.Size(268, 17)
        Me.ChkPPt.TabIndex = 34
        Me.ChkPPt.TabStop = False
        Me.ChkPPt.Text = "PowerPointをPDFに変換して、PDFを圧縮する"
        Me.ChkPPt.UseVisualStyleBackColor = True
        '
        'chkFolderOK
        '
        Me.chkFolderOK.AutoSize = True
        Me.chkFolderOK.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkFolderOK.Location = New System.Drawing.Point(116, 134)
        Me.chkFolderOK.Name = "chkFolderOK"
        Me.chkFolderOK.Size = New System.Drawing.Size(168, 17)
        Me.chkFolderOK.TabIndex = 35
        Me.chkFolderOK.TabStop = False
        Me.chkFolderOK.Text = "フォルダの圧縮を有効にする"
        Me.chkFolderOK.UseVisualStyleBackColor = True
        '
        'frmZipPack
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(579, 457)
        Me.Controls.Add(Me.chkFolderOK)
        Me.Controls.Add(Me.ChkPPt)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.ChkPDFCopy)
        Me.Controls.Add(Me.ChkPDFConvert)
        Me.Controls.Add(Me.objStatus)
        Me.Controls.Add(Me.CmdURL2)
        Me.Controls.Add(Me.txtURL2)
        Me.Controls.Add(Me.rdoZip)
        Me.Controls.Add(Me.rdoLha)
        Me.Controls.Add(Me.ChkHistory)
        Me.Controls.Add(Me.CmdStartAll)
        Me.Controls.Add(Me.CmdAddnew)
        Me.Controls.Add(Me.CmdURL)
        Me.Controls.Add(Me.txtURL)
        Me.Controls.Add(Me.CmdDelList)
        Me.Controls.Add(Me.CmdPathOpenPut)
        Me.Controls.Add(Me.ChkUpper)
        Me.Controls.Add(Me.CmbLhaFile)
        Me.Controls.Add(Me.TxtPathTemp)
        Me.Controls.Add(Me.CmdCloseLog)
        Me.Controls.Add(Me.LstCopy)
        Me.Controls.Add(Me.CmdRefPut)
        Me.Controls.Add(Me.TxtPathPut)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.CmdTemp)
        Me.Controls.Add(Me.CmdRefTemp)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblTempPath)
        Me.Controls.Add(Me.CmdClose)
        Me.Controls.Add(Me.CmdStart)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.LstLog)
        Me.Controls.Add(Me.LstFile)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmZipPack"
        Me.Text = "garvoDex"
        Me.objMenuPopUp.ResumeLayout(False)
        Me.objStatus.ResumeLayout(False)
        Me.objStatus.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CmdStart As System.Windows.Forms.Button
    Friend WithEvents CmdClose As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblTempPath As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents CmbLhaFile As System.Windows.Forms.ComboBox
    Friend WithEvents TxtPathTemp As System.Windows.Forms.TextBox
    Friend WithEvents TxtPathPut As System.Windows.Forms.TextBox
    Friend WithEvents LstFile As System.Windows.Forms.ListBox
    Friend WithEvents CmdRefPut As System.Windows.Forms.Button
    Friend WithEvents CmdRefTemp As System.Windows.Forms.Button
    Friend WithEvents objMenuPopUp As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents objMenuDel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents objMenuDelAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LstCopy As System.Windows.Forms.ListBox
    Friend WithEvents LstLog As System.Windows.Forms.ListBox
    Friend WithEvents objToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents CmdTemp As System.Windows.Forms.Button
    Friend WithEvents CmdCloseLog As System.Windows.Forms.Button
    Friend WithEvents ChkUpper As System.Windows.Forms.CheckBox
    Friend WithEvents CmdDelList As System.Windows.Forms.Button
    Friend WithEvents CmdAddnew As System.Windows.Forms.Button
    Friend WithEvents CmdPathOpenPut As System.Windows.Forms.Button
    Friend WithEvents CmdStartAll As System.Windows.Forms.Button
    Friend WithEvents txtURL As System.Windows.Forms.TextBox
    Friend WithEvents CmdURL As System.Windows.Forms.Button
    Friend WithEvents ChkHistory As System.Windows.Forms.CheckBox
    Friend WithEvents rdoLha As System.Windows.Forms.RadioButton
    Friend WithEvents rdoZip As System.Windows.Forms.RadioButton
    Friend WithEvents objMenuOpenFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CmdURL2 As System.Windows.Forms.Button
    Friend WithEvents txtURL2 As System.Windows.Forms.TextBox
    Friend WithEvents objStatus As System.Windows.Forms.StatusStrip
    Friend WithEvents lblMessageStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ChkPDFConvert As System.Windows.Forms.CheckBox
    Friend WithEvents ChkPDFCopy As System.Windows.Forms.CheckBox
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents ChkPPt As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents chkFolderOK As CheckBox
End Class
