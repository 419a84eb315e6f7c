''' <summary>
''' Declares the UNLHA32.DLL entry points, runs one archive command line through the DLL's Unlha
''' function, and maps the DLL's numeric error codes to Japanese messages. pLha_FileName2LhaFile
''' prepares a space-filled output buffer, passes the command and buffer length to Unlha, and keeps
''' the raw return code in the module field mRetVal. It treats only zero as success and does not
''' translate non-zero codes itself. ErrorMessage_Unlha32 is a pure lookup over the ERROR_ constants
''' declared at the end of the module, which run consecutively from 32773 to 32845.
''' </summary>
Module basLha

    'UNLHA32.DLL を読み込む。
    ' BoolFlagTrue  背景で実行する
    ' BoolFlagFalse 背景で実行しない
    ' エラーコードは basComm.eRetCode を参照で、
    Public Declare Function UnlhaSetBackGroundMode Lib "unlha32" (ByVal BoolFlag As Boolean) As Boolean

    ' UNLHA32.DLLの処理中状態を示す。
    '   True – 処理中
    '   False – 処理していない
    Public Declare Function UnlhaGetRunning Lib "unlha32" () As Boolean


    'UNLHA32.DLL の画面表示状況を示す。
    '   True – 非表示
    '   False – 表示
    Public Declare Function UnlhaGetBackGroundMode Lib "unlha32" () As Boolean

    '  マウスカーソルの状態を設定する。
    '   True  – ウェイトカーソル表示
    '  False – 矢印カーソル表示
    Public Declare Function UnlhaSetCursorMode Lib "unlha32" (ByVal BoolFlag As Boolean) As Boolean

    ' unlhaの状態を知らせる。
    '   True  – ウェイトカーソル表示
    '  False – 矢印カーソル表示
    Public Declare Function UnlhaGetCursorMode Lib "unlha32" () As Boolean


    ' UNLHA32.DLL のバージョンを返す。
    '  Str(UnlhaGetVersion())
    Public Declare Function UnlhaGetVersion Lib "unlha32" () As IntPtr

    ' UNLHA32.DLL の関数。
    ' 戻り値にはエラーコードが返る
    'basComm.eRetCode を利用してチェック
    ' iWhdc,コマンド、戻りの値を収めるポインタ、渡せるサイズ
    Public Declare Function Unlha Lib "unlha32" (ByVal hWnd As Integer,
                     ByVal sCmdLine As String,
                     ByVal sOutPut As String,
                     ByVal nSize As Integer) As Integer


    ''' <summary>
    ''' UNLHA32.DLLを利用したファイルの一括圧縮
    ''' </summary>
    ''' <param name="whdc"></param>
    ''' <param name="strComm"></param>
    ''' <param name="rPutStr"></param>
    ''' <returns></returns>
    Public Function pLha_FileName2LhaFile(
                     ByVal whdc As IntPtr,
                     ByVal strComm As String,
                     Optional ByRef rPutStr As String = "") As eRetCode

        'とりあえず失敗で初期化
        pLha_FileName2LhaFile = eRetCode.failed
        '局所宣言
        Dim intMyBufLen As Integer = Len(rPutStr)

        ' The buffer size comes from the length of the string the caller passes in rPutStr.
        ' Passing a 4096-character string requests a 4096-character result area; an empty or
        ' omitted argument falls back to 2048.
        If intMyBufLen = 0 Then
            intMyBufLen = 2048
        End If

        ' The output string is replaced by that many spaces before anything else happens. The
        ' caller's original contents are therefore discarded even when the command is blank and
        ' Unlha is never called.
        rPutStr = Space(intMyBufLen)

        ' A blank or whitespace-only command skips the DLL call, and the function returns failed
        ' with rPutStr still holding only spaces.
        If Trim(strComm) = "" Then
            '実行文がからの場合
        Else
            ' Exceptions from the call, such as the DLL failing to load, are swallowed. The result
            ' stays failed and no message is shown.
            Try
                ' Unlha receives the handle, the command text, the buffer and the same length used
                ' to build the buffer as nSize. Its code is stored in the module field rather than
                ' a local, so the last result stays readable inside this module after the call
                ' returns.
                mRetVal = Unlha(whdc, strComm, rPutStr, intMyBufLen)
                '正常終了時0を返すため、0で戻っているか確認
                If mRetVal = 0 Then
                    'LHAの戻り値がある場合
                    If InStr(rPutStr, vbNullChar) Then
                        'NULL文字以降をカットする
                        rPutStr = Trim(Mid(rPutStr, 1, InStr(rPutStr, vbNullChar) - 1))
                    End If
                    ' ok is set only for a zero return, after the output has been cut at the first
                    ' null character and trimmed. For example, "abc", a null and the remaining
                    ' padding come back as "abc". A non-zero code leaves failed and the untrimmed,
                    ' space-padded buffer.
                    pLha_FileName2LhaFile = eRetCode.ok
                End If
            Catch ex As Exception

            End Try

        End If

    End Function

    ''' <summary>
    ''' Takes the code as Long, so an Integer return from Unlha widens without loss. The result is
    ''' always a Japanese sentence and never Nothing, because every branch, including Case Else,
    ''' assigns it.
    ''' </summary>
    Private Function ErrorMessage_Unlha32(ByVal errCode As Long) As String
        ' Each Case compares errCode with one of the constants declared below. Renumbering or
        ' adding a constant changes which branch answers a given code.
        Select Case errCode
            ' Zero is the DLL's success value, the same test pLha_FileName2LhaFile applies to its
            ' return code.
            Case 0
                'UNLHA32.DLL および lha.exe の処理が正常に終了した場合
                ErrorMessage_Unlha32 = "正常に処理が終了しました。"

            Case ERROR_DISK_SPACE
                'ディスクの空き容量が足りない
                ErrorMessage_Unlha32 = "ディスクの空き容量が足りません。"

            Case ERROR_READ_ONLY
                '読取専用の同名ファイルが存在するために上書きすることができなかった
                ErrorMessage_Unlha32 = "読込専用の同名ファイルが存在しています。"
            Case ERROR_USER_SKIP
                'ユーザにより処理がキャンセルされた
                ErrorMessage_Unlha32 = "ユーザによりディレクトリ作成がキャンセルされました。"
            Case ERROR_UNKNOWN_TYPE
                '無効なファイルタイプを指定した
                'FILETYPE_SYSTEM、FILETYPE_HIDDEN、FILETYPE_READONLY のいずれでもない値が指定された
                ErrorMessage_Unlha32 = "特殊属性のファイルへ上書きできませんでした。"

            Case ERROR_FILE_CRC
                '解凍中にファイルの CRC が書庫内に記録されている
                'CRC と異なることを検出した
                ErrorMessage_Unlha32 = "ファイルのCRCが書庫の情報と異なっています。"
            Case ERROR_FILE_OPEN
                '解凍中にファイルをオープンすることができなかった
                ErrorMessage_Unlha32 = "ファイルの内部的なオープンエラーです。"
            ' ERROR_MORE_FRESH and ERROR_ALREADY_EXIST both describe a same-named file at the
            ' destination but keep separate texts, so the message still tells them apart.
            Case ERROR_MORE_FRESH
                ErrorMessage_Unlha32 = "展開先に同名のファイルが存在しています。"
            Case ERROR_NOT_EXIST
                ErrorMessage_Unlha32 = "ファイルが展開先に存在しません｡"
            Case ERROR_ALREADY_EXIST
                ErrorMessage_Unlha32 = "同名のファイルが展開先に既に存在しています｡"
            Case ERROR_MAKEDIRECTORY
                ErrorMessage_Unlha32 = "ディレクトリの作成に失敗しました｡"
            Case ERROR_CANNOT_WRITE
                '解凍中にファイルの書き込みに失敗した
                ErrorMessage_Unlha32 = "ファイルの書き込みに失敗しました。"

            Case ERROR_HUFFMAN_CODE
                ErrorMessage_Unlha32 = "書庫が壊れています｡"
            Case ERROR_HEADER_CRC
                'ヘッダの CRC が書庫内に記録されている
                '値と異なることを検出した
                ErrorMessage_Unlha32 = "ヘッダのCRCが一致しません。"
            Case ERROR_HEADER_BROKEN
                '書庫の途中でヘッダデータの前後関係がおかしい
                ErrorMessage_Unlha32 = "書庫のヘッダが破損しています｡"
            Case ERROR_ARC_FILE_OPEN
                '書庫を開けない
                ErrorMessage_Unlha32 = "書庫のオープンに失敗しました。"
            Case ERROR_NOT_ARC_FILE
                '書庫名を指定していない
                ErrorMessage_Unlha32 = "書庫が指定されていません。"
            Case ERROR_CANNOT_READ
                '書庫内のファイルを読込むことができなかった
                ErrorMessage_Unlha32 = "ファイルの読み込みに失敗しました。"
            Case ERROR_FILE_STYLE
                '書庫が LZH 書庫ではない
                ErrorMessage_Unlha32 = "このファイルはLZH書庫ではありません。"
            Case ERROR_COMMAND_NAME
                '不明なコマンドが指定されている
                ErrorMessage_Unlha32 = "コマンドに誤りがあります。"

            Case ERROR_MORE_HEAP_MEMORY
                '作業メモリが不足している
                ErrorMessage_Unlha32 = "作業メモリを確保できませんでした。"
            Case ERROR_ENOUGH_MEMORY
                '結果バッファーが不足している
                ErrorMessage_Unlha32 = "処理結果のバッファを確保できませんでした。"
            Case ERROR_ALREADY_RUNNING
                'Unlha() を二重起動しようとした
                ErrorMessage_Unlha32 = "UNLHA32.DLL が既に動作中です。"
            Case ERROR_USER_CANCEL
                'ユーザ操作により処理が中止された場合
                ErrorMessage_Unlha32 = "ユーザにより、処理がキャンセルされました。"
            ' This is the first branch naming ERROR_HARC_ISNOT_OPENED, so it decides the message
            ' for that code.
            Case ERROR_HARC_ISNOT_OPENED
                ErrorMessage_Unlha32 = "HARCハンドルが不正です。"
            Case ERROR_NOT_SEARCH_MODE
                '書庫を検索しようとしたところ、最初に必ず UnlhaOpenArchive() が
                'コールされていなければならないことが関数"bOkRunUnlha()" を
                'チェックすることにより判明した場合
                '現在の検索モードと異なるモードで UnlhaSetAttribute() 関数が
                'コールされた場合
                ErrorMessage_Unlha32 = "書庫の検索に失敗しました。"

            Case ERROR_NOT_SUPPORT
                ErrorMessage_Unlha32 = "サポートされていないAPIです。"

            Case ERROR_TIME_STAMP
                '更新(フレッシュ)時、日付を指定しない場合発生
                ErrorMessage_Unlha32 = "日時指定に誤りがあります。"
            Case ERROR_TMP_OPEN
                '作業用ファイルを開けない
                ErrorMessage_Unlha32 = "作業ファイルが開けません。"
            Case ERROR_LONG_FILE_NAME
                '格納ファイル名にファイル名として許容できないほど
                '長いファイル名が登録されている場合に発生
                ErrorMessage_Unlha32 = "パス名が長すぎます。"

            Case ERROR_ARC_READ_ONLY
                ErrorMessage_Unlha32 = "読込専用の書庫です。"
            Case ERROR_SAME_NAME_FILE
                ErrorMessage_Unlha32 = "書庫に同じ名前のファイルが存在しています。"
            ' Select Case stops at the first matching branch. ERROR_HARC_ISNOT_OPENED therefore
            ' keeps the HARC handle message from the earlier branch, and this branch answers only
            ' ERROR_NOT_FIND_ARC_FILE.
            Case ERROR_NOT_FIND_ARC_FILE, ERROR_HARC_ISNOT_OPENED
                ErrorMessage_Unlha32 = "指定された書庫ファイルが見つかりません。"
            Case ERROR_RESPONSE_READ
                ErrorMessage_Unlha32 = "レスポンスファイルからの読込に失敗しました。"
            Case ERROR_NOT_FILENAME
                ErrorMessage_Unlha32 = "ファイルが指定されていません｡"
            Case ERROR_TMP_COPY
                ErrorMessage_Unlha32 = "作業用書庫へコピーできません。"
            Case ERROR_EOF
                ErrorMessage_Unlha32 = "予期しない箇所でファイルの終わりが検知されたました｡"
            Case ERROR_ADD_TO_LARC
                ErrorMessage_Unlha32 = "この書庫は操作できません。"
            Case ERROR_TMP_BACK_SPACE
                ErrorMessage_Unlha32 = "作業中にディスクの空き容量がなくなりました。"
            Case ERROR_SHARING
                ErrorMessage_Unlha32 = "ファイルの共有エラーが発生しました。"
            Case ERROR_NOT_FIND_FILE
                ErrorMessage_Unlha32 = "ファイルが見当たりません。"
            Case ERROR_LOG_FILE
                ErrorMessage_Unlha32 = "ログファイルへの書き込みに失敗しました｡"
            Case ERROR_NO_DEVICE
                ErrorMessage_Unlha32 = "デバイス(ドライブ) にアクセスできません。"
            Case ERROR_GET_ATTRIBUTES
                ErrorMessage_Unlha32 = "ファイルの属性取得に失敗しました｡"
            Case ERROR_SET_ATTRIBUTES
                ErrorMessage_Unlha32 = "ファイルの属性変更に失敗しました。"
            Case ERROR_GET_INFORMATION
                ErrorMessage_Unlha32 = "ファイルの情報取得に失敗しました。"
            ' ERROR_GET_POINT and ERROR_SET_POINT produce the same text, so the message alone
            ' cannot distinguish the two codes.
            Case ERROR_GET_POINT
                ErrorMessage_Unlha32 = "ファイル操作に失敗しました。"
            Case ERROR_SET_POINT
                ErrorMessage_Unlha32 = "ファイル操作に失敗しました。"
            Case ERROR_CONVERT_TIME
                ErrorMessage_Unlha32 = "タイムスタンプの変換に失敗しました。"
            Case ERROR_GET_TIME
                ErrorMessage_Unlha32 = "タイムスタンプの取得に失敗しました。"
            Case ERROR_SET_TIME
                ErrorMessage_Unlha32 = "タイムスタンプの設定に失敗しました。"
            Case ERROR_CLOSE_FILE
                ErrorMessage_Unlha32 = "ファイルをクローズできませんでした。"
            Case ERROR_HEAP_MEMORY
                ErrorMessage_Unlha32 = "ヒープメモリの解放に失敗しました。"
            Case ERROR_HANDLE
                ErrorMessage_Unlha32 = "FindClose の呼び出しに失敗しました｡"
            Case ERROR_TIME_STAMP_RANGE
                ErrorMessage_Unlha32 = "タイムスタンプが不正です。"
            Case ERROR_MAKE_ARCHIVE
                ErrorMessage_Unlha32 = "書庫が正常に作成できませんでした。"
            Case ERROR_NOT_CONFIRM_NAME
                ErrorMessage_Unlha32 = "パス名が正しく記録できませんでした。"
            Case ERROR_UNEXPECTED_EOF
                ErrorMessage_Unlha32 = "ヘッダ読み込みに失敗しました｡"
            Case ERROR_INVALID_END_MARK
                ErrorMessage_Unlha32 = "不正な終了情報が書庫のエンドマークとして記録されています。"
            Case ERROR_INVOLVED_LZH
                ErrorMessage_Unlha32 = "他の書庫に格納されている LZH書庫です。"
            Case ERROR_NO_END_MARK
                ErrorMessage_Unlha32 = "必要な終了情報が書庫のエンドマークとして記録されていません。"
            Case ERROR_HDR_INVALID_SIZE
                ErrorMessage_Unlha32 = "不正なヘッダサイズです。"
            Case ERROR_UNKNOWN_LEVEL
                ErrorMessage_Unlha32 = "unlha32.DLL で扱えないヘッダ形式です。"
            Case ERROR_BROKEN_DATA
                ErrorMessage_Unlha32 = " 格納ファイルが壊れています。"
            Case ERROR_INVALID_PATH
                ErrorMessage_Unlha32 = "パスが基準ディレクトリやルートディレクトリを越えています。"
            Case ERROR_TOO_BIG
                ErrorMessage_Unlha32 = "ファイルサイズが大きすぎます。"
            Case ERROR_EXECUTABLE_FILE
                ErrorMessage_Unlha32 = "この拡張子は抑止されています。"
            Case ERROR_INVALID_VALUE
                ErrorMessage_Unlha32 = "パラメータの整合性がとれません。"
            Case ERROR_HDR_EXPLOIT
                ErrorMessage_Unlha32 = "不正なヘッダが見つかりました。"
            ' Codes with no branch land here. These include the declared ERROR_METHOD,
            ' ERROR_PASSWORD_FILE, ERROR_VERSION, ERROR_TOO_MANY_FILES and ERROR_COMMENT_HEADER,
            ' and any value other than 0 outside the 32773 to 32845 range.
            Case Else
                '登録されていないエラーの場合
                ErrorMessage_Unlha32 = "登録されていないエラーが発生しました。"

        End Select


    End Function

    '------------------------------------------------------------------------------------
    'UNLHA32.DLLから
    '------------------------------------------------------------------------------------
    'エラーコードリスト
    Public Const ERROR_DISK_SPACE As Long = 32773&
    ''' <summary>
    ''' Each constant is exactly one greater than the one before, starting at 32773. The &amp;
    ''' suffix makes them Long literals, so comparisons against the Integer return code widen the
    ''' Integer.
    ''' </summary>
    Public Const ERROR_READ_ONLY As Long = 32774&
    Public Const ERROR_USER_SKIP As Long = 32775&
    Public Const ERROR_UNKNOWN_TYPE As Long = 32776&
    ''' <summary>
    ''' ERROR_METHOD has no branch in the lookup and reports the unregistered-error text.
    ''' </summary>
    Public Const ERROR_METHOD As Long = 32777&
    Public Const ERROR_PASSWORD_FILE As Long = 32778&
    Public Const ERROR_VERSION As Long = 32779&
    Public Const ERROR_FILE_CRC As Long = 32780&
    Public Const ERROR_FILE_OPEN As Long = 32781&
    Public Const ERROR_MORE_FRESH As Long = 32782&
    Public Const ERROR_NOT_EXIST As Long = 32783&
    Public Const ERROR_ALREADY_EXIST As Long = 32784&
    ''' <summary>
    ''' ERROR_TOO_MANY_FILES also has no branch and falls to the unregistered-error text.
    ''' </summary>
    Public Const ERROR_TOO_MANY_FILES As Long = 32785&
    Public Const ERROR_MAKEDIRECTORY As Long = 32786&
    Public Const ERROR_CANNOT_WRITE As Long = 32787&
    Public Const ERROR_HUFFMAN_CODE As Long = 32788&
    ''' <summary>
    ''' ERROR_COMMENT_HEADER has no branch either; the next code with its own message is
    ''' ERROR_HEADER_CRC.
    ''' </summary>
    Public Const ERROR_COMMENT_HEADER As Long = 32789&
    Public Const ERROR_HEADER_CRC As Long = 32790&
    Public Const ERROR_HEADER_BROKEN As Long = 32791&
    Public Const ERROR_ARC_FILE_OPEN As Long = 32792&
    Public Const ERROR_NOT_ARC_FILE As Long = 32793&
    Public Const ERROR_CANNOT_READ As Long = 32794&
    Public Const ERROR_FILE_STYLE As Long = 32795&
    Public Const ERROR_COMMAND_NAME As Long = 32796&
    Public Const ERROR_MORE_HEAP_MEMORY As Long = 32797&
    Public Const ERROR_ENOUGH_MEMORY As Long = 32798&
    Public Const ERROR_ALREADY_RUNNING As Long = 32799&
    Public Const ERROR_USER_CANCEL As Long = 32800&
    ''' <summary>
    ''' ERROR_HARC_ISNOT_OPENED appears in two branches of the lookup, and the earlier one wins.
    ''' </summary>
    Public Const ERROR_HARC_ISNOT_OPENED As Long = 32801&
    Public Const ERROR_NOT_SEARCH_MODE As Long = 32802&
    Public Const ERROR_NOT_SUPPORT As Long = 32803&
    Public Const ERROR_TIME_STAMP As Long = 32804&
    Public Const ERROR_TMP_OPEN As Long = 32805&
    Public Const ERROR_LONG_FILE_NAME As Long = 32806&
    Public Const ERROR_ARC_READ_ONLY As Long = 32807&
    Public Const ERROR_SAME_NAME_FILE As Long = 32808&
    Public Const ERROR_NOT_FIND_ARC_FILE As Long = 32809&
    Public Const ERROR_RESPONSE_READ As Long = 32810&
    Public Const ERROR_NOT_FILENAME As Long = 32811&
    Public Const ERROR_TMP_COPY As Long = 32812&
    Public Const ERROR_EOF As Long = 32813&
    Public Const ERROR_ADD_TO_LARC As Long = 32814&
    Public Const ERROR_TMP_BACK_SPACE As Long = 32815&
    Public Const ERROR_SHARING As Long = 32816&
    Public Const ERROR_NOT_FIND_FILE As Long = 32817&
    Public Const ERROR_LOG_FILE As Long = 32818&
    Public Const ERROR_NO_DEVICE As Long = 32819&
    Public Const ERROR_GET_ATTRIBUTES As Long = 32820&
    Public Const ERROR_SET_ATTRIBUTES As Long = 32821&
    Public Const ERROR_GET_INFORMATION As Long = 32822&
    Public Const ERROR_GET_POINT As Long = 32823&
    Public Const ERROR_SET_POINT As Long = 32824&
    Public Const ERROR_CONVERT_TIME As Long = 32825&
    Public Const ERROR_GET_TIME As Long = 32826&
    Public Const ERROR_SET_TIME As Long = 32827&
    Public Const ERROR_CLOSE_FILE As Long = 32828&
    Public Const ERROR_HEAP_MEMORY As Long = 32829&
    Public Const ERROR_HANDLE As Long = 32830&
    Public Const ERROR_TIME_STAMP_RANGE As Long = 32831&
    Public Const ERROR_MAKE_ARCHIVE As Long = 32832&
    Public Const ERROR_NOT_CONFIRM_NAME As Long = 32833&
    Public Const ERROR_UNEXPECTED_EOF As Long = 32834&
    Public Const ERROR_INVALID_END_MARK As Long = 32835&
    Public Const ERROR_INVOLVED_LZH As Long = 32836&
    Public Const ERROR_NO_END_MARK As Long = 32837&
    Public Const ERROR_HDR_INVALID_SIZE As Long = 32838&
    Public Const ERROR_UNKNOWN_LEVEL As Long = 32839&
    Public Const ERROR_BROKEN_DATA As Long = 32840&
    Public Const ERROR_INVALID_PATH As Long = 32841&
    Public Const ERROR_TOO_BIG As Long = 32842&
    Public Const ERROR_EXECUTABLE_FILE As Long = 32843&
    Public Const ERROR_INVALID_VALUE As Long = 32844&
    ''' <summary>
    ''' ERROR_HDR_EXPLOIT is the highest code declared. A newer code needs both a constant here and
    ''' its own branch in the lookup; otherwise it receives the unregistered-error text.
    ''' </summary>
    Public Const ERROR_HDR_EXPLOIT As Long = 32845&

    'UNLHA32.DLLから
    '------------------------------------------------------------------------------------

    Private mRetVal As Integer = 0


End Module
