''' <summary>
''' Keeps a list of named archive definitions, each with its own file list and format options, and
''' builds a ZIP or LHA archive for one or all of them in a temp folder before copying the result to
''' an output folder. The combo box holds the definition names. mPrevLhaFile remembers which
''' definition is on screen, so that switching entries saves that one's options and file list before
''' loading the next. CmdStart_Click calls ZipFile for the shown name, and ZipAll loads each stored
''' definition in turn and calls ZipFile with bolAllRun set, while mbolLhaRun makes the combo
''' handlers return at once. Load reads the global settings before the name list, and closing saves
''' both, unless this process found another copy of itself running.
''' </summary>
Public Class frmZipPack
    ''' <summary>
    ''' Set in Load when another process with the same name is running; FormClosing then returns
    ''' before saving, so this copy does not overwrite the settings and lists of the copy already
    ''' open.
    ''' </summary>
    Private mbolDouble As Boolean = False

    ' キー項目
    Private Const mKEY_KUGI As String = ":"

    ' コンボボックスでの新規項目予約語
    Private Const mMSG_NEW As String = "<新しい圧縮ファイルを入力して下さい>"

    ' ログの開閉ボタン
    Private Const mMSG_LOGCLOSE As String = "ログを閉じる"
    ''' <summary>
    ''' The log button caption starts as this text, and it changes to mMSG_LOGCLOSE when a run or
    ''' the button shows the log.
    ''' </summary>
    Private Const mMSG_LOGOPEN As String = "ログを開く"

    ''' <summary>
    ''' Reentrancy guard for CmbLhaFile_Click, held True only while that handler updates
    ''' mPrevLhaFile.
    ''' </summary>
    Private mbolChangeLhaFileName As Boolean = False
    ''' <summary>
    ''' Name of the definition whose options and file list are on screen. SelectedIndexChanged saves
    ''' under this name before it loads the new selection, and an empty value means there is nothing
    ''' to save.
    ''' </summary>
    Private mPrevLhaFile As String = ""
    ''' <summary>
    ''' Holds the MsgBox answer for the Yes/No prompts. MsgBoxResult.Yes and DialogResult.Yes share
    ''' the value 6, so comparing to DialogResult.Yes works.
    ''' </summary>
    Private mRetval As Integer = 0

    ''' <summary>
    ''' mbolLhaRun is True for the whole of ZipAll, so the combo handlers ignore the text and item
    ''' changes it makes. mbolAllZip is passed negated to the PowerPoint conversion calls in
    ''' ZipFile.
    ''' </summary>
    Private mbolLhaRun As Boolean = False, mbolAllZip As Boolean = False

    ''' <summary>
    ''' Saves the form layout, then the global settings, then the definition-name list.
    ''' </summary>
    Private Sub frmZipPack_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If mbolDouble Then Exit Sub

        pGetSaveFormSetting(eGetSave.eSave, Me, False, False, True, False, False, False, False, False)

        GetSaveSetting(eGetSave.eSave)
        ' The save pass first adds any non-empty combo text to the items, so a name typed but
        ' never switched away from is still written.
        GetSaveArchiveNameFileList(eGetSave.eSave)
    End Sub

    ''' <summary>
    ''' Form KeyPreview is set in Load, so this sees keys before the combo does. A Ctrl+V into the
    ''' combo is cancelled when it holds an existing name, and it is allowed only when the text is
    ''' empty or is the reserved new-entry prompt.
    ''' </summary>
    Private Sub frmZipPack_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        Select Case e.KeyCode
            Case Keys.V
                If e.Control Then
                    ' コントロールキー+V キーを検出.

                    ' CmbLhaFileコントロールを選択,かつnullでない,かつ新規項目予約語でないこと
                    If LCase(Me.ActiveControl.Name) = LCase(CmbLhaFile.Name) Then
                        If IsNull(CmbLhaFile.Text, True) = False Then
                            If CmbLhaFile.Text = mMSG_NEW Then
                            Else
                                ' SuppressKeyPress stops the paste from reaching the combo. The
                                ' text is saved and put back because the message box takes focus,
                                ' and the name must stay unchanged.
                                e.SuppressKeyPress = True
                                Dim strValue As String = CmbLhaFile.Text
                                Dim strMsg As String = "新規以外は、複写できません."
                                MsgBox(strMsg, MsgBoxStyle.Critical, "確認")

                                CmbLhaFile.Text = strValue
                            End If
                        End If
                    End If

                End If
        End Select
    End Sub

    Private Sub frmZipPack_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim processes() As System.Diagnostics.Process
        ' Counts processes that share this executable's name, this one included, so a length above
        ' 1 means another copy is already running.
        processes = System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName)
        If processes.Length > 1 Then
            mbolDouble = True
            ' The flag is set before the exit so that the FormClosing raised by Application.Exit
            ' skips saving.
            Application.Exit()
        End If
        ' Needed for LstFile to raise DragEnter and DragDrop.
        LstFile.AllowDrop = True

        LstLog.Visible = False
        LstCopy.Visible = False

        CmdCloseLog.Visible = False
        lblMessage.Visible = False

        ' キー入力を感知させる
        Me.KeyPreview = True

        ' The title gets the version appended. ZipAll saves and restores this full title around
        ' its progress text.
        Me.Text = Me.Text & " ver:" & basComm.pGetAppVersion(True)

        CmdCloseLog.Text = mMSG_LOGOPEN

        ' 画面設定を行う
        pGetSaveFormSetting(eGetSave.eGet, Me, False, False, True, False, False, False, False, False)

        ' Global settings must load before the name list, because GetSaveArchiveNameFileList reads
        ' ChkUpper to decide whether to uppercase each stored name.
        GetSaveSetting(eGetSave.eGet)
        GetSaveArchiveNameFileList(eGetSave.eGet)
        ' Falls back to the application temp path when no saved temp folder was read.
        If IsNull(TxtPathTemp.Text, True) = True Then
            TxtPathTemp.Text = pGetPath2AppTemp()
        End If
    End Sub

    Private Sub CmdClose_Click(sender As Object, e As EventArgs) Handles CmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks run in this order: a real name is chosen, the list is not empty, the folders differ,
    ''' and the name has no forbidden characters. Each failure shows a message and returns before
    ''' anything is archived.
    ''' </summary>
    Private Sub CmdStart_Click(sender As Object, e As EventArgs) Handles CmdStart.Click

        If CmbLhaFile.Text = mMSG_NEW Then
            Dim strMsg As String = "圧縮ファイル名を指定して下さい."
            MsgBox(strMsg, MsgBoxStyle.Critical, "確認")
            Exit Sub
        End If
        If LstFile.Items.Count = 0 Then
            Dim strMsg As String = "圧縮するファイルが未設定です."
            MsgBox(strMsg, MsgBoxStyle.Critical, "確認")
            Exit Sub
        End If
        ' If the output folder equals the temp folder, the output path of the archive equals its
        ' temp path, so the step that clears an old output archive would delete the one just
        ' built.
        If TxtPathPut.Text = TxtPathTemp.Text Then
            Dim strMsg As String = "複写先と一時保管先が同じです."
            MsgBox(strMsg, MsgBoxStyle.Critical, "確認")
            Exit Sub
        End If
        If basComm.pisNGAscii(CmbLhaFile.Text) = True Then
            Dim strMsg As String = "圧縮ファイル名に禁止文字が含まれています."
            MsgBox(strMsg, MsgBoxStyle.Critical, "確認")
            Exit Sub
        End If

        ' The uppercased name is what ZipFile uses for the temp archive, the history folder, the
        ' definition files and the combo entry. For example, "backup" becomes BACKUP.ZIP in the
        ' temp folder.
        Dim strLhaFileName As String = UCase(CmbLhaFile.Text)

        ' bolAllRun False makes ZipFile disable and re-enable the buttons itself, and add the name
        ' to the combo when it finishes.
        ZipFile(strLhaFileName, False)

        Me.Focus()
    End Sub

    Private Sub LstFile_DoubleClick(sender As Object, e As EventArgs) Handles LstFile.DoubleClick
        ' A double-click opens the folder of the selected file through the same handler as the
        ' context menu.
        objMenuOpenFolder_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Files can only be dropped once a definition name is set, because the list belongs to that
    ''' name. Empty text, text that pIn2String reduces to nothing, and the new-entry prompt are all
    ''' refused with the same message.
    ''' </summary>
    Private Sub LstFile_DragDrop(sender As Object, e As DragEventArgs) Handles LstFile.DragDrop
        Dim strMsg As String = "圧縮ファイル名が指定されていないので追加できません."
        If IsNull(CmbLhaFile.Text, True) = True Then
            MsgBox(strMsg, MsgBoxStyle.Critical, "確認")
            Exit Sub
        End If
        If pIn2String(CmbLhaFile.Text, False, "", False).Length = 0 Then
            MsgBox(strMsg, MsgBoxStyle.Critical, "確認")
            Exit Sub
        End If
        If CmbLhaFile.Text = mMSG_NEW Then
            MsgBox(strMsg, MsgBoxStyle.Critical, "確認")
            Exit Sub
        End If
        Dim intD As Integer = 0
        ' This first value is never used; attr is read again for each dropped path.
        Dim attr As IO.FileAttributes = IO.File.GetAttributes(pGetPath2GalratecAppExeRoute())

        Dim fileName As String()
        fileName = CType(e.Data.GetData(DataFormats.FileDrop), String())

        ' Sorting is off while items are added and turned back on afterwards, so the list is
        ' sorted once at the end and not on every insert.
        LstFile.Sorted = False
        Application.DoEvents()
        For i As Integer = 0 To fileName.Length - 1

            attr = IO.File.GetAttributes(fileName(i))

            ' Folders are added only while chkFolderOK is checked. Otherwise they are counted, and
            ' one message follows the loop. For example, dropping two files and one folder with
            ' the box unchecked adds the two files and shows the message once.
            If (attr And IO.FileAttributes.Directory) = IO.FileAttributes.Directory Then
                If chkFolderOK.Checked Then
                    pAddListBoxItem(fileName(i), LstFile, True, False, True, False, False, False, True)
                Else
                    intD = intD + 1
                End If
            Else
                pAddListBoxItem(fileName(i), LstFile, True, False, True, False, False, False, True)
            End If
        Next
        If intD > 0 Then
            strMsg = "フォルダは追加できませんでした."
            strMsg = strMsg & vbCrLf & "必要なときは、チェックしてください."
            MsgBox(strMsg, MsgBoxStyle.Critical, "確認")
        End If

        LstFile.Sorted = True
        Application.DoEvents()
    End Sub

    Private Sub LstFile_DragEnter(sender As Object, e As DragEventArgs) Handles LstFile.DragEnter
        ' Without a Copy effect the drop is refused and DragDrop is never raised.
        e.Effect = DragDropEffects.Copy
    End Sub

    Private Sub objMenuDel_Click(sender As Object, e As EventArgs) Handles objMenuDel.Click
        With LstFile
            If (.Items.Count > 0) Then
                If .SelectedIndex > -1 Then
                    ' The selected entry is removed by its text, not by its index.
                    .Items.Remove(.SelectedItem.ToString())
                End If
            End If
        End With
    End Sub

    Private Sub objMenuDelAll_Click(sender As Object, e As EventArgs) Handles objMenuDelAll.Click
        Dim strMsg As String = "ファイルリストをクリアします."
        Dim intRetCode As Integer = Windows.Forms.DialogResult.No
        intRetCode = MsgBox(strMsg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "確認")
        ' Only a Yes answer clears the list. The stored list file changes only when the definition
        ' is next saved.
        If intRetCode = Windows.Forms.DialogResult.Yes Then
            LstFile.Items.Clear()
        End If
    End Sub

    Private Sub CmdRefTemp_Click(sender As Object, e As EventArgs) Handles CmdRefTemp.Click
        ' An empty result means the dialog was cancelled, so the current path is kept.
        Dim strFolder = pOpenFolderDialog("フォルダを選択して下さい.", "", True)
        If strFolder <> "" Then
            TxtPathTemp.Text = strFolder
        End If
        LstFile.Focus()
    End Sub

    Private Sub CmdRefPut_Click(sender As Object, e As EventArgs) Handles CmdRefPut.Click
        ' Same as the temp-folder button, but for the output folder.
        Dim strFolder = pOpenFolderDialog("フォルダを選択して下さい.", "", True)
        If strFolder <> "" Then
            TxtPathPut.Text = strFolder
        End If
        LstFile.Focus()
    End Sub

    Private Sub CmbLhaFile_Click(sender As Object, e As EventArgs) Handles CmbLhaFile.Click
        ' Records the text shown when the combo is clicked, so that SelectedIndexChanged knows
        ' which definition to save before loading the new one.
        If mbolLhaRun Then Exit Sub
        If mbolChangeLhaFileName Then Exit Sub
        mbolChangeLhaFileName = True
        If mPrevLhaFile <> CmbLhaFile.Text Then
            mPrevLhaFile = CmbLhaFile.Text
        End If
        mbolChangeLhaFileName = False
    End Sub

    Private Sub CmbLhaFile_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbLhaFile.SelectedIndexChanged
        ' mbolLhaRun is checked first, so ZipAll can change the combo without triggering the save
        ' and load below.
        If mbolLhaRun Then Exit Sub
        If mPrevLhaFile <> "" Then
            ' Adding the old name here is what turns a newly typed name into a stored entry once
            ' the user switches away from it.
            pAddComboBoxItem(mPrevLhaFile, CmbLhaFile, True, False, False)

            ' The save writes the definition's .ini and then, through GetSaveArchiveFileList, its
            ' file list, so the list on screen is stored under the old name.
            GetSaveArchiveSetting(mPrevLhaFile, eGetSave.eSave)
        End If
        ' Choosing the prompt starts a new definition with an empty name and an empty list.
        If CmbLhaFile.Text = mMSG_NEW Then
            CmbLhaFile.Text = ""
            LstFile.Items.Clear()
        Else
            ' The load resets the options to ZIP with no folders before reading, so a name without
            ' an .ini shows those defaults.
            GetSaveArchiveSetting(CmbLhaFile.Text, eGetSave.eGet)
        End If

        lblMessageStatus.Text = ""

        mPrevLhaFile = CmbLhaFile.Text
        ' The log is hidden on a switch because its contents come from earlier runs.
        LstLog.Visible = False
        CmdCloseLog.Visible = LstLog.Visible
    End Sub

    Private Sub CmdCloseLog_Click(sender As Object, e As EventArgs) Handles CmdCloseLog.Click
        ' The button is visible only while the log is, so once the log is closed it returns only
        ' when a run shows the log again.
        LstLog.Visible = Not LstLog.Visible
        If LstLog.Visible = True Then
            CmdCloseLog.Text = mMSG_LOGCLOSE
            LstLog.Focus()
        End If
        CmdCloseLog.Visible = LstLog.Visible
    End Sub

    Private Sub CmdTemp_Click(sender As Object, e As EventArgs) Handles CmdTemp.Click
        ' Resets the temp folder to the application's default temp path.
        TxtPathTemp.Text = pGetPath2AppTemp()
    End Sub

    ''' <summary>
    ''' Deletes the selected definition after a Yes answer. The prompt entry and an empty name are
    ''' refused.
    ''' </summary>
    Private Sub CmdDelList_Click(sender As Object, e As EventArgs) Handles CmdDelList.Click
        Dim strMsg As String = ""
        If IsNull(CmbLhaFile.Text, True) = True Then
            strMsg = "削除する圧縮ファイル名が未選択です."
            MsgBox(strMsg, MsgBoxStyle.Critical, "確認")
        ElseIf CmbLhaFile.Text = mMSG_NEW Then
            strMsg = "新規追加は、削除できません."
            MsgBox(strMsg, MsgBoxStyle.Critical, "確認")
        Else
            Dim strLha As String = CmbLhaFile.Text
            strMsg = strLha & "を圧縮リストから削除します."
            strMsg = strMsg & vbCrLf & "定義も削除されます."
            strMsg = strMsg & vbCrLf & "よろしいですか?"
            mRetval = MsgBox(strMsg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "確認")
            If mRetval = Windows.Forms.DialogResult.Yes Then
                LstFile.Items.Clear()
                ' LstFile was just cleared, so the list-save step deletes the stored _lha.lst and
                ' returns before writing anything. The .ini is rewritten with the current options.
                GetSaveArchiveSetting(strLha, eGetSave.eSave)
                ' Nothing remembers the deleted name, so neither the change handler nor the
                ' closing save adds it back.
                mPrevLhaFile = ""
                ' Removing the item keeps the name out of the name list that is written on close.
                CmbLhaFile.Items.Remove(strLha)
                CmbLhaFile.Text = ""
                If LstLog.Visible = True Then
                    LstLog.Visible = False
                End If
            End If
        End If
        CmbLhaFile.Focus()
    End Sub

    Private Sub CmdURL_Click(sender As Object, e As EventArgs) Handles CmdURL.Click
        ' An empty URL box does nothing.
        If pIn2String(txtURL.Text, False, "", False) = "" Then
            Exit Sub
        End If
        Try
            ' Process.Start hands the text to the shell, so a web address opens in the default
            ' browser. Any failure is shown with the exception message.
            System.Diagnostics.Process.Start(pIn2String(txtURL.Text, False, "", False))
            Return
        Catch ex As Exception
            Dim strMsg As String = ""
            strMsg = "エラーがありました."
            strMsg = strMsg & vbCrLf & " " & ex.Message
            strMsg = strMsg & vbCrLf & "のエラーがありました."
            MsgBox(strMsg, MsgBoxStyle.Critical, "確認")

        End Try
    End Sub

    Private Sub CmdURL2_Click(sender As Object, e As EventArgs) Handles CmdURL2.Click
        ' Same as CmdURL_Click, for the second URL box.
        If pIn2String(txtURL2.Text, False, "", False) = "" Then
            Exit Sub
        End If
        Try
            System.Diagnostics.Process.Start(pIn2String(txtURL2.Text, False, "", False))
            Return
        Catch ex As Exception
            Dim strMsg As String = ""
            strMsg = "エラーがありました."
            strMsg = strMsg & vbCrLf & " " & ex.Message
            strMsg = strMsg & vbCrLf & "のエラーがありました."
            MsgBox(strMsg, MsgBoxStyle.Critical, "確認")

        End Try
    End Sub

    Private Sub objMenuOpenFolder_Click(sender As Object, e As EventArgs) Handles objMenuOpenFolder.Click
        If (LstFile.Items.Count > 0) Then
            If LstFile.SelectedIndex > -1 Then
                With LstFile
                    Dim strFile As String, strPath As String
                    strFile = .SelectedItem.ToString()
                    ' Takes the folder part of the selected path. If pChk_Folder reports it
                    ' missing, a message is shown and Explorer is not opened.
                    strPath = pGetFilePathName2PathName(strFile)
                    pRetVal = pChk_Folder(strPath)
                    If pRetVal = eRetCode.failed Then
                        Dim strMsg As String = "フォルダが存在しません."
                        MsgBox(strMsg, MsgBoxStyle.Critical, "確認")
                        Exit Sub
                    End If
                    pOpenExplorer(strPath)
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the current definition, adds its name to the combo, then shows the prompt so a new
    ''' name can be typed. Empty text or the prompt itself only moves focus.
    ''' </summary>
    Private Sub CmdAddnew_Click(sender As Object, e As EventArgs) Handles CmdAddnew.Click
        If IsNull(CmbLhaFile.Text, True) = True Then
        ElseIf CmbLhaFile.Text = mMSG_NEW Then
        Else
            GetSaveArchiveSetting(CmbLhaFile.Text, eGetSave.eSave)
            pAddComboBoxItem(CmbLhaFile.Text, CmbLhaFile, True, False, False)

            CmbLhaFile.Text = mMSG_NEW
        End If
        CmbLhaFile.Focus()
    End Sub

    Private Sub CmdPathOpenPut_Click(sender As Object, e As EventArgs) Handles CmdPathOpenPut.Click
        If IsNull(TxtPathPut.Text, True) = True Then
            Exit Sub
        End If
        Dim strPath As String = TxtPathPut.Text
        If strPath <> "" Then
            ' Passing a folder path to Process.Start opens it in Explorer.
            System.Diagnostics.Process.Start(strPath)
        End If
    End Sub

    ''' <summary>
    ''' Runs every stored definition after a Yes answer.
    ''' </summary>
    Private Sub CmdStartAll_Click(sender As Object, e As EventArgs) Handles CmdStartAll.Click
        ' As for a single run, one shared folder would delete each fresh archive before its copy.
        If TxtPathPut.Text = TxtPathTemp.Text Then
            MsgBox("複写先と一時保管先が同じです.", MsgBoxStyle.Critical, "確認")
            Exit Sub
        End If
        Dim strMsg As String = "定義されているすべての圧縮処理を実行します."
        mRetval = MsgBox(strMsg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "確認")
        If mRetval = Windows.Forms.DialogResult.Yes Then
            ZipAll()
        End If
    End Sub

    Private Sub LstFile_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LstFile.SelectedIndexChanged
        If LstFile.SelectedIndex = -1 Then
            Exit Sub
        End If
        Dim strFile As String
        ' Shows only the file name part of the selected path in the status label.
        strFile = pGetFilePathName2FileName(LstFile.Text)
        lblMessageStatus.Text = strFile
    End Sub

    Private Sub LstLog_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LstLog.SelectedIndexChanged
        If LstLog.SelectedIndex = -1 Then
            Exit Sub
        End If
        ' Shows the selected log line in the status label, where a long line can be read in full.
        lblMessageStatus.Text = LstLog.Text
    End Sub

    Private Sub lblTempPath_Click(sender As Object, e As EventArgs) Handles lblTempPath.Click
        If IsNull(TxtPathTemp.Text, True) = True Then
            Exit Sub
        End If
        Dim strPath As String = TxtPathTemp.Text
        If strPath <> "" Then
            ' Opens the temp folder in Explorer.
            System.Diagnostics.Process.Start(strPath)
        End If
    End Sub

    '------------------------------------------------------------------
    '   ＬＨＡファイルのリストから一括してＬＨＡフォルダを作成する処理メソッド
    '------------------------------------------------------------------
    Private Sub ZipFile(strLhaFileName As String, Optional bolAllRun As Boolean = False)

        ' Builds one archive in the temp folder from the current LstFile. Each entry is added by a
        ' separate archiver call, and the temp archive path is recorded in LstCopy after each
        ' success. Then, if an output folder is set, the archive is copied there, with an optional
        ' history copy of the archive it replaces.
        Dim i As Integer = 0
        ' 一時保管フォルダ名
        Dim strPathTemp As String = ""
        ' 一時ファイルへの複写設定
        Dim strFileTemp As String = ""
        ' 一時保管フォルダ名(一体化した圧縮ファイル名)
        Dim strFileLzhName As String
        ' 出力先フォルダ名
        Dim strPath As String
        Dim strPutPath As String = pIn2String(TxtPathPut.Text, False, "", False)
        ' 全体の圧縮ファイル名
        Dim strFileLha As String = ""
        ' 圧縮後のファイル名
        Dim strFileLha2 As String = ""
        Dim strCmd As String = ""
        Dim strRetval As String = ""
        Dim dtStart As Date
        ' ターゲットファイル名
        Dim strFile As String = ""
        ' ファイルのターゲットパス
        Dim strPathDirectory As String = ""
        Dim strExt As String = ""
        Dim dblSize As Double = 0
        Dim strHistorySubPath As String
        Dim strMsg As String = ""
        Dim bolErr As Boolean = False
        Dim strHisDateStr As String = "", strHistoryFile As String = ""
        Dim bolisErrDelete As Boolean = False
        Dim infFile As pinfFile = Nothing

        Dim strFilePDF As String = ""
        Dim strSaveTarget As String = System.IO.Directory.GetCurrentDirectory()
        Dim strTargetPath As String = ""
        Dim strFolder As String = ""
        Dim bolDirectory As Boolean = False
        Dim bolFolderOK As Boolean = False

        Dim bolChkPDF As Boolean = ChkPDFConvert.Checked, bolChkPDFCopy As Boolean = ChkPDFCopy.Checked
        Dim bolChkPPT As Boolean = ChkPPt.Checked

        ' コマンドコントロールON/OFF
        pShowMessageLabel(Me, lblMessage, True, "圧縮中...", 3)

        lblMessageStatus.Text = strLhaFileName & "を処理中..."
        ' The start time is used for the elapsed-seconds line written at the end of the log.
        dtStart = Now
        Application.DoEvents()

        ' 組み立てたパス名を一時フォルダに設定
        strPathTemp = Trim(TxtPathTemp.Text)
        ' An empty temp path ends the run before any buttons are disabled, so there is nothing to
        ' restore.
        If strPathTemp = "" Then
            '一時パスが空なので...
            pShowMessageLabel(Me, lblMessage, False, "", 3)
            Exit Sub
        End If
        If IO.Directory.Exists(strPathTemp) = False Then
            ' 一時フォルダが存在しないので作る
            pCreatePath(strPathTemp)
        End If

        If ChkHistory.Checked = True Then
            ' 履歴ファイルを設定するかどうか

            '出力先フォルダがあること＆「History」フォルダ作成
            strHistorySubPath = pAdd_PathFile(TxtPathPut.Text, "History")
            ' The history folders are created up front under the output folder as
            ' History\his_<name>. The copy phase puts dated copies of replaced archives there.
            If System.IO.Directory.Exists(strHistorySubPath) = False Then
                '履歴ファイルを作成するための フォルダが存在しないので作る
                pCreatePath(strHistorySubPath)
            End If

            ' ファイル単位の履歴ファイル作成(ファイル)
            strHistorySubPath = pAdd_PathFile(strHistorySubPath, "his_" & strLhaFileName)
            If System.IO.Directory.Exists(strHistorySubPath) = False Then
                '履歴ファイルを作成するための フォルダが存在しないので作る
                pCreatePath(strHistorySubPath)
            End If

        End If

        ' 一時フォルダから圧縮ファイル名を生成
        If rdoZip.Checked Then
            ' The option buttons choose the extension, and the same choice later picks the ZIP or
            ' LHA command for each item.
            strFileLha = pAdd_PathFile(strPathTemp, strLhaFileName & ".ZIP")
        Else
            strFileLha = pAdd_PathFile(strPathTemp, strLhaFileName & ".LZH")
        End If

        ' 一時フォルダに剰余の圧縮ファイル名があればファイル削除
        If System.IO.File.Exists(strFileLha) Then
            Try
                System.IO.File.Delete(strFileLha)
            Catch ex As Exception
                pShowMessageLabel(Me, lblMessage, False, "", 3)
                strMsg = "一時フォルダの圧縮ファイル作成に失敗しました."
                strMsg = strMsg & vbCrLf & " " & ex.Message
                strMsg = strMsg & vbCrLf & "のエラーがありました."
                strMsg = strMsg & vbCrLf & "一時フォルダのファイルが使用中のようです."
                strMsg = strMsg & vbCrLf & " " & strFileLha
                MsgBox(strMsg, MsgBoxStyle.Critical, "確認")

                Exit Sub
            End Try
        End If

        If LstFile.Items.Count = 0 Then
            'Listが無いのでエラー
            Exit Sub
        End If

        ' In a batch run ZipAll has already disabled the buttons, and it re-enables them itself.
        If bolAllRun = False Then
            pEnabledCommandBoutton(Me, False, False, True)
        End If
        ' ＬＨＡの作成
        GetSaveArchiveSetting(strLhaFileName, eGetSave.eSave)
        ' Only the archive's name is uppercased; the temp folder keeps its case, so the path still
        ' names the same temp file where paths are case-sensitive.
        If ChkUpper.Checked = True Then
            strFileLha = pAdd_PathFile(strPathTemp, UCase(pGetFilePathName2FileName(strFileLha)))
        End If
        CmdCloseLog.Text = mMSG_LOGCLOSE
        LstLog.Visible = True
        ' Each run appends a separator, the name and a timestamp to the log instead of clearing
        ' it. LstCopy is cleared so that only this run's archive is copied.
        pAddListBoxItem("----------------------------------------------------------", LstLog, True, False, True, False, False, False, True)
        pAddListBoxItem("圧縮ファイル名:" & strLhaFileName, LstLog, True, False, True, False, False, False, True)
        pAddListBoxItem("作成ログ:" & Format(Now(), "yyyy/MM/dd HH:mm:ss"), LstLog, True, False, True, False, False, False, True)
        LstCopy.Items.Clear()

        ' 全体を圧縮...
        bolFolderOK = False
        For i = 0 To LstFile.Items.Count - 1

            strFile = LstFile.Items(i).ToString()
            If System.IO.File.Exists(strFile) = False And System.IO.Directory.Exists(strFile) = False Then
                ' ファイルフォルダの存在無し
                Continue For
            End If

            Dim attr As System.IO.FileAttributes = System.IO.File.GetAttributes(strFile)

            If (attr And System.IO.FileAttributes.Directory) = System.IO.FileAttributes.Directory Then
                ' フォルダのとき
                bolFolderOK = True
                strFolder = strFile
                Exit For
            Else
                ' ファイルのとき
                bolFolderOK = False
            End If
        Next


        For i = 0 To LstFile.Items.Count - 1

            '必要な情報を入手
            strFile = LstFile.Items(i).ToString()
            ' strFileTemp ends up as the bare name without extension, and strExt is the uppercased
            ' extension used by the conversion checks.
            strFileTemp = pGetFilePathName2FileName(strFile)
            strExt = UCase(pGetFileName2ExtendName(strFile))
            strFileTemp = pGetFileName2NoExtend(strFileTemp)

            If bolChkPDF Then
                ' PDFファイルが指定されたとき、PowerPointをチェックするとき
                If strExt = "PDF" Then
                    ' ファイル名をPDFに変換
                    strFilePDF = pGetFileName2NoExtend(strFile) & ".pdf"
                    pFileChkDelete(strFilePDF, "")
                    ' ファイルをパワーポイントに変換してＰＰＴ
                    pPPTConvPDF(strFile, Not mbolAllZip, "")
                    '1秒待機
                    pSleepDoEvents(1000)
                End If
            End If

            ' With PowerPoint conversion on, the target PDF path is the item's path without its
            ' extension plus ".pdf", so D:\doc\Plan.pptx gives D:\doc\Plan.pdf. Any old PDF there
            ' is removed first. After a one-second wait, the PDF is archived in place of the
            ' presentation if it exists; otherwise the presentation itself is archived.
            If bolChkPPT Then
                ' ファイルをパワーポイントに変換してＰＰＴ
                If strExt = "PPT" Or strExt = "PPTX" Then
                    ' ファイル名をPDFに変換
                    strFilePDF = pGetFileName2NoExtend(strFile) & ".pdf"
                    pFileChkDelete(strFilePDF, "")
                    pRetVal = pPPTConvPDF(strFilePDF, Not mbolAllZip, "")
                    ' 1秒待機
                    pSleepDoEvents(1000)
                    pRetVal = pChk_File(strFilePDF)
                    If pRetVal = eRetCode.failed Then
                        ' PDF変換エラー
                    Else
                        strFile = strFilePDF

                    End If
                End If
            End If

            ' Entries that no longer exist are skipped without a log line. They do not count as
            ' archiver failures.
            If System.IO.File.Exists(strFile) = False And System.IO.Directory.Exists(strFile) = False Then
                ' ファイルフォルダの存在無し
                Continue For
            End If

            ' strExt still holds the original extension, so a converted presentation qualifies,
            ' and strFile is then its PDF. strHisDateStr is reused here as the destination path in
            ' the output folder.
            If bolChkPDFCopy Then
                If strExt = "PDF" Or strExt = "PPT" Or strExt = "PPTX" Then
                    ' PDFファイルの場合、保管先へコピー
                    strHisDateStr = pGetFilePathName2FileName(strFile)
                    strHisDateStr = pAdd_PathFile(strPutPath, strHisDateStr)
                    pFileDeleteCopy(strFile, strHisDateStr)
                    pSleepDoEvents(500)
                End If
            End If
            ' 一時フォルダの圧縮ファイルの複写
            pAddListBoxItem(vbTab & strFile, LstLog, False, False, True, False, True, False, True)

            ' Folders are logged with size 0, and only files report their length.
            Dim attr As System.IO.FileAttributes = System.IO.File.GetAttributes(strFile)

            If (attr And System.IO.FileAttributes.Directory) = System.IO.FileAttributes.Directory Then
                ' フォルダのとき
                dblSize = 0
                bolDirectory = True
            Else
                ' ファイルのとき
                dblSize = FileLen(strFile)
                bolDirectory = False
            End If

            pAddListBoxItem(vbTab & "FileSize:" & Format(dblSize, "#,##0"), LstLog, False, False, True, False, True, False, True)
            If rdoZip.Checked Then

                'Zip形式の場合の処理
                If bolDirectory Then
                    strTargetPath = pGetFilePathName2PathNameNet(strFile)
                    System.IO.Directory.SetCurrentDirectory(strTargetPath)
                    strFile = pGetFilePathName2FileNameNet(strFile)
                    strCmd = "-g -q -r """ & strFileLha & """ """ & strFile & """"
                Else
                    strCmd = "-g -q -j """ & strFileLha & """ """ & strFile & """"
                End If

                pRetVal = pZip32J(Me.Handle, strCmd, strRetval)
            Else
                'Lha形式の場合の処理
                ' A folder is not handed to LHA: its command is left empty, so the call fails and
                ' the folder is skipped instead of the previous item's command running again.
                If Not bolDirectory Then
                    strCmd = " a -r1 -n1 """ & strFileLha & """ """ & strFile & """"
                Else
                    strCmd = ""
                End If

                ' LHA's "a" command adds the item to the archive named in quotes, which the
                ' earlier items may already have created.
                pRetVal = pLha_FileName2LhaFile(IntPtr.Zero, strCmd, strRetval)

            End If

            ' A failed item is not added to LstCopy. If every item fails, LstCopy stays empty and
            ' nothing is copied.
            If pRetVal = eRetCode.failed Then
                ' 圧縮失敗
                Continue For
            End If

            ' ログの展開...
            pAddListBoxItem(strFileLha, LstCopy, True, False, True, False, False, False, True)
        Next

        '----------------------------------------------------------
        '   圧縮したTEMPパス/ファイルのコピー制御
        '----------------------------------------------------------
        If Trim(TxtPathPut.Text) <> "" Then
            ' 複写先のフォルダが割り当てられているとき.

            ' パス設定
            strPath = TxtPathPut.Text
            strMsg = "指定フォルダへ複写..." & strPath
            pAddListBoxItem(strMsg, LstLog, False, False, True, False, True, False, True)

            For i = 0 To LstCopy.Items.Count - 1
                bolErr = False
                ' 複写したファイル作成
                strFileLzhName = pGetFilePathName2FileName(LstCopy.Items(i).ToString())
                ' The output path is the output folder plus the temp archive's file name.
                strFileLzhName = pAdd_PathFile(strPath, strFileLzhName)

                If System.IO.File.Exists(strFileLzhName) Then
                    ' 既存のファイルが存在するとき
                    Try
                        If ChkHistory.Checked = True Then
                            infFile = pGetFileInfo(strFileLzhName, False, True)

                            If infFile.retCode = eRetCode.failed Then
                                strHisDateStr = Format(Now(), "yyyyMMdd")
                            Else
                                strHisDateStr = Format(infFile.DateCreate, "yyyyMMdd")
                            End If

                            strHistoryFile = pGetFilePathName2FileName(strFileLzhName)
                            strHistoryFile = pAdd_PathFile(strHistorySubPath, strHistoryFile & "_" & strHisDateStr)

                            pFileDeleteCopy(strFileLzhName, strHistoryFile)
                        End If

                        ' The old archive must be gone before the copy, because File.Copy without
                        ' an overwrite flag throws when the target exists. A failed delete sets
                        ' bolErr, so the copy is skipped and only logged.
                        pRetVal = pFileChkDelete(strFileLzhName, strRetval)
                        If pRetVal = eRetCode.failed Then
                            bolErr = True
                            strMsg = "複写先の圧縮ファイル削除に失敗しました."
                            strMsg = strMsg & vbCrLf & " " & strRetval
                            strMsg = strMsg & vbCrLf & "Delete file:" & strFileLzhName
                            strMsg = strMsg & vbCrLf & "のエラーがありました."
                            pAddListBoxItem(strMsg, LstLog, False, False, True, False, True, False, True)
                        End If
                    Catch ex As Exception
                        bolErr = True
                        strMsg = "複写先の圧縮ファイル削除に失敗しました."
                        strMsg = strMsg & vbCrLf & " " & ex.Message
                        strMsg = strMsg & vbCrLf & "Delete file:" & strFileLzhName
                        strMsg = strMsg & vbCrLf & "のエラーがありました."
                        pAddListBoxItem(strMsg, LstLog, False, False, True, False, True, False, True)
                    End Try
                End If
                If bolErr = False Then
                    ' =====================================================
                    '   ここから複写処理
                    ' =====================================================
                    Try
                        ' The temp archive is deleted only after a successful copy, so a failed
                        ' copy leaves it in the temp folder.
                        System.IO.File.Copy(LstCopy.Items(i).ToString(), strFileLzhName)
                        System.IO.File.Delete(LstCopy.Items(i).ToString())

                        strMsg = vbTab & "複写完了..." & strFileLzhName
                        pAddListBoxItem(strMsg, LstLog, False, False, True, False, True, False, True)

                    Catch ex As Exception
                        bolErr = True
                        strMsg = "一時圧縮ファイルの複写に失敗しました."
                        strMsg = strMsg & vbCrLf & " " & ex.Message
                        strMsg = strMsg & vbCrLf & "from File:" & LstCopy.Items(i).ToString()
                        strMsg = strMsg & vbCrLf & "to File:" & strFileLzhName
                        strMsg = strMsg & vbCrLf & "のエラーがありました."
                        pAddListBoxItem(strMsg, LstLog, False, False, True, False, True, False, True)
                    End Try
                End If
                If bolErr = True Then
                    bolisErrDelete = True
                End If
            Next
        End If

        ' A single run re-adds the name to the combo and saves the definition again, then
        ' re-enables the buttons. ZipAll does both for a batch run.
        If bolAllRun = False Then
            pAddComboBoxItem(strLhaFileName, CmbLhaFile, True, False, False)
            GetSaveArchiveSetting(strLhaFileName, eGetSave.eSave)
            pEnabledCommandBoutton(Me, True, False, True)
        End If


        Try
            ' Restores the working directory that the folder branch may have changed. A failure
            ' here is ignored.
            System.IO.Directory.SetCurrentDirectory(strSaveTarget)
        Catch ex As Exception

        End Try


        ' DateDiff with "s" gives whole elapsed seconds from the run's start time.
        pAddListBoxItem(vbTab & "処理時間:" & DateDiff("s", dtStart, Now()) & "秒", LstLog, False, False, True, False, False, False, True)

        pShowMessageLabel(Me, lblMessage, False, "", 3)

        ' The log was made visible at the start of the run, so the log button is shown with it.
        CmdCloseLog.Visible = LstLog.Visible
        lblMessageStatus.Text = ""

        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Global settings are kept in aldafenLhaPack.ini, one KEY:value per line.
    ''' </summary>
    Private Sub GetSaveSetting(bolGet As eGetSave)
        ' Settings live in a subfolder of the application folder that is named by
        ' pGetApp2RouteName. It is created if missing, for both reading and writing.
        Dim strDirName As String = pGetPath2GalratecAppExeRoute() & "\" & pGetApp2RouteName()
        Dim strFileName As String
        Dim strReadText As String
        Dim intLength As Integer = 0
        Dim strKey As String
        Dim strKeyData As String = ""
        Dim bolChecked As Boolean = False

        'フォルダ生成
        pCreatePath(strDirName)

        strFileName = pAdd_PathFile(strDirName, "aldafenLhaPack.ini")

        If bolGet = eGetSave.eGet Then

            '------------------------------------------------------------------
            '   保存データの読み込み
            '------------------------------------------------------------------
            If System.IO.File.Exists(strFileName) = False Then Exit Sub

            'ファイル1行目の読み込み時処理を行う.
            Dim objReader As IO.StreamReader =
                New IO.StreamReader(strFileName)
            Try
                Do

                    'ファイル読み込み
                    strReadText = objReader.ReadLine()

                    ' At end of file ReadLine returns Nothing, which VB string comparison treats
                    ' as equal to "", so the body skips it and the loop condition then ends the
                    ' loop.
                    If strReadText <> "" Then
                        ' Lines are split at the first colon, and the key keeps it. For
                        ' "PATH_TEMP:C:\Temp" the colon is at position 10, which gives the key
                        ' "PATH_TEMP:" and the value "C:\Temp". Colons inside the value survive.
                        ' Lines with no colon, such as the dashed header lines, are ignored.
                        intLength = InStr(strReadText, mKEY_KUGI)

                        If intLength > 0 Then
                            strKey = Mid(strReadText, 1, intLength)
                            strKeyData = Mid(strReadText, intLength + 1)
                            ' Booleans are written with Boolean.ToString as "True" or "False" and
                            ' compared uppercased, so any casing of true reads as True and
                            ' everything else as False.
                            If UCase(strKeyData) = "TRUE" Then
                                bolChecked = True
                            Else
                                bolChecked = False
                            End If
                            ' Unknown keys, such as the "# File Make Date" header, match no case
                            ' and are ignored.
                            Select Case strKey
                                Case "PATH_TEMP:"
                                    TxtPathTemp.Text = strKeyData
                                Case "PATH_PUT:"
                                    TxtPathPut.Text = strKeyData
                                Case "PATH_UPPER:"
                                    ChkUpper.Checked = bolChecked
                                Case "HISTORY:"
                                    ChkHistory.Checked = bolChecked
                                Case "CHK_PDFCONV:"
                                    ChkPDFConvert.Checked = bolChecked
                                Case "CHK_PDFCOPY:"
                                    ChkPDFCopy.Checked = bolChecked
                                Case "CHK_PPTCONV:"
                                    ChkPPt.Checked = bolChecked
                                Case "TXT_URL:"
                                    txtURL.Text = strKeyData
                                Case "TXT_URL2:"
                                    txtURL2.Text = strKeyData
                            End Select
                        End If
                    End If
                Loop While strReadText IsNot Nothing
                objReader.Close()

            Catch ex As Exception
                ' 何もしない
            End Try


        Else
            '------------------------------------------------------------------
            '   リストの保存データの書き込み
            '------------------------------------------------------------------
            If System.IO.File.Exists(strFileName) Then

                ' 存在する場合には削除
                Try
                    System.IO.File.Delete(strFileName)
                Catch ex As Exception
                End Try
                ' If the old file could not be deleted, the method returns without writing, and
                ' the file on disk stays as it was.
                If System.IO.File.Exists(strFileName) Then Exit Sub

            End If

            ' 書き込み開始
            Dim objWriter As New System.IO.StreamWriter(strFileName) 'ファイルを開く

            ' ログデータ
            Try
                objWriter.WriteLine("------------------------------------------------------")
                objWriter.WriteLine("# File Make Date:" & Format(Now(), "yyyy/MM/dd HH:mm:ss"))
                objWriter.WriteLine("------------------------------------------------------")

                ' Each key is written with a colon and the same spelling the read side matches in
                ' its Select Case.
                objWriter.Write("PATH_TEMP:" & TxtPathTemp.Text & vbCrLf)
                objWriter.Write("PATH_PUT:" & TxtPathPut.Text & vbCrLf)
                objWriter.Write("PATH_UPPER:" & ChkUpper.Checked.ToString() & vbCrLf)
                objWriter.Write("HISTORY:" & ChkHistory.Checked.ToString() & vbCrLf)
                objWriter.Write("CHK_PDFCONV:" & ChkPDFConvert.Checked.ToString() & vbCrLf)
                objWriter.Write("CHK_PDFCOPY:" & ChkPDFCopy.Checked.ToString() & vbCrLf)
                objWriter.Write("CHK_PPTCONV:" & ChkPPt.Checked.ToString() & vbCrLf)
                objWriter.Write("TXT_URL:" & txtURL.Text & vbCrLf)
                objWriter.Write("TXT_URL2:" & txtURL2.Text & vbCrLf)

                objWriter.Close()
            Catch ex As Exception
            End Try


        End If


    End Sub

    ''' <summary>
    ''' Per-archive settings are kept in &lt;name&gt;.ini in the folder given by
    ''' pGetPath2GalratecAppExeRoute, and the file list is read or saved along with them.
    ''' </summary>
    Private Sub GetSaveArchiveSetting(strArchiveName As String, bolGet As eGetSave)
        ' The .ini is named after the definition and sits directly in the application folder.
        Dim strDirName As String = pGetPath2GalratecAppExeRoute(), strFileName As String = ""
        Dim strReadText As String
        Dim intLength As Integer = 0
        Dim strKey As String
        Dim strKeyData As String = ""
        Dim bolChecked As Boolean = False

        strFileName = pAdd_PathFile(strDirName, strArchiveName & ".ini")

        If bolGet = eGetSave.eGet Then

            '------------------------------------------------------------------
            '   保存データの読み込み
            '------------------------------------------------------------------
            rdoZip.Checked = True
            rdoLha.Checked = False
            chkFolderOK.Checked = False
            If System.IO.File.Exists(strFileName) = False Then Exit Sub

            'ファイル1行目の読み込み時処理を行う.
            Dim objReader As IO.StreamReader =
                New IO.StreamReader(strFileName)

            Do While True

                'ファイル読み込み
                strReadText = objReader.ReadLine()
                If strReadText Is Nothing Then
                    Exit Do
                End If

                If strReadText <> "" Then
                    intLength = InStr(strReadText, mKEY_KUGI)

                    If intLength > 0 Then
                        strKey = Mid(strReadText, 1, intLength)
                        strKeyData = Mid(strReadText, intLength + 1)
                        If UCase(strKeyData) = "TRUE" Then
                            bolChecked = True
                        Else
                            bolChecked = False
                        End If

                        ' Both TYPE keys are written, and whichever line is read last sets both
                        ' option buttons. The save order is ZIP then LHA, so the TYPE_LHA line
                        ' decides.
                        If strKey = "TYPE_ZIP:" Then
                            rdoZip.Checked = bolChecked
                            rdoLha.Checked = Not bolChecked
                        ElseIf strKey = "TYPE_LHA:" Then
                            rdoLha.Checked = bolChecked
                            rdoZip.Checked = Not bolChecked
                        ElseIf strKey = "ZIP_FOLDER:" Then
                            chkFolderOK.Checked = bolChecked
                        End If
                    End If
                End If
            Loop
            objReader.Close()


        Else

            If System.IO.File.Exists(strFileName) Then

                ' 存在する場合には削除
                Try
                    System.IO.File.Delete(strFileName)
                Catch ex As Exception
                End Try
                ' A file that cannot be deleted is left as it was, and the method returns before
                ' the file list is saved too.
                If System.IO.File.Exists(strFileName) Then Exit Sub

            End If

            Try
                ' 書き込み開始
                Dim objWriter = New System.IO.StreamWriter(strFileName) 'ファイルを開く

                objWriter.WriteLine("------------------------------------------------------")
                objWriter.WriteLine("# File Make Date:" & Format(Now(), "yyyy/MM/dd HH:mm:ss"))
                objWriter.WriteLine("------------------------------------------------------")
                objWriter.WriteLine("TYPE_ZIP:" & rdoZip.Checked.ToString())
                objWriter.WriteLine("TYPE_LHA:" & rdoLha.Checked.ToString())
                objWriter.WriteLine("ZIP_FOLDER:" & chkFolderOK.Checked.ToString())
                objWriter.Close()

            Catch ex As Exception
            End Try
        End If

        ' The file list always follows the options in the same direction, reading or saving.
        GetSaveArchiveFileList(strArchiveName, bolGet)

    End Sub

    Private Sub GetSaveArchiveFileList(strArchiveName As String, bolGet As eGetSave)
        Err.Clear()
        ' No list file is read or written for the prompt entry, for a name with forbidden
        ' characters, or for an empty name.
        If strArchiveName = mMSG_NEW Then Exit Sub
        If pisNGAscii(strArchiveName) Then
            Exit Sub
        End If
        Select Case strArchiveName
            Case ""
                Exit Sub
            Case Else
        End Select

        Dim strFileName As String, strSettingName As String = pAdd_PathFile(pGetPath2GalratecAppExeRoute(), "Setting")
        Dim strRecord As String = ""

        'フォルダ生成
        pCreatePath(strSettingName)

        ' Lists are stored as <name>_lha.lst in a Setting subfolder, which is created on every
        ' call.
        strFileName = pAdd_PathFile(strSettingName, strArchiveName & "_lha.lst")
        Dim i As Integer

        If bolGet = eGetSave.eGet Then

            '------------------------------------------------------------------
            '   保存データの読み込み
            '------------------------------------------------------------------
            LstFile.Items.Clear()

            If System.IO.File.Exists(strFileName) = False Then Exit Sub

            'ファイル1行目の読み込み時処理を行う.
            Dim objReader As IO.StreamReader =
                New IO.StreamReader(strFileName)

            Try

                Do While True

                    'ファイル読み込み
                    strRecord = objReader.ReadLine()
                    If strRecord Is Nothing Then
                        Exit Do
                    End If

                    If strRecord <> "" Then
                        ' Blank lines are skipped, and each other line becomes one list entry.
                        pAddListBoxItem(strRecord, LstFile, True, False, False, False, False, False, True)
                    End If

                Loop
                objReader.Close()

            Catch ex As Exception
            End Try

        Else

            If System.IO.File.Exists(strFileName) Then

                ' 存在する場合には削除
                Try
                    System.IO.File.Delete(strFileName)
                Catch ex As Exception
                End Try
                If System.IO.File.Exists(strFileName) Then Exit Sub

            End If

            ' After the old file is deleted, an empty list writes nothing, so a later read of this
            ' name gives an empty list.
            If LstFile.Items.Count = 0 Then Exit Sub

            Dim objWriter As New System.IO.StreamWriter(strFileName) 'ファイルを開く

            ' ログデータ
            Try
                For i = 0 To LstFile.Items.Count - 1
                    objWriter.WriteLine(LstFile.Items(i).ToString)
                Next

                objWriter.Close()

            Catch ex As Exception
            End Try

        End If

    End Sub

    Private Sub GetSaveArchiveNameFileList(bolGet As eGetSave)

        Dim strFileName As String = "", strRecord As String = "", strMsg As String = ""
        ' The definition-name list file sits in the application folder, one name per line.
        strFileName = pAdd_PathFile(pGetPath2GalratecAppExeRoute(), "nasuarc.lst")
        Dim i As Integer

        If bolGet = eGetSave.eGet Then

            '------------------------------------------------------------------
            '   保存データの読み込み
            '------------------------------------------------------------------
            CmbLhaFile.Items.Clear()
            ' The prompt entry is added first on every load, ahead of the stored names.
            pAddComboBoxItem(mMSG_NEW, CmbLhaFile, True, False, False)

            If System.IO.File.Exists(strFileName) = False Then Exit Sub

            'ファイル1行目の読み込み時処理を行う.
            Dim objReader As IO.StreamReader =
                New IO.StreamReader(strFileName)

            Try

                Do While True

                    'ファイル読み込み
                    strRecord = objReader.ReadLine()
                    If IsNothing(strRecord) Then
                        Exit Do
                    End If

                    ' Lines whose first character is "#" are skipped.
                    If InStr(strRecord, "#") = 1 Then
                        ' 無効レコード
                        Continue Do
                    End If

                    ' This depends on GetSaveSetting having already loaded ChkUpper, which Load
                    ' arranges by calling it first.
                    If ChkUpper.Checked = True Then
                        strRecord = strRecord.ToUpper
                    End If
                    pAddComboBoxItem(strRecord, CmbLhaFile, True, False, False)

                Loop

            Catch ex As Exception
            Finally
                objReader.Close()
            End Try

        Else
            '------------------------------------------------------------------
            '   定義リストの保存データの書き込み
            '------------------------------------------------------------------
            If CmbLhaFile.Text <> "" Then
                ' The current combo text is added before writing, so a name only typed into the
                ' combo is kept.
                pAddComboBoxItem(CmbLhaFile.Text, CmbLhaFile, True, False, False)
            End If
            If System.IO.File.Exists(strFileName) Then

                ' 存在する場合には削除
                Try
                    pFileDelete(strFileName, "")
                Catch ex As Exception
                End Try
                If System.IO.File.Exists(strFileName) Then Exit Sub

            End If

            Dim objWriter As New System.IO.StreamWriter(strFileName) 'ファイルを開く

            ' ログデータ
            Try
                ' Every combo item is written, the prompt entry included. The readers of this list
                ' and ZipAll skip the prompt by comparing names.
                For i = 0 To CmbLhaFile.Items.Count - 1
                    objWriter.WriteLine(CmbLhaFile.Items(i).ToString)
                Next

                objWriter.Close()

            Catch ex As Exception
                strMsg = "GetSaveLhaFileListの保存でエラーがありました."
                strMsg = strMsg & vbCrLf & " " & ex.Message
                strMsg = strMsg & vbCrLf & "でエラーがありました."
                MsgBox(strMsg, MsgBoxStyle.Critical, "確認")
            End Try

        End If

    End Sub

    '------------------------------------------------------------------
    '   処理メソッド
    '------------------------------------------------------------------
    Private Sub ZipAll()
        Dim i As Integer = 0
        ' The count is taken once for the title. It includes the prompt entry, so with four names
        ' the title runs from "zip... 1 / 5" to "zip... 5 / 5".
        Dim strTitle As String = Me.Text, intCountMax As Integer = CmbLhaFile.Items.Count

        mbolLhaRun = True
        mbolAllZip = True
        ' The combo text is cleared while mbolLhaRun is set, so the change handlers return without
        ' saving or loading.
        CmbLhaFile.Text = ""
        pEnabledCommandBoutton(Me, False, False, True)

        For i = 0 To CmbLhaFile.Items.Count - 1

            Me.Text = "zip... " & (i + 1).ToString() & " / " & intCountMax.ToString()
            Application.DoEvents()

            If CmbLhaFile.Items(i).ToString() = mMSG_NEW Then
                Continue For
            End If
            ' Entries that pIn2String reduces to an empty string are skipped.
            If pIn2String(CmbLhaFile.Items(i), False, "", False) = "" Then
                ' 未設定ならスキップ
                Continue For
            End If

            ' コンボボックスで選択された値をもとに定義を確認
            GetSaveArchiveSetting(CmbLhaFile.Items(i).ToString(), eGetSave.eGet)

            ' bolAllRun True leaves the buttons disabled between archives and does not re-add each
            ' name to the combo.
            ZipFile(CmbLhaFile.Items(i).ToString(), True)
            ' 0.5秒待機
            pSleepDoEvents(500)

        Next

        ' リストをクリアする
        LstFile.Items.Clear()
        ' No archive is remembered as shown, so the next choice saves nothing over it.
        mPrevLhaFile = ""
        If LstLog.Visible = True Then
            ' ログを開いているとき
            LstLog.Focus()
        End If

        pEnabledCommandBoutton(Me, True, False, True)

        ' ZipFile hides this label after each archive, and it is hidden once more here.
        lblMessage.Visible = False
        ' Restores the title that the progress text replaced.
        Me.Text = strTitle
        ' The flags are cleared last, after the combo and list changes above, so the handlers stay
        ' idle until the batch is over.
        mbolLhaRun = False
        mbolAllZip = False
        Application.DoEvents()
    End Sub
End Class
