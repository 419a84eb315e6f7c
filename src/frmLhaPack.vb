''' <summary>
''' Packs named sets of files into a ZIP or LZH archive in a temporary folder, then moves each
''' result to an output folder. CmbLhaFile lists the archive names plus a placeholder entry for
''' starting a new one. When the selection changes, the definition shown until then (its format
''' choice and file list, stored in per-name files) is saved under mPrevLhaFile and the chosen one
''' is loaded. Load reads the common settings and the name list, and FormClosing writes them back.
''' LhaFile runs one archive, logging to LstLog and collecting finished temp archives in LstCopy
''' before the copy step. LhaAll repeats it for every name, with mbolLhaRun set so the combo
''' handlers do nothing meanwhile.
''' </summary>
Public Class frmLhaPack

    ''' <summary>
    ''' Every settings key includes this separator. A line is split at its first separator, and the
    ''' left part including the separator is compared with constants such as "PATH_TEMP:".
    ''' </summary>
    Private Const mKEY_KUGI As String = ":" '設定ファイルのキー区切り
    ''' <summary>
    ''' Placeholder entry that the load code puts into the combo before any stored name. Start,
    ''' drop, delete, add-new and run-all treat it as "no name", and the list code refuses to store
    ''' files under it.
    ''' </summary>
    Private Const mMSG_NEW As String = "<新しい圧縮ファイルを入力して下さい>"
    Private Const mMSG_LOGCLOSE As String = "ログを閉じる"
    Private Const mMSG_LOGOPEN As String = "ログを開く"

    ''' <summary>
    ''' Re-entry guard for CmbLhaFile_Click, so the recording of the previous name cannot run inside
    ''' itself.
    ''' </summary>
    Private mbolChangeLhaFileName As Boolean = False
    ''' <summary>
    ''' Name whose definition is currently shown in LstFile. SelectedIndexChanged saves under this
    ''' name before loading the new one, and an empty value means there is nothing to save.
    ''' </summary>
    Private mPrevLhaFile As String = ""
    ''' <summary>
    ''' Holds the Yes/No answer from the delete and run-all confirmations.
    ''' </summary>
    Private mRetval As Integer = 0
    ''' <summary>
    ''' While it is True, CmbLhaFile_Click and CmbLhaFile_SelectedIndexChanged return at once, so
    ''' LhaAll's own changes to the combo neither save nor load definitions.
    ''' </summary>
    Private mbolLhaRun As Boolean = False '一括実行中かを表す

    Private Sub frmLhaPack_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Form layout is saved first, then the common settings, then the name list. In save mode
        ' the name-list step first adds the current combo text to the list, so a typed name that
        ' was never run is kept.
        pGetSaveFormSetting(eGetSave.eSave, Me, False, False, True)
        GetSaveSetting(eGetSave.eSave)
        GetSaveArchiveNameFileList(eGetSave.eSave)
    End Sub

    ''' <summary>
    ''' KeyPreview, set at load, lets the form see Ctrl+V before the combo does. Pasting into the
    ''' combo is allowed only when it is empty or shows the placeholder, so an existing archive name
    ''' cannot be overwritten by a paste.
    ''' </summary>
    Private Sub frmLhaPack_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim strBefore As String
        Dim strMsg As String
        Select Case e.KeyCode
            Case Keys.V
                If e.Control Then
                    If LCase(Me.ActiveControl.Name) = LCase(CmbLhaFile.Name) Then
                        If Not IsNull(CmbLhaFile.Text, True) Then
                            If CmbLhaFile.Text = mMSG_NEW Then
                            Else
                                ' SuppressKeyPress keeps the keystroke from reaching the combo,
                                ' and the saved text is put back after the message box in case
                                ' anything changed meanwhile.
                                e.SuppressKeyPress = True
                                strBefore = CmbLhaFile.Text
                                strMsg = "新規以外は、複写できません."
                                MsgBox(strMsg, MsgBoxStyle.Critical, "確認")
                                CmbLhaFile.Text = strBefore
                            End If
                        End If
                    End If
                End If
        End Select
    End Sub

    Private Sub frmLhaPack_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Only files dropped onto LstFile are accepted. The log and copy lists start hidden
        ' because they are shown only during and after a run.
        LstFile.AllowDrop = True '入力ファイルのドロップの許可
        LstLog.Visible = False
        LstCopy.Visible = False
        Me.KeyPreview = True
        CmdCloseLog.Text = mMSG_LOGOPEN
        '
        '共通の設定ファイルを読み込む
        pGetSaveFormSetting(eGetSave.eGet, Me, False, False, True)
        ' Common settings are read before the name list. The temp-folder default is applied
        ' afterwards, so a stored path wins and only an empty one falls back.
        GetSaveSetting(eGetSave.eGet)

        GetSaveArchiveNameFileList(eGetSave.eGet)
        ' An empty stored temp path, for example on the first start with no settings file, is
        ' replaced by the application's default temp folder.
        If IsNull(TxtPathTemp.Text, True) Then
            TxtPathTemp.Text = pGetPath2AppTemp() 'デフォルトtempフォルダー設定
        End If
    End Sub

    Private Sub CmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The checks run in order: placeholder name, empty file list, output folder equal to temp
    ''' folder, and forbidden characters via pisNGAscii. The first failing check shows its message
    ''' and stops. The name is then upper-cased, so "backup" becomes "BACKUP" and the temp archive
    ''' becomes BACKUP.ZIP or BACKUP.LZH.
    ''' </summary>
    Private Sub CmdStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdStart.Click
        Dim strMsg As String = ""
        Dim strFileName As String = ""
        If CmbLhaFile.Text = mMSG_NEW Then
            strMsg = "圧縮ファイル名を指定して下さい."
            MsgBox(strMsg, MsgBoxStyle.Critical, "確認")
            Exit Sub
        End If
        If LstFile.Items.Count = 0 Then
            strMsg = "圧縮するファイルが未設定です."
            MsgBox(strMsg, MsgBoxStyle.Critical, "確認")
            Exit Sub
        End If
        ' The copy step deletes an existing file of the same name in the output folder before
        ' copying from temp, and with one shared folder that file is the archive just built. The
        ' comparison is on exact text, so "C:\a" and "C:\a\" count as different.
        If TxtPathPut.Text = TxtPathTemp.Text Then
            strMsg = "複写先と一時保管先が同じです."
            MsgBox(strMsg, MsgBoxStyle.Critical, "確認")
            Exit Sub
        End If
        If pisNGAscii(CmbLhaFile.Text) Then
            strMsg = "圧縮ファイル名に禁止文字が含まれています."
            MsgBox(strMsg, MsgBoxStyle.Critical, "確認")
            Exit Sub
        End If
        strFileName = UCase(CmbLhaFile.Text)
        LhaFile(strFileName)
    End Sub

    Private Sub LstFile_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LstFile.DoubleClick
        ' A double-click behaves like the "open folder" menu item for the selected entry.
        objMenuOpenFolder_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Files can be added only after a real archive name is chosen, so the list always belongs to a
    ''' named definition.
    ''' </summary>
    Private Sub LstFile_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles LstFile.DragDrop

        Dim strFile() As String
        Dim i As Integer
        Dim strLogFile As String
        Dim intFolderCNT As Integer
        Dim strMsg As String = "圧縮ファイル名が指定されていないので追加できません."
        Dim intInputFileAttribute As IO.FileAttributes

        If IsNull(CmbLhaFile.Text, True) Then
            MsgBox(strMsg, MsgBoxStyle.Critical, "確認")
            Exit Sub
        End If
        If CmbLhaFile.Text = mMSG_NEW Then
            MsgBox(strMsg, MsgBoxStyle.Critical, "確認")
            Exit Sub
        End If

        intInputFileAttribute = IO.File.GetAttributes(pGetPath2GalratecAppExeRoute())
        intFolderCNT = 0
        ' The FileDrop data arrives as an array holding one full path per dropped item.
        strFile = CType(e.Data.GetData(DataFormats.FileDrop), String())
        '既存のリストボックスに追加
        '
        '追加する時点で並び替えをOffしておき
        '追加を行う
        '追加終了後並び替えをOnにする
        '
        LstFile.Sorted = False
        Application.DoEvents()
        For i = 0 To strFile.Length - 1
            ' The Directory bit is tested with And, so a folder that also carries other attribute
            ' flags is still recognised and skipped.
            intInputFileAttribute = IO.File.GetAttributes(strFile(i))
            If (intInputFileAttribute And IO.FileAttributes.Directory) = IO.FileAttributes.Directory Then
                intFolderCNT = intFolderCNT + 1
            Else
                strLogFile = strFile(i)
                pAddListBoxItem(strLogFile, LstFile, True, False, True, False, False, False)
            End If
        Next
        ' Folders are counted instead of reported one by one, so a drop with several folders shows
        ' a single message after all the files are added.
        If intFolderCNT > 0 Then
            strMsg = "フォルダは追加できませんでした."
            MsgBox(strMsg, MsgBoxStyle.Critical, "確認")
        End If
        ' Sorting is switched back on only after the whole batch is added, so the list re-sorts
        ' once rather than on every insert.
        LstFile.Sorted = True
        Application.DoEvents()
    End Sub

    Private Sub LstFile_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles LstFile.DragEnter
        ' Every drag over the list is offered as a copy. DragDrop then reads only the FileDrop
        ' format.
        e.Effect = DragDropEffects.Copy
    End Sub

    Private Sub objMenuDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objMenuDel.Click
        If LstFile.Items.Count > 0 Then
            If LstFile.SelectedIndex > -1 Then
                ' Remove works by value and takes the first item whose text matches the selected
                ' item's text.
                LstFile.Items.Remove(LstFile.SelectedItem.ToString())
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the displayed list is cleared. The stored list file changes the next time this
    ''' definition is saved.
    ''' </summary>
    Private Sub objMenuDelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objMenuDelAll.Click
        Dim strMsg As String = ""
        Dim intRetval As Integer
        strMsg = "ファイルリストをクリアします."
        intRetval = MsgBoxResult.No
        intRetval = MsgBox(strMsg, MsgBoxStyle.YesNo + MsgBoxStyle.Question, "確認")
        If intRetval = MsgBoxResult.Yes Then
            LstFile.Items.Clear()
        End If
    End Sub

    Private Sub CmdRefTemp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRefTemp.Click
        Dim strFolder As String
        ' An empty result leaves the current path as it is. Focus returns to the file list either
        ' way.
        strFolder = pOpenFolderDialog("フォルダを選択して下さい.", "", True)
        If strFolder <> "" Then
            TxtPathTemp.Text = strFolder
        End If
        LstFile.Focus()
    End Sub

    Private Sub CmdRefPut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRefPut.Click
        Dim strFolder As String
        ' Same as the temp-folder button, but for the output folder the archives are copied into.
        strFolder = pOpenFolderDialog("フォルダを選択して下さい.", "", True)
        If strFolder <> "" Then
            TxtPathPut.Text = strFolder
        End If
        LstFile.Focus()
    End Sub

    Private Sub CmbLhaFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbLhaFile.Click
        ' Records the name shown when the user opens the combo, so SelectedIndexChanged saves the
        ' definition under that name.
        If mbolLhaRun Then Exit Sub
        If mbolChangeLhaFileName Then Exit Sub
        mbolChangeLhaFileName = True
        If mPrevLhaFile <> CmbLhaFile.Text Then
            mPrevLhaFile = CmbLhaFile.Text
        End If
        mbolChangeLhaFileName = False
    End Sub

    Private Sub CmbLhaFile_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbLhaFile.SelectedIndexChanged
        ' For example, with "A" shown and "B" chosen, A's format and file list are written, B's
        ' are read into the radio buttons and LstFile, and mPrevLhaFile becomes "B".
        If mbolLhaRun Then Exit Sub
        If mPrevLhaFile <> "" Then
            pAddComboBoxItem(mPrevLhaFile, CmbLhaFile, True, False, False)
            GetSaveArchiveSetting(mPrevLhaFile, eGetSave.eSave)
        End If
        ' Choosing the placeholder empties the text so a new name can be typed, and clears the
        ' list so the new definition starts with no files.
        If CmbLhaFile.Text = mMSG_NEW Then
            CmbLhaFile.Text = ""
            LstFile.Items.Clear()
        Else
            GetSaveArchiveSetting(CmbLhaFile.Text, eGetSave.eGet)
        End If
        lblMessage.Text = ""
        mPrevLhaFile = CmbLhaFile.Text
        ' Any log from the previous archive is hidden, since it does not belong to the newly shown
        ' one.
        LstLog.Visible = False
    End Sub

    Private Sub CmdCloseLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCloseLog.Click
        ' The button caption always names the action the next click will take.
        LstLog.Visible = Not LstLog.Visible
        If LstLog.Visible Then
            CmdCloseLog.Text = mMSG_LOGCLOSE
            LstLog.Focus()
        Else
            CmdCloseLog.Text = mMSG_LOGOPEN
        End If
    End Sub

    Private Sub CmdTemp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdTemp.Click
        TxtPathTemp.Text = pGetPath2AppTemp() 'デフォルトtempフォルダー設定
    End Sub

    Private Sub CmdDelList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDelList.Click
        Dim strMsg As String = ""
        Dim strZipFile As String
        ' Deletion needs a stored name, so an empty combo and the placeholder are both refused
        ' with a message.
        If IsNull(CmbLhaFile.Text, True) Then
            strMsg = "削除する圧縮ファイル名が未選択です."
            MsgBox(strMsg, MsgBoxStyle.Critical, "確認")
        Else
            If CmbLhaFile.Text = mMSG_NEW Then
                strMsg = "新規追加は、削除できません."
                MsgBox(strMsg, MsgBoxStyle.Critical, "確認")
            Else
                strZipFile = CmbLhaFile.Text
                strMsg = strZipFile & "を圧縮リストから削除します."
                strMsg = strMsg & vbNewLine & "定義も削除されます."
                strMsg = strMsg & vbNewLine & "よろしいですか?"
                mRetval = MsgBox(strMsg, MsgBoxStyle.YesNo + MsgBoxStyle.Question, "確認")
                If mRetval = MsgBoxResult.Yes Then
                    LstFile.Items.Clear()
                    ' LstFile is already empty here. So this save rewrites the per-name .ini and
                    ' deletes the stored list file, and writes no new list, because the list
                    ' writer stops on an empty list.
                    GetSaveArchiveSetting(strZipFile, eGetSave.eSave)
                    ' Nothing remembers the deleted name, so neither the change handler nor the
                    ' closing save adds it back.
                    mPrevLhaFile = ""
                    ' Remove takes out the first combo item whose text equals the deleted name.
                    CmbLhaFile.Items.Remove(strZipFile)
                    CmbLhaFile.Text = ""
                    If LstLog.Visible Then
                        LstLog.Visible = False
                    End If
                End If

            End If
        End If
        CmbLhaFile.Focus()
    End Sub

    Private Sub CmdURL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdURL.Click
        ' An empty text does nothing. Otherwise the text is handed to the shell, which opens it
        ' with whatever program is registered for it, and any failure is shown with the exception
        ' message.
        If pIn2String(txtURL.Text, False, "") = "" Then
        Else
            Try
                System.Diagnostics.Process.Start(pIn2String(txtURL.Text, False, ""))
            Catch ex As Exception
                Dim strMsg As String = ""
                strMsg = "エラーがありました."
                strMsg = strMsg & vbNewLine & " " & ex.Message
                strMsg = strMsg & vbNewLine & "のエラーがありました."
                MsgBox(strMsg, MsgBoxStyle.Critical, "確認")
            End Try
        End If
    End Sub

    Private Sub CmdURL2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdURL2.Click
        ' Same as CmdURL_Click, for the second address box.
        If pIn2String(txtURL2.Text, False, "") = "" Then
        Else
            Try
                System.Diagnostics.Process.Start(pIn2String(txtURL2.Text, False, ""))
            Catch ex As Exception
                Dim strMsg As String = ""
                strMsg = "エラーがありました."
                strMsg = strMsg & vbNewLine & " " & ex.Message
                strMsg = strMsg & vbNewLine & "のエラーがありました."
                MsgBox(strMsg, MsgBoxStyle.Critical, "確認")
            End Try
        End If
    End Sub

    Private Sub objMenuOpenFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles objMenuOpenFolder.Click
        Dim strFile As String
        Dim strPath As String
        ' The folder part of the selected path is checked with pChk_Folder before Explorer opens
        ' it. The result goes into the shared pRetVal.
        If LstFile.Items.Count > 0 Then
            If LstFile.SelectedIndex > -1 Then
                strFile = LstFile.SelectedItem.ToString()
                strPath = pGetFilePathName2PathName(strFile)
                pRetVal = pChk_Folder(strPath)
                If pRetVal = eRetCode.failed Then
                    Dim strMsg As String = ""
                    strMsg = "フォルダが存在しません."
                    MsgBox(strMsg, MsgBoxStyle.Critical, "確認")
                Else
                    pOpenExplorer(strPath)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs one archive. It prepares the temp and history folders and deletes any leftover temp
    ''' archive. It saves the definition and logs a header, then compresses every existing entry
    ''' into one temp archive and copies that archive to the output folder. With bolAllRun the
    ''' buttons and combo are left to LhaAll.
    ''' </summary>
    Private Sub LhaFile(ByVal strLhaFileName As String, Optional ByVal bolAllRun As Boolean = False)

        Dim i As Integer = 0
        Dim strTempMsg As String = ""
        Dim strPathTemp As String = ""
        Dim strPathHis As String = ""
        Dim strFile As String
        Dim strName As String
        Dim strPathFileTemp As String
        Dim strPathFilePut As String
        Dim strPathFileHis As String
        Dim strHisDate As String = ""
        Dim strHisFile As String = ""
        Dim strFileType As String
        Dim strPathWork As String
        Dim strErrMsg As String = ""
        Dim dbl_fileLen As Double = 0
        Dim strMsg As String = ""
        Dim bolError As Boolean = False
        Dim bolError2 As Boolean = False
        Dim udtFileInfo As pinfFile
        Dim dtmUpDate As Date
        Dim bolFolder As Boolean = False
        Dim strFolder As String = ""
        Dim bolChkPDF As Boolean
        Dim bolLha As Boolean
        ' The PDF and LZH options are read once, so every entry in this run sees the same values.
        bolChkPDF = ChkPDFConv.Checked
        bolLha = rdoLha.Checked
        lblMessage.Text = strLhaFileName & "を処理中..."
        Application.DoEvents()

        strPathTemp = Trim(TxtPathTemp.Text)
        ' An empty temporary folder makes the run return without a message, and clears the
        ' busy text.
        If strPathTemp = "" Then
            lblMessage.Text = ""
            Exit Sub
        End If
        ' A missing temp folder is created rather than treated as an error.
        If Not IO.Directory.Exists(strPathTemp) Then
            pCreatePath(strPathTemp)
        End If
        ' History copies go under the output folder in "his_" plus the archive name. For example,
        ' output D:\out and name BACKUP give D:\out\his_BACKUP.
        If ChkHistory.Checked Then
            strPathHis = pAdd_PathFile(TxtPathPut.Text, "his_" & strLhaFileName)
            If Not IO.Directory.Exists(strPathHis) Then
                pCreatePath(strPathHis)
            End If
        End If
        ' The temp archive path is the temp folder plus the name and the format's extension. For
        ' example, C:\tmp with ZIP gives C:\tmp\BACKUP.ZIP.
        If rdoZip.Checked Then
            strPathFileTemp = pAdd_PathFile(strPathTemp, strLhaFileName & ".ZIP")
        Else
            strPathFileTemp = pAdd_PathFile(strPathTemp, strLhaFileName & ".LZH")
        End If

        ' A leftover archive is removed first, because every entry's command below adds into this
        ' same path. If it cannot be deleted the run stops before the buttons are disabled, so the
        ' form stays usable.
        If IO.File.Exists(strPathFileTemp) Then
            Try
                IO.File.Delete(strPathFileTemp)
            Catch ex As Exception
                strMsg = "一時フォルダの圧縮ファイル作成に失敗しました."
                strMsg = strMsg & vbNewLine & " " & ex.Message
                strMsg = strMsg & vbNewLine & "のエラーがありました."
                strMsg = strMsg & vbNewLine & "一時フォルダのファイルが使用中のようです."
                strMsg = strMsg & vbNewLine & " " & strPathFileTemp
                MsgBox(strMsg, MsgBoxStyle.Critical, "確認")
                Exit Sub
            End Try
        End If
        ' An empty list returns only after the leftover archive has been removed, and nothing is
        ' logged.
        If LstFile.Items.Count = 0 Then Exit Sub

        If Not bolAllRun Then
            ' A single run disables the buttons itself. LhaAll disables them once for the whole
            ' batch.
            pEnabledCommandBoutton(Me, False, False, True)
        End If
        ' The definition is written before compressing, so the format and list that are used are
        ' the ones on disk.
        GetSaveArchiveSetting(strLhaFileName, eGetSave.eSave)

        ' The whole temp path is upper-cased, folder part included, and that path is what LstCopy
        ' and the copy step use.
        If ChkUpper.Checked Then
            strPathFileTemp = UCase(strPathFileTemp)
        End If

        CmdCloseLog.Text = mMSG_LOGCLOSE
        LstLog.Visible = True
        pAddListBoxItem("圧縮ファイル名:" & strLhaFileName, LstLog, True, False, True, False, False, False)
        pAddListBoxItem("作成ログ:" & Format(Now, "yyyy/MM/dd HH:mm:ss"), LstLog, True, False, True, False, False, False)
        ' LstCopy collects the temp archive paths that the copy step moves to the output folder.
        LstCopy.Items.Clear()
        ' Stops at the first existing entry whose attributes equal Directory exactly and sets
        ' bolFolder. If none matches, bolFolder stays False.
        For i = 0 To LstFile.Items.Count - 1

            strFile = LstFile.Items(i).ToString()
            If IO.File.Exists(strFile) Or IO.Directory.Exists(strFile) = True Then
                Dim intInputFileAttribute As IO.FileAttributes
                intInputFileAttribute = IO.File.GetAttributes(strFile)
                If intInputFileAttribute = IO.FileAttributes.Directory Then
                    bolFolder = True
                    strFolder = strFile
                    Exit For
                Else
                    bolFolder = False
                End If
            End If
        Next
        For i = 0 To LstFile.Items.Count - 1
            dtmUpDate = Now
            strName = LstFile.Items(i).ToString()
            strPathFileHis = pGetFilePathName2FileName(strName)
            ' The extension is upper-cased so "pdf" and "PDF" both match the test below.
            strFileType = UCase(pGetFileName2ExtendName(strName))
            strPathFileHis = pGetFileName2NoExtend(strPathFileHis)
            '
            If bolChkPDF Then
                ' The PDF step runs only when its checkbox is set. Its second argument is True
                ' only in a single run.
                If strFileType = "PDF" Then
                    Call pPPTConvPDF(strName, Not bolAllRun)
                End If
            End If
            '
            If IO.File.Exists(strName) Or IO.Directory.Exists(strName) = True Then
                pAddListBoxItem(vbTab & strName, LstLog, False, False, True, False, True, False)
                Dim intInputFileAttribute As IO.FileAttributes
                ' A folder is logged with size 0 and a file with its byte length. The size line is
                ' written only in the LZH branch.
                intInputFileAttribute = IO.File.GetAttributes(strName)
                If intInputFileAttribute = IO.FileAttributes.Directory Then
                    dbl_fileLen = 0
                Else
                    dbl_fileLen = FileLen(strName)
                End If


                ' The ZIP command is a string of options followed by the quoted archive path and
                ' the quoted input. For example: -g -q -j "C:\tmp\BACKUP.ZIP" "C:\data\a.txt".
                If rdoZip.Checked Then
                    strMsg = "-g -q -j """ & strPathFileTemp & """ """ & strName & """"
                    pRetVal = pZip32J(Me.Handle, strMsg, strErrMsg)
                Else
                    If Not bolFolder Then
                        strMsg = " a -r1 -n1 " & """" & strPathFileTemp & """" & " """ & strName & """"
                    End If
                    pAddListBoxItem(vbTab & "FileSize:" & Format(dbl_fileLen, "#,##0"), LstLog, False, False, True, False, True, False)
                    ' The LZH command has the same shape: an option string, then the quoted
                    ' archive path, then the quoted input path.
                    pRetVal = pLha_FileName2LhaFile(IntPtr.Zero, strMsg, strErrMsg)
                End If


                ' DateDiff with "n" counts minute boundaries crossed, so 10:00:50 to 10:01:05 logs
                ' 1, and a short entry within one minute logs 0.
                pAddListBoxItem(vbTab & "処理時間:" & DateDiff("n", dtmUpDate, Now), LstLog, True, False, True, False, False, False)
                ' Every entry whose compression did not return failed adds the shared temp archive
                ' path to LstCopy.
                If pRetVal <> eRetCode.failed Then
                    pAddListBoxItem(strPathFileTemp, LstCopy, True, False, True, False, False, False)
                End If

            End If
        Next
        ' The copy step runs only when an output folder is set. Otherwise the archives stay in the
        ' temp folder.
        If Trim(TxtPathPut.Text) <> "" Then
            strPathTemp = TxtPathPut.Text
            strTempMsg = "指定フォルダへ複写..." & strPathTemp
            pAddListBoxItem(strTempMsg, LstLog, False, False, True, False, True, False)
            For i = 0 To LstCopy.Items.Count - 1
                bolError = False
                ' The target is the output folder plus the file name of the temp archive, so
                ' D:\out with C:\tmp\BACKUP.ZIP gives D:\out\BACKUP.ZIP.
                strPathWork = pGetFilePathName2FileName(LstCopy.Items(i).ToString())
                strPathFilePut = pAdd_PathFile(strPathTemp, strPathWork)
                If IO.File.Exists(strPathFilePut) Then
                    Try
                        ' Before an existing output archive is replaced, it is copied into the
                        ' history folder. Its name gets "_" plus its creation date as yyyyMMdd
                        ' appended after the extension. If the file info cannot be read, today's
                        ' date is used.
                        If ChkHistory.Checked Then
                            udtFileInfo = pGetFileInfo(strPathFilePut, False)
                            If udtFileInfo.retCode = eRetCode.failed Then
                                strHisDate = Format(Now, "yyyyMMdd")
                            Else
                                strHisDate = Format(udtFileInfo.DateCreate, "yyyyMMdd")
                            End If
                            strHisFile = pGetFilePathName2FileName(strPathFilePut)
                            strHisFile = pAdd_PathFile(strPathHis, strHisFile & "_" & strHisDate)
                            ' File.Copy does not overwrite, so an earlier history copy with the
                            ' same date suffix is deleted first. Deleting a file that does not
                            ' exist raises no error.
                            IO.File.Delete(strHisFile)
                            IO.File.Copy(strPathFilePut, strHisFile)
                        End If
                        ' If the old output archive cannot be deleted, bolError is set and this
                        ' item's copy is skipped, leaving the temp archive in place.
                        IO.File.Delete(strPathFilePut)
                    Catch ex As Exception
                        bolError = True
                        strTempMsg = "複写先の圧縮ファイル削除に失敗しました."
                        strTempMsg = strTempMsg & vbNewLine & " " & ex.Message
                        strTempMsg = strTempMsg & vbNewLine & "Delete file:" & strPathFilePut
                        strTempMsg = strTempMsg & vbNewLine & "のエラーがありました."
                        pAddListBoxItem(strTempMsg, LstLog, False, False, True, False, True, False)
                    End Try
                End If
                If bolError Then
                Else
                    Try
                        ' Copy followed by delete moves the archive. If the copy fails, the temp
                        ' file is not deleted.
                        IO.File.Copy(LstCopy.Items(i).ToString(), strPathFilePut)
                        IO.File.Delete(LstCopy.Items(i).ToString())
                        strTempMsg = vbTab & "複写完了..." & strPathFilePut
                        pAddListBoxItem(strTempMsg, LstLog, False, False, True, False, True, False)
                    Catch ex As Exception
                        bolError = True
                        strTempMsg = "一時圧縮ファイルの複写に失敗しました."
                        strTempMsg = strTempMsg & vbNewLine & " " & ex.Message
                        strTempMsg = strTempMsg & vbNewLine & "from File:" & LstCopy.Items(i).ToString()
                        strTempMsg = strTempMsg & vbNewLine & "to File:" & strPathFilePut
                        strTempMsg = strTempMsg & vbNewLine & "のエラーがありました."
                        pAddListBoxItem(strTempMsg, LstLog, False, False, True, False, True, False)
                    End Try
                End If
                If bolError Then bolError2 = True
            Next
        End If
        ' After a single run the name is put back into the combo, the definition is saved again,
        ' and the buttons are re-enabled.
        If Not bolAllRun Then
            pAddComboBoxItem(strLhaFileName, CmbLhaFile, True, False, False)
            GetSaveArchiveSetting(strLhaFileName, eGetSave.eSave)
            pEnabledCommandBoutton(Me, True, False, True)
        End If
        lblMessage.Text = ""
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Reads or writes the common settings file in a subfolder of the application root, one
    ''' "KEY:value" per line. On reading, header lines are ignored. The dash line has no separator,
    ''' and "# File Make Date:..." splits into a key that matches no constant.
    ''' </summary>
    Private Sub GetSaveSetting(ByVal bolGet As eGetSave)
        Dim strFile As String
        Dim strPath As String
        Dim strData As String
        Dim strKey As String
        Dim intPoint As Integer = 0
        Dim strKeyData As String = ""
        Dim bolWork As Boolean = False
        Const strKEY_PATH_TEMP As String = "PATH_TEMP" & mKEY_KUGI
        Const strKEY_PATH_PUT As String = "PATH_PUT" & mKEY_KUGI
        Const strKEY_PATH_UPPER As String = "PATH_UPPER" & mKEY_KUGI
        Const strKEY_HISTORY_AUTO As String = "HISTORY" & mKEY_KUGI
        Const strKey_CHK_PDFConv As String = "CHK_PDFCONV" & mKEY_KUGI
        Const strKey_TXT_URL As String = "TXT_URL" & mKEY_KUGI 'txtURL
        Const strKey_TXT_URL2 As String = "TXT_URL2" & mKEY_KUGI  'txtURL2


        strPath = pGetPath2GalratecAppExeRoute() & "\" & pGetApp2RouteName()

        ' The folder is created before both reading and writing, so the writer never fails for a
        ' missing path.
        pCreatePath(strPath)
        strFile = pAdd_PathFile(strPath, "aldafenLhaPack.ini")
        If bolGet = eGetSave.eGet Then
            If IO.File.Exists(strFile) Then
                Dim objStreamReader As IO.StreamReader
                objStreamReader = New IO.StreamReader(strFile)
                Try
                    Do
                        strData = objStreamReader.ReadLine()
                        If strData <> "" Then
                            ' For "PATH_TEMP:C:\tmp", InStr gives 10, so the key is "PATH_TEMP:"
                            ' and the value is "C:\tmp". Splitting at the first separator keeps
                            ' the drive colon in the value.
                            intPoint = InStr(strData, mKEY_KUGI)
                            If intPoint > 0 Then
                                strKey = Mid(strData, 1, intPoint)
                                strKeyData = Mid(strData, intPoint + 1)
                                ' Only "TRUE", in any case, gives True. This matches
                                ' Boolean.ToString's "True" written by the save branch.
                                If UCase(strKeyData) = "TRUE" Then
                                    bolWork = True
                                Else
                                    bolWork = False
                                End If
                                '
                                'KeyとValue
                                Select Case strKey
                                    Case strKEY_PATH_TEMP
                                        TxtPathTemp.Text = strKeyData
                                    Case strKEY_PATH_PUT
                                        TxtPathPut.Text = strKeyData
                                    Case strKEY_PATH_UPPER
                                        ChkUpper.Checked = bolWork
                                    Case strKEY_HISTORY_AUTO
                                        ChkHistory.Checked = bolWork
                                    Case strKey_CHK_PDFConv
                                        ChkPDFConv.Checked = bolWork
                                    Case strKey_TXT_URL
                                        txtURL.Text = strKeyData
                                    Case strKey_TXT_URL2
                                        txtURL2.Text = strKeyData
                                End Select
                            End If
                        End If
                    Loop Until strData Is Nothing
                    objStreamReader.Close()
                Catch ex As Exception
                End Try
            End If
        Else
            ' If the old file cannot be deleted, the method returns and leaves it untouched rather
            ' than writing over it.
            If IO.File.Exists(strFile) Then
                Try
                    IO.File.Delete(strFile)
                Catch ex As Exception
                End Try
                If IO.File.Exists(strFile) Then
                    Exit Sub
                End If
            End If
            Dim objStreamWriter As IO.StreamWriter
            objStreamWriter = New IO.StreamWriter(strFile)
            Try
                objStreamWriter.WriteLine("------------------------------------------------------")
                objStreamWriter.WriteLine("# File Make Date:" & Format(Now, "yyyy/MM/dd HH:mm:ss"))
                objStreamWriter.WriteLine("------------------------------------------------------")
                ' Each line is the key constant, separator included, followed directly by the
                ' value, which is the same shape the reader splits.
                objStreamWriter.Write(strKEY_PATH_TEMP & TxtPathTemp.Text & vbNewLine)
                objStreamWriter.Write(strKEY_PATH_PUT & TxtPathPut.Text & vbNewLine)
                objStreamWriter.Write(strKEY_PATH_UPPER & ChkUpper.Checked.ToString() & vbNewLine)
                objStreamWriter.Write(strKEY_HISTORY_AUTO & ChkHistory.Checked.ToString() & vbNewLine)
                objStreamWriter.Write(strKey_CHK_PDFConv & ChkPDFConv.Checked.ToString() & vbNewLine)
                objStreamWriter.Write(strKey_TXT_URL & txtURL.Text & vbNewLine)
                objStreamWriter.Write(strKey_TXT_URL2 & txtURL2.Text & vbNewLine)
                objStreamWriter.Close()
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reads or writes one archive's format choice in an .ini named after the archive in the
    ''' application root. In both directions it then passes on to the file-list method, so one call
    ''' always handles format and list together.
    ''' </summary>
    Private Sub GetSaveArchiveSetting(ByVal strArchiveName As String, ByVal bolGet As eGetSave)
        '
        'ファイルは、圧縮ファイル名に併せているので
        '都度、変更される仕組み
        'フォルダは、かならず実行フォルダ(カレントではなく、マイフォルダ)配下にする
        '
        Dim strFile As String = ""
        Dim strPath As String
        Dim strData As String = ""
        Dim strKey As String
        Dim intPoint As Integer = 0
        Dim strKeyData As String = ""
        Dim bolWork As Boolean = False
        Const strKEY_TYPE_ZIP As String = "TYPE_ZIP" & mKEY_KUGI
        Const strKEY_TYPE_LHA As String = "TYPE_LHA" & mKEY_KUGI
        '
        strPath = pGetPath2GalratecAppExeRoute()
        '
        strFile = pAdd_PathFile(strPath, strArchiveName & ".ini")
        If bolGet = eGetSave.eGet Then
            ' ZIP is set as the default before reading, so a name with no .ini, or with no
            ' recognised key, loads as ZIP.
            rdoZip.Checked = True : rdoLha.Checked = False
            If IO.File.Exists(strFile) Then
                Dim objStreamReader As IO.StreamReader
                objStreamReader = New IO.StreamReader(strFile)
                Do
                    strData = objStreamReader.ReadLine()
                    If strData <> "" Then
                        intPoint = InStr(strData, mKEY_KUGI)
                        If intPoint > 0 Then
                            strKey = Mid(strData, 1, intPoint)
                            strKeyData = Mid(strData, intPoint + 1)
                            If UCase(strKeyData) = "TRUE" Then
                                bolWork = True
                            Else
                                bolWork = False
                            End If
                            ' Each key sets both radio buttons, and the last matching line wins. A
                            ' saved file writes TYPE_ZIP then TYPE_LHA, so "TYPE_ZIP:False"
                            ' followed by "TYPE_LHA:True" selects LZH.
                            Select Case strKey
                                Case strKEY_TYPE_ZIP
                                    rdoZip.Checked = bolWork
                                    rdoLha.Checked = Not bolWork
                                Case strKEY_TYPE_LHA
                                    rdoLha.Checked = bolWork
                                    rdoZip.Checked = Not bolWork
                            End Select
                        End If
                    End If
                Loop Until strData Is Nothing
                objStreamReader.Close()
            End If
        Else
            ' As with the common settings, an .ini that cannot be deleted stops the save.
            If IO.File.Exists(strFile) Then
                Try
                    IO.File.Delete(strFile)
                Catch ex As Exception
                End Try
                If IO.File.Exists(strFile) Then
                    Exit Sub
                End If
            End If
            Dim objStreamWriter As IO.StreamWriter
            objStreamWriter = New IO.StreamWriter(strFile)
            Try
                objStreamWriter.WriteLine("------------------------------------------------------")
                objStreamWriter.WriteLine("# File Make Date:" & Format(Now, "yyyy/MM/dd HH:mm:ss"))
                objStreamWriter.WriteLine("------------------------------------------------------")
                objStreamWriter.Write(strKEY_TYPE_ZIP & rdoZip.Checked.ToString() & vbNewLine)
                objStreamWriter.Write(strKEY_TYPE_LHA & rdoLha.Checked.ToString() & vbNewLine)
                objStreamWriter.Close()
            Catch ex As Exception
            End Try
        End If

        GetSaveArchiveFileList(strArchiveName, bolGet)

    End Sub

    ''' <summary>
    ''' Reads or writes an archive's file list as "&lt;name&gt;_lha.lst" in a Setting folder under
    ''' the application root. The placeholder, empty names and names with forbidden characters are
    ''' ignored, so no file is made for them.
    ''' </summary>
    Private Sub GetSaveArchiveFileList(ByVal strArchiveName As String, ByVal bolGet As eGetSave)
        Dim strFile As String
        Dim strPath As String
        Dim strData As String
        Dim i As Integer
        '
        Err.Clear()
        '
        If strArchiveName = mMSG_NEW Then Exit Sub
        '
        If pisNGAscii(strArchiveName) Then
            Exit Sub
        End If

        Select Case strArchiveName
            Case ""
                Exit Sub
            Case Else
                strPath = pAdd_PathFile(pGetPath2GalratecAppExeRoute(), "Setting")
                pCreatePath(strPath)
                strFile = pAdd_PathFile(strPath, strArchiveName & "_lha.lst")

                If bolGet = eGetSave.eGet Then
                    ' The list is cleared even when no list file exists, so a name without a
                    ' stored list shows an empty list.
                    LstFile.Items.Clear()
                    If IO.File.Exists(strFile) Then
                        Dim objStreamReader As IO.StreamReader
                        objStreamReader = New IO.StreamReader(strFile)
                        Try
                            Do
                                strData = objStreamReader.ReadLine()
                                ' Blank lines are skipped. Each remaining line becomes one entry.
                                If strData <> "" Then
                                    pAddListBoxItem(strData, LstFile, True, False, False, False, False, False)
                                End If
                            Loop Until strData Is Nothing
                            objStreamReader.Close()
                        Catch ex As Exception
                        End Try
                    End If
                Else
                    ' An old list that cannot be deleted stops the save. An empty list stops it
                    ' after the delete, so an emptied definition ends up with no list file.
                    If IO.File.Exists(strFile) Then
                        Try
                            IO.File.Delete(strFile)
                        Catch ex As Exception
                        End Try
                        If IO.File.Exists(strFile) Then
                            Exit Sub
                        End If
                    End If
                    If LstFile.Items.Count = 0 Then Exit Sub
                    Dim objStreamWriter As IO.StreamWriter
                    objStreamWriter = New IO.StreamWriter(strFile)
                    Try
                        For i = 0 To LstFile.Items.Count - 1
                            ' Entries are written one per line in display order, which is the
                            ' order the reader adds them back.
                            objStreamWriter.WriteLine(LstFile.Items(i).ToString())
                        Next
                        objStreamWriter.Close()
                    Catch ex As Exception
                    End Try
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Reads or writes the list of archive names shown in the combo, kept in a fixed .lst file in
    ''' the application root.
    ''' </summary>
    Private Sub GetSaveArchiveNameFileList(ByVal bolGet As eGetSave)
        Dim strData As String = ""
        Dim strMsg As String = ""
        Dim i As Integer
        Dim strFileRoot As String = ""

        strFileRoot = pAdd_PathFile(pGetPath2GalratecAppExeRoute(), "nasuarc.lst")

        If bolGet = eGetSave.eGet Then
            ' The combo is rebuilt from scratch with the placeholder first, then every line of the
            ' file that does not start with "#".
            CmbLhaFile.Items.Clear()
            pAddComboBoxItem(mMSG_NEW, CmbLhaFile, True, False, False)
            '
            If IO.File.Exists(strFileRoot) Then
                Dim objStreamReader As IO.StreamReader
                objStreamReader = New IO.StreamReader(strFileRoot)
                Try
                    Do
                        strData = objStreamReader.ReadLine()
                        If InStr(strData, "#") <> 1 Then
                            pAddComboBoxItem(strData, CmbLhaFile, True, False, False)
                        End If
                    Loop Until strData Is Nothing
                Catch ex As Exception
                    strMsg = "GetSaveLhaFileListの読み込みでエラーがありました."
                    strMsg = strMsg & vbNewLine & " " & ex.Message
                    strMsg = strMsg & vbNewLine & "でエラーがありました."
                    MsgBox(strMsg, MsgBoxStyle.Critical, "確認")
                Finally
                    objStreamReader.Close()
                End Try
            End If
        Else
            ' The current text is added before writing, so a name typed but never selected or run
            ' is still stored.
            If CmbLhaFile.Text <> "" Then
                pAddComboBoxItem(CmbLhaFile.Text, CmbLhaFile, True, False, False)
            End If
            If IO.File.Exists(strFileRoot) Then
                Try
                    pFileDelete(strFileRoot)
                Catch ex As Exception
                End Try
                If IO.File.Exists(strFileRoot) Then
                    ' A name file that cannot be removed stops the save, leaving the old list as
                    ' it was.
                    Exit Sub
                End If
            End If
            Dim objStreamWriter As IO.StreamWriter
            objStreamWriter = New IO.StreamWriter(strFileRoot)
            Try
                ' Every combo item is written one per line, in combo order, including the
                ' placeholder.
                For i = 0 To CmbLhaFile.Items.Count - 1
                    objStreamWriter.WriteLine(CmbLhaFile.Items(i).ToString())
                Next
                objStreamWriter.Close()
            Catch ex As Exception
                strMsg = "GetSaveLhaFileListの保存でエラーがありました."
                strMsg = strMsg & vbNewLine & " " & ex.Message
                strMsg = strMsg & vbNewLine & "でエラーがありました."
                MsgBox(strMsg, MsgBoxStyle.Critical, "確認")
            End Try
        End If
    End Sub

    Private Sub CmdAddnew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAddnew.Click
        If IsNull(CmbLhaFile.Text, True) Then
        Else
            If CmbLhaFile.Text = mMSG_NEW Then
            Else
                ' Saves the shown definition under its name, makes sure the name is in the combo,
                ' and switches the text to the placeholder so a new name can be typed.
                GetSaveArchiveSetting(CmbLhaFile.Text, eGetSave.eSave)
                pAddComboBoxItem(CmbLhaFile.Text, CmbLhaFile, True, False, False)
                CmbLhaFile.Text = mMSG_NEW
            End If
        End If
        CmbLhaFile.Focus()
    End Sub

    Private Sub CmdPathOpenPut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPathOpenPut.Click
        Dim strFolder As String
        ' The output folder is handed to the shell, which opens it in Explorer.
        If IsNull(TxtPathPut.Text, True) Then
        Else
            strFolder = TxtPathPut.Text
            If strFolder <> "" Then
                System.Diagnostics.Process.Start(strFolder)
            End If
        End If
    End Sub

    Private Sub CmdStartAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdStartAll.Click
        Dim strMsg As String
        ' As for a single run, one shared folder would delete each fresh archive before its copy.
        If TxtPathPut.Text = TxtPathTemp.Text Then
            strMsg = "複写先と一時保管先が同じです."
            MsgBox(strMsg, MsgBoxStyle.Critical, "確認")
            Exit Sub
        End If
        ' The whole batch runs only after a Yes answer.
        strMsg = "定義されているすべての圧縮処理を実行します."
        mRetval = MsgBox(strMsg, MsgBoxStyle.YesNo + MsgBoxStyle.Question, "確認")
        If mRetval = MsgBoxResult.Yes Then
            LhaAll()
        End If
    End Sub

    ''' <summary>
    ''' Runs every stored name except the placeholder and empty entries. For each one it first loads
    ''' the definition into the radio buttons and LstFile, because LhaFile reads its format and
    ''' files from those controls. The buttons stay disabled for the whole batch.
    ''' </summary>
    Private Sub LhaAll()
        Dim i As Integer = 0
        mbolLhaRun = True

        ' The text is emptied so no single name appears selected while the batch runs.
        CmbLhaFile.Text = ""
        pEnabledCommandBoutton(Me, False, False, True)
        For i = 0 To CmbLhaFile.Items.Count - 1
            If CmbLhaFile.Items(i).ToString() = mMSG_NEW Then
            Else
                If pIn2String(CmbLhaFile.Items(i), False, "") <> "" Then
                    GetSaveArchiveSetting(CmbLhaFile.Items(i).ToString(), eGetSave.eGet)
                    LhaFile(CmbLhaFile.Items(i).ToString(), True)
                End If
            End If
        Next
        ' The list still holds the last archive's files while no name is selected, so it is
        ' cleared, and no archive is remembered as shown, so the next choice saves nothing.
        LstFile.Items.Clear()
        mPrevLhaFile = ""
        If LstLog.Visible Then
            ' Focus goes to the log so the results of the batch are in view.
            LstLog.Focus()
        End If
        pEnabledCommandBoutton(Me, True, False, True)
        ' The flag is cleared last, after the buttons are enabled again, so combo events are
        ' handled normally from then on.
        mbolLhaRun = False
    End Sub

    Private Sub LstFile_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LstFile.SelectedIndexChanged
        Dim strWork As String
        ' Shows the file-name part of the selected entry in the message label. Clearing the
        ' selection leaves the label unchanged.
        If LstFile.SelectedIndex <> -1 Then
            strWork = pGetFilePathName2FileName(LstFile.Text)
            lblMessage.Text = strWork
        End If
    End Sub
End Class
