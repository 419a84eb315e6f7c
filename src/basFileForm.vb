' Wraps the standard Windows open-file and folder-browser dialogs so callers get the chosen path
' back as a plain string, with an empty string when the user cancels. It also creates, checks and
' deletes a shortcut to the running executable in the current user's SendTo folder. All three
' SendTo routines build the same path: the name from pGetApp2RouteExecuteName, an optional suffix,
' then .lnk. A link made with a given suffix can therefore only be checked or removed by passing
' that same suffix. Results use eRetCode, with ok and failed as the values set.
Imports System.IO
Imports Microsoft.Win32

Module basFileForm

    Private mRetVal As eRetCode = eRetCode.failed

    ''' <summary>
    ''' ファイルを選択する.(フォームから)
    ''' </summary>
    ''' <param name="strFileDefault">開く初期に表示するファイル (省略可)</param>
    ''' <param name="strFileExtend">表示するファイルの拡張子</param>
    ''' <param name="strFolder">表示するフォルダ</param>
    ''' <returns></returns>
    Public Function pOpenFileDialog(Optional strFileDefault As String = "", _
                                    Optional strFileExtend As String = "", _
                                    Optional strFolder As String = "") As String

        '局所宣言
        Dim objFileDialog As New OpenFileDialog     'OpenFileDialogクラス 
        Dim strFilter As String = ""
        ' Splits the extension list on commas, so "txt,csv" gives two entries. Extensions are
        ' expected without a leading dot and are not trimmed, so a space after a comma stays
        ' inside the pattern.
        Dim strFileWork() As String = strFileExtend.Split(",")
        Dim lngX As Integer = 0

        'とりあえず戻り値を初期化しておく
        pOpenFileDialog = ""

        ' 初期表示するファイルを指定する 
        If pIn2String(strFileDefault, False, "", False) = "" Then
            '初期表示設定なし
        Else
            ' Preselects a file name only when pIn2String reports a non-empty value; otherwise the
            ' dialog opens with the name box empty.
            objFileDialog.FileName = strFileDefault
        End If

        '初期に開くフォルダ
        If strFolder.Length = 0 Then
            ' With no folder given, the dialog starts in the desktop path returned by
            ' pGetPath2DeskTop.
            objFileDialog.InitialDirectory = pGetPath2DeskTop()
        Else
            ' 初期表示するディレクトリを指定する 
            objFileDialog.InitialDirectory = strFolder
        End If
        '拡張子指定がなかったら、すべて 
        If strFileExtend = "" Then
            objFileDialog.Filter = "すべてのファイル(*.*)|*.*"
        Else
            ' 表示されるフィルタを指定する 
            If strFileWork.Length = 1 Then
                ' A single extension such as "txt" yields the filter "指定の拡張子(*.txt)|*.txt":
                ' display text and pattern separated by a bar.
                objFileDialog.Filter =
                         "指定の拡張子(*." & strFileExtend & ")|*." & strFileExtend
            Else
                ' Several extensions are joined with semicolons into one pattern. For example,
                ' "txt,csv" produces "*.txt;*.csv", which serves as both label and pattern of a
                ' single filter entry.
                For lngX = 0 To strFileWork.Length - 1
                    If lngX = 0 Then
                        strFilter = "*." & strFileWork(lngX)
                    Else
                        strFilter &= ";*." & strFileWork(lngX)
                    End If
                Next
                objFileDialog.Filter =
                         "指定の拡張子(" & strFilter & ")|" & strFilter
            End If
        End If
        ' フィルタの検索インデックスを設定する 
        objFileDialog.FilterIndex = 2

        ' ダイアログボックスのタイトルを指定する 
        objFileDialog.Title = "ファイルを選択してください"
        ' ユーザーの前回のディレクトリを使用する
        objFileDialog.RestoreDirectory = True
        ' ファイル存在の判定
        objFileDialog.CheckFileExists = True
        ' パスの存在の判定
        objFileDialog.CheckPathExists = True

        ' The dialog is modal. On OK the full selected path is returned; on cancel the empty
        ' string set at the start remains. Because CheckFileExists is on, only an existing file
        ' can be confirmed.
        If objFileDialog.ShowDialog() = DialogResult.OK Then
            ' ファイルを選択していたら、パスの選択結果を返す 
            pOpenFileDialog = objFileDialog.FileName
        End If
        objFileDialog.Dispose()

    End Function

    ''' <summary>
    ''' フォルダの選択
    ''' </summary>
    ''' <param name="strTitle">タイトル文字  (省略可)</param>
    ''' <param name="strDefPath">初期表示パス    (省略可)</param>
    ''' <returns></returns>
    Public Function pOpenFolderDialog( _
         Optional strTitle As String = "フォルダを選択して下さい.", _
         Optional strDefPath As String = "", _
         Optional bolNewFolder As Boolean = False) As String
        Dim StrRet As String = ""

        Dim objFolderBrowser As New FolderBrowserDialog

        '変数に値の設定
        objFolderBrowser.Description = strTitle
        '選択初期設定
        If strDefPath = "" Then
            strDefPath = ""
        End If
        '選択場所
        objFolderBrowser.SelectedPath = strDefPath
        'New　フォルダボタン表示
        objFolderBrowser.ShowNewFolderButton = bolNewFolder

        'ダイアログボックスを表示する
        If objFolderBrowser.ShowDialog() = DialogResult.OK Then
            ' SelectedPath is read only after OK, so cancelling returns the empty StrRet even when
            ' strDefPath was supplied.
            StrRet = objFolderBrowser.SelectedPath
        End If

        '終了処理
        objFolderBrowser.Dispose()

        pOpenFolderDialog = StrRet

    End Function

    ''' <summary>
    ''' application(自分自身)を、sendto に対して登録
    ''' </summary>
    ''' <param name="strLinkAdd">linkにfileNameに追加する文字列(初期:Null)</param>
    ''' <param name="strCommand">application(自分自身を起動する時に入れる引数)</param>
    ''' <returns></returns>
    Public Function pCreateApp2SendTo(Optional strLinkAdd As String = "", Optional strCommand As String = "") As eRetCode

        ' Starts as failed so that an exception anywhere in the shell calls leaves failed as the
        ' result.
        pCreateApp2SendTo = eRetCode.failed

        '局所宣言
        Dim strMsg As String = ""
        Dim strDestPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.SendTo)
        Dim strApp2FileName As String = Application.ExecutablePath
        ' The default link is the name from pGetApp2RouteExecuteName plus .lnk in the per-user
        ' SendTo folder. With a suffix, that name "App" and suffix "_x" give "App_x.lnk".
        Dim strLinkFiile As String = pAdd_PathFile(strDestPath, pGetApp2RouteExecuteName() & ".lnk")
        Dim intPtr2Link As IntPtr = IntPtr.Zero

        '渡されたlinkファイルが空でない場合
        If Not IsNull(strLinkAdd, True) Then
            strLinkFiile = pAdd_PathFile(strDestPath, _
                     pGetApp2RouteExecuteName() & strLinkAdd & ".lnk")
        End If

        Try
            ' WScript.Shell is created late bound, so CreateShortcut, the property sets and Save
            ' are resolved at run time. Any failure among them arrives as an exception and is
            ' reported in a message box.
            Dim objShell As Object = CreateObject("WScript.Shell")

            With objShell.CreateShortcut(strLinkFiile)
                '説明
                .Description = pGetApp2RouteExecuteName()
                'パスの指定
                .TargetPath = strApp2FileName

                ' Arguments are set only when IsNull says strCommand is not empty; otherwise the
                ' shortcut launches the executable with no parameters.
                If Not IsNull(strCommand, True) Then
                    .Arguments = strCommand
                End If
                .Save()
            End With

            ' Reached only after Save returned without an exception.
            pCreateApp2SendTo = eRetCode.ok
        Catch ex As Exception
            strMsg = "スタートアップ登録に失敗しました."
            strMsg &= vbCrLf & " " & ex.Message
            strMsg &= vbCrLf & "のエラーがありました."
            'エラーメッセージを表示する
            MsgBox(strMsg, MsgBoxStyle.Critical, "確認")

        End Try

    End Function

    ''' <summary>
    ''' sendto を消すメソッド
    ''' </summary>
    ''' <param name="strLinkAdd"></param>
    ''' <returns></returns>
    Public Function pDelApp2SendTo( _
                     Optional strLinkAdd As String = "") As eRetCode

        '局所宣言
        Dim strSendTo = System.Environment.GetFolderPath( _
                         Environment.SpecialFolder.SendTo)
        Dim strLinkFiile As String = pAdd_PathFile(strSendTo, pGetApp2RouteExecuteName() & ".lnk")

        If Not IsNull(strLinkAdd, True) Then
            strLinkFiile = pAdd_PathFile(strSendTo, _
                    pGetApp2RouteExecuteName() & strLinkAdd & ".lnk")
        End If
        ' A link that is already absent counts as success, so repeated calls are harmless. Only an
        ' exception from File.Delete gives failed, and no message is shown.
        If File.Exists(strLinkFiile) Then

            Try
                File.Delete(strLinkFiile)

                pDelApp2SendTo = eRetCode.ok
            Catch ex As Exception
                pDelApp2SendTo = eRetCode.failed
            End Try
        Else
            pDelApp2SendTo = eRetCode.ok
        End If


    End Function

    ''' <summary>
    ''' sendto にリンクファイルが存在するか
    ''' </summary>
    ''' <param name="strLinkAdd"></param>
    ''' <returns></returns>
    Public Function pChkApp2SendTo(Optional strLinkAdd As String = "") As eRetCode

        'sendto path
        Dim strSendTo = System.Environment.GetFolderPath( _
                         Environment.SpecialFolder.SendTo)
        Dim strLinkFiile As String = pAdd_PathFile( _
                 strSendTo, pGetApp2RouteExecuteName() & ".lnk")
        If Not IsNull(strLinkAdd, True) Then
            strLinkFiile = pAdd_PathFile(strSendTo, _
                     pGetApp2RouteExecuteName() & strLinkAdd & ".lnk")
        End If

        ' ok means the link file exists and failed means it does not, so callers read failed as
        ' "not registered" rather than as an error.
        If File.Exists(strLinkFiile) Then
            pChkApp2SendTo = eRetCode.ok
        Else
            pChkApp2SendTo = eRetCode.failed
        End If

    End Function

End Module
