Imports System.IO
Imports System.Reflection

''' <summary>
''' 共通の戻り値、パス、ファイル、画面の補助関数
''' </summary>
Module basComm

    ''' <summary>
    ''' 処理結果
    ''' </summary>
    Public Enum eRetCode
        ''' <summary>
        ''' Callers compare against these two values; the helpers below return failed both for a
        ''' false check and for a caught exception, so failed alone does not tell which happened.
        ''' </summary>
        ok = 0
        failed = 1
    End Enum

    ''' <summary>
    ''' 設定の読込(eGet)か保存(eSave)か
    ''' </summary>
    Public Enum eGetSave
        ''' <summary>
        ''' pGetSaveFormSetting reads the saved position only for eGet and writes it for any other
        ''' value.
        ''' </summary>
        eGet = 0
        eSave = 1
    End Enum

    ''' <summary>
    ''' pGetFileInfo の戻り値
    ''' </summary>
    Public Structure pinfFile
        ''' <summary>
        ''' retCode stays failed when the file is absent, and DateCreate is then left at the default
        ''' Date value.
        ''' </summary>
        Public retCode As eRetCode
        Public DateCreate As Date
    End Structure

    ' 共通の戻り値
    Public pRetVal As eRetCode = eRetCode.failed

    ' Windows のファイル名に使えない文字
    Private Const mNG_CHARS As String = "\/:*?""<>|"

    ''' <summary>
    ''' Nothing, DBNull のとき True. bolBlank が True のときは空文字、空白だけの文字列も True.
    ''' </summary>
    Public Function IsNull(ByVal objValue As Object, ByVal bolBlank As Boolean) As Boolean
        ' Nothing is checked first so ToString below is never called on it, and DBNull is tested
        ' by type so values from a database column count as empty too.
        If objValue Is Nothing OrElse TypeOf objValue Is DBNull Then Return True
        ' With bolBlank the text is trimmed before comparing, so a string of spaces gives True
        ' while "0" gives False.
        If bolBlank Then Return Trim(objValue.ToString()) = ""
        Return False
    End Function

    ''' <summary>
    ''' 値を文字列にする. Nothing, DBNull のときは strDefault.
    ''' </summary>
    Public Function pIn2String(ByVal objValue As Object, ByVal bolOption1 As Boolean, ByVal strDefault As String,
                               Optional ByVal bolOption2 As Boolean = False) As String
        ' IsNull is asked with bolBlank False, so only Nothing and DBNull give strDefault and a
        ' blank string comes back as it is.
        If IsNull(objValue, False) Then Return strDefault
        Return objValue.ToString()
    End Function

    '------------------------------------------------------------------
    '   パス
    '------------------------------------------------------------------

    ''' <summary>
    ''' フォルダとファイル名をつなぐ
    ''' </summary>
    Public Function pAdd_PathFile(ByVal strPath As String, ByVal strFile As String) As String
        ' An empty folder leaves the file name as it is, so a bare name stays relative.
        If strPath = "" Then Return strFile
        ' Trailing separators are stripped first so the joint is never doubled: "C:\work\" and
        ' "a.txt" give "C:\work\a.txt" on Windows, where DirectorySeparatorChar is "\".
        Return strPath.TrimEnd("\"c, "/"c) & Path.DirectorySeparatorChar & strFile
    End Function

    ''' <summary>
    ''' フォルダを親フォルダごと作る
    ''' </summary>
    Public Function pCreatePath(ByVal strPath As String) As eRetCode
        ' CreateDirectory also succeeds when the folder already exists, so ok means the folder is
        ' there; any exception, such as a bad name or no permission, gives failed.
        Try
            Directory.CreateDirectory(strPath)
            Return eRetCode.ok
        Catch ex As Exception
            Return eRetCode.failed
        End Try
    End Function

    ''' <summary>
    ''' File.Exists is false for a folder, so a folder path gives failed here; pChk_Folder is the
    ''' converse.
    ''' </summary>
    Public Function pChk_File(ByVal strFile As String) As eRetCode
        Return If(File.Exists(strFile), eRetCode.ok, eRetCode.failed)
    End Function

    Public Function pChk_Folder(ByVal strPath As String) As eRetCode
        Return If(Directory.Exists(strPath), eRetCode.ok, eRetCode.failed)
    End Function

    ' 最後の区切り文字("\" か "/")の位置 (0 始まり、なければ -1)
    Private Function LastSeparator(ByVal strPathFile As String) As Integer
        ' Both separators are accepted so paths written with "/" split the same way as Windows
        ' paths.
        Return strPathFile.LastIndexOfAny({"\"c, "/"c})
    End Function

    ''' <summary>
    ''' パス付きファイル名からファイル名の部分
    ''' </summary>
    Public Function pGetFilePathName2FileName(ByVal strPathFile As String) As String
        ' With no separator the index is -1 and the whole string comes back; a trailing separator
        ' gives an empty name, so "C:\work\" gives "".
        Return strPathFile.Substring(LastSeparator(strPathFile) + 1)
    End Function

    Public Function pGetFilePathName2FileNameNet(ByVal strPathFile As String) As String
        Return pGetFilePathName2FileName(strPathFile)
    End Function

    ''' <summary>
    ''' パス付きファイル名からフォルダの部分
    ''' </summary>
    Public Function pGetFilePathName2PathName(ByVal strPathFile As String) As String
        Dim intPos As Integer = LastSeparator(strPathFile)
        ' A bare file name has no folder part.
        If intPos < 0 Then Return ""
        ' A separator at position 0 keeps that one character, so "\a.txt" gives "\" rather than an
        ' empty string that would read as no folder.
        If intPos = 0 Then Return strPathFile.Substring(0, 1)
        ' Otherwise the separator itself is dropped: "C:\work\a.txt" gives "C:\work", and
        ' "C:\a.txt" gives "C:".
        Return strPathFile.Substring(0, intPos)
    End Function

    Public Function pGetFilePathName2PathNameNet(ByVal strPathFile As String) As String
        Return pGetFilePathName2PathName(strPathFile)
    End Function

    ' 拡張子の "." の位置 (なければ -1)
    Private Function ExtendDot(ByVal strFile As String) As Integer
        Dim intDot As Integer = strFile.LastIndexOf("."c)
        ' A dot that starts the file name or lies in a folder name is not an extension:
        ' "dir\.hidden" has the dot at 4 right after the separator at 3, and "C:\a.b\file" has it
        ' before the separator, so both give -1; "a.txt" gives 1.
        If intDot <= LastSeparator(strFile) + 1 Then Return -1
        Return intDot
    End Function

    ''' <summary>
    ''' 拡張子を除いたファイル名 (フォルダは残す)
    ''' </summary>
    Public Function pGetFileName2NoExtend(ByVal strFile As String) As String
        Dim intDot As Integer = ExtendDot(strFile)
        ' Only the last dot counts and the folder part stays: "C:\w\a.tar.gz" gives "C:\w\a.tar".
        Return If(intDot < 0, strFile, strFile.Substring(0, intDot))
    End Function

    ''' <summary>
    ''' 拡張子 ("." なし)
    ''' </summary>
    Public Function pGetFileName2ExtendName(ByVal strFile As String) As String
        Dim intDot As Integer = ExtendDot(strFile)
        ' The dot itself is not included: "a.txt" gives "txt", and a name ending in a dot gives an
        ' empty string.
        Return If(intDot < 0, "", strFile.Substring(intDot + 1))
    End Function

    '------------------------------------------------------------------
    '   ファイル
    '------------------------------------------------------------------

    ''' <summary>
    ''' ファイルを削除する. 失敗したときはエラー内容を rMsg に返す.
    ''' </summary>
    Public Function pFileDelete(ByVal strFile As String, Optional ByRef rMsg As String = "") As eRetCode
        ' Delegating means a missing file also counts as ok here, and the error text reaches the
        ' caller through rMsg.
        Return pFileChkDelete(strFile, rMsg)
    End Function

    ''' <summary>
    ''' ファイルがないか、削除できたとき ok. 削除できないときは failed とエラー内容.
    ''' </summary>
    Public Function pFileChkDelete(ByVal strFile As String, ByRef rMsg As String) As eRetCode
        Try
            ' A missing file, or a path whose folder is missing, skips the delete and counts as
            ' ok.
            If File.Exists(strFile) Then File.Delete(strFile)
            Return eRetCode.ok
        Catch ex As Exception
            ' rMsg is only written on failure, so it keeps whatever the caller passed in when the
            ' delete succeeds.
            rMsg = ex.Message
            Return eRetCode.failed
        End Try
    End Function

    ''' <summary>
    ''' strFileTo を strFileFrom の複写で置き換える
    ''' </summary>
    Public Function pFileDeleteCopy(ByVal strFileFrom As String, ByVal strFileTo As String) As eRetCode
        Try
            ' Overwrite is True, so an existing strFileTo is replaced; a missing source, a missing
            ' target folder or a locked target are caught and give failed.
            File.Copy(strFileFrom, strFileTo, True)
            Return eRetCode.ok
        Catch ex As Exception
            Return eRetCode.failed
        End Try
    End Function

    ''' <summary>
    ''' ファイルの作成日時
    ''' </summary>
    Public Function pGetFileInfo(ByVal strFile As String, ByVal bolOption1 As Boolean,
                                 Optional ByVal bolOption2 As Boolean = False) As pinfFile
        Dim infFile As New pinfFile With {.retCode = eRetCode.failed}
        If File.Exists(strFile) Then
            ' GetCreationTime gives local time.
            infFile.DateCreate = File.GetCreationTime(strFile)
            infFile.retCode = eRetCode.ok
        End If
        Return infFile
    End Function

    '------------------------------------------------------------------
    '   プログラムのフォルダ
    '------------------------------------------------------------------

    ''' <summary>
    ''' プログラム自身のフォルダ (カレントではない)
    ''' </summary>
    Public Function pGetPath2GalratecAppExeRoute() As String
        ' The executing assembly's location is used so the result does not follow the current
        ' directory; it is the folder of the file that holds this module.
        Return Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
    End Function

    ''' <summary>
    ''' プログラムの名前
    ''' </summary>
    Public Function pGetApp2RouteName() As String
        Return Assembly.GetExecutingAssembly().GetName().Name
    End Function

    ''' <summary>
    ''' 実行ファイル名 (拡張子なし)
    ''' </summary>
    Public Function pGetApp2RouteExecuteName() As String
        Return Path.GetFileNameWithoutExtension(Assembly.GetExecutingAssembly().Location)
    End Function

    ''' <summary>
    ''' 既定の一時フォルダ
    ''' </summary>
    Public Function pGetPath2AppTemp() As String
        ' The temp subfolder is named after the assembly; the path is only built here, not
        ' created.
        Return pAdd_PathFile(Path.GetTempPath(), pGetApp2RouteName())
    End Function

    Public Function pGetPath2DeskTop() As String
        Return Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
    End Function

    ''' <summary>
    ''' バージョン (bolFull が True のとき 4 桁、False のとき 2 桁)
    ''' </summary>
    Public Function pGetAppVersion(ByVal bolFull As Boolean) As String
        Dim objVersion As Version = Assembly.GetExecutingAssembly().GetName().Version
        Return If(bolFull, objVersion.ToString(), objVersion.ToString(2))
    End Function

    '------------------------------------------------------------------
    '   画面
    '------------------------------------------------------------------

    ''' <summary>
    ''' 画面を止めずに待つ
    ''' </summary>
    Public Sub pSleepDoEvents(ByVal intMilliSeconds As Integer)
        ' The end time is fixed up front, so the wait lasts about intMilliSeconds however long the
        ' handled messages take; zero or a negative value returns at once.
        Dim dtEnd As Date = Now.AddMilliseconds(intMilliSeconds)
        Do While Now < dtEnd
            ' DoEvents lets the form repaint and take clicks during the wait, so event handlers,
            ' including ones that call back into this code, can run before this returns.
            Application.DoEvents()
            ' The short sleep keeps the loop from spinning the CPU and makes the wait step about
            ' 10 ms.
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>
    ''' リストボックスに追加する.
    ''' bolUnique: 既にある項目は追加しない. bolSelect: 追加した項目を選択する.
    ''' </summary>
    Public Sub pAddListBoxItem(ByVal strItem As String, ByVal objList As ListBox,
                               ByVal bolUnique As Boolean, ByVal bolOption2 As Boolean,
                               ByVal bolSelect As Boolean, ByVal bolOption4 As Boolean,
                               ByVal bolOption5 As Boolean, ByVal bolOption6 As Boolean,
                               Optional ByVal bolOption7 As Boolean = False)
        ' With bolUnique a repeated item is skipped silently, and nothing is selected in that
        ' case.
        If bolUnique AndAlso objList.Items.Contains(strItem) Then Exit Sub
        ' The index comes from Add rather than the last position because a sorted list inserts the
        ' item in order.
        Dim intIndex As Integer = objList.Items.Add(strItem)
        If bolSelect Then objList.SelectedIndex = intIndex
    End Sub

    ''' <summary>
    ''' コンボボックスに名前を一度だけ追加する (Nothing、空は追加しない)
    ''' </summary>
    Public Sub pAddComboBoxItem(ByVal strItem As String, ByVal objCombo As ComboBox,
                                ByVal bolOption1 As Boolean, ByVal bolOption2 As Boolean, ByVal bolOption3 As Boolean)
        ' Blank means Nothing, empty or only spaces, as IsNull judges with bolBlank True.
        If IsNull(strItem, True) Then Exit Sub
        ' Contains uses string equality, so names differing only in case are added as separate
        ' items.
        If objCombo.Items.Contains(strItem) Then Exit Sub
        objCombo.Items.Add(strItem)
    End Sub

    ''' <summary>
    ''' フォームのボタンを使用可/不可にする
    ''' </summary>
    Public Sub pEnabledCommandBoutton(ByVal objForm As Control, ByVal bolEnabled As Boolean,
                                      ByVal bolOption1 As Boolean, ByVal bolOption2 As Boolean)
        ' Recursion walks nested containers such as panels and group boxes, so buttons at any
        ' depth change; a Button's own child controls are not visited.
        For Each objControl As Control In objForm.Controls
            If TypeOf objControl Is Button Then
                objControl.Enabled = bolEnabled
            Else
                pEnabledCommandBoutton(objControl, bolEnabled, bolOption1, bolOption2)
            End If
        Next
    End Sub

    ''' <summary>
    ''' メッセージラベルを表示(文字付き)、または非表示にして、すぐに再描画する
    ''' </summary>
    Public Sub pShowMessageLabel(ByVal objForm As Form, ByVal objLabel As Label, ByVal bolShow As Boolean,
                                 ByVal strMsg As String, ByVal intOption As Integer)
        ' The text is set even when hiding, so a hidden label still carries the last message.
        objLabel.Text = strMsg
        objLabel.Visible = bolShow
        ' Refresh repaints at once, so the label shows before a long step on the same thread
        ' blocks painting.
        objForm.Refresh()
    End Sub

    ''' <summary>
    ''' 画面の位置を、設定フォルダの「フォーム名.ini」(KEY:値) に保存、または読み込む
    ''' </summary>
    Public Sub pGetSaveFormSetting(ByVal bolGet As eGetSave, ByVal objForm As Form,
                                   ByVal bolOption1 As Boolean, ByVal bolOption2 As Boolean, ByVal bolOption3 As Boolean,
                                   Optional ByVal bolOption4 As Boolean = False, Optional ByVal bolOption5 As Boolean = False,
                                   Optional ByVal bolOption6 As Boolean = False, Optional ByVal bolOption7 As Boolean = False,
                                   Optional ByVal bolOption8 As Boolean = False)
        ' The settings folder is a subfolder named after the assembly inside the program's own
        ' folder, and each form gets its own Name.ini there.
        Dim strPath As String = pAdd_PathFile(pGetPath2GalratecAppExeRoute(), pGetApp2RouteName())
        Dim strFile As String = pAdd_PathFile(strPath, objForm.Name & ".ini")
        Dim intPoint As Integer

        Try
            If bolGet = eGetSave.eGet Then
                ' No file means nothing was saved yet, so the form keeps its designer position.
                If Not File.Exists(strFile) Then Exit Sub
                ' Starting from the current location means a file lacking LEFT or TOP keeps that
                ' coordinate.
                Dim objLocation As Point = objForm.Location
                For Each strData As String In File.ReadAllLines(strFile)
                    ' InStr is 1-based and 0 means no colon, so lines without one are skipped.
                    intPoint = InStr(strData, ":")
                    If intPoint > 0 Then
                        ' The key taken by Mid includes the colon, so only upper-case keys with
                        ' nothing before the colon match: "LEFT:120" sets X to 120.
                        Select Case Mid(strData, 1, intPoint)
                            Case "LEFT:"
                                ' CInt throws on a value that is not a number; the Catch then
                                ' leaves the form where it was, because Location is only assigned
                                ' after the loop.
                                objLocation.X = CInt(Mid(strData, intPoint + 1))
                            Case "TOP:"
                                objLocation.Y = CInt(Mid(strData, intPoint + 1))
                        End Select
                    End If
                Next
                ' StartPosition must be Manual or Windows Forms places the form itself when it is
                ' shown, ignoring the Location set here.
                objForm.StartPosition = FormStartPosition.Manual
                objForm.Location = objLocation
            Else
                ' The result is not checked; if the folder cannot be made, WriteAllText throws,
                ' the Catch takes it and nothing is saved.
                pCreatePath(strPath)
                ' Each save replaces the whole file with the two lines, in the same KEY:value form
                ' the read branch parses.
                File.WriteAllText(strFile, "LEFT:" & objForm.Left & vbCrLf & "TOP:" & objForm.Top & vbCrLf)
            End If
        Catch ex As Exception
            ' 画面位置が読めないときは既定の位置
        End Try
    End Sub

    ''' <summary>
    ''' Windows のファイル名に使えない文字 (\ / : * ? " &lt; &gt; |) を含むとき True
    ''' </summary>
    Public Function pisNGAscii(ByVal strName As String) As Boolean
        ' Any one of the nine characters in mNG_CHARS gives True; an empty name gives False.
        Return strName.IndexOfAny(mNG_CHARS.ToCharArray()) >= 0
    End Function

    ''' <summary>
    ''' フォルダをエクスプローラで開く
    ''' </summary>
    Public Sub pOpenExplorer(ByVal strPath As String)
        Try
            ' The path is wrapped in quotes so a folder with spaces reaches explorer as one
            ' argument.
            System.Diagnostics.Process.Start("explorer.exe", """" & strPath & """")
        Catch ex As Exception
            Dim strMsg As String = ""
            ' A failure to start explorer is shown in a message box with the exception text and is
            ' not passed to the caller.
            strMsg = "エラーがありました."
            strMsg = strMsg & vbCrLf & " " & ex.Message
            strMsg = strMsg & vbCrLf & "のエラーがありました."
            MsgBox(strMsg, MsgBoxStyle.Critical, "確認")
        End Try
    End Sub

End Module
