''' <summary>
''' ZIP32J.DLL の薄いラッパー. basLha と同じく Declare で宣言し、最初の呼び出しで読み込む.
''' </summary>
Module basZip

    ' ZIP32J.DLL の関数。
    ' 戻り値は zip の終了コード (0:正常終了)
    ' iWhdc,コマンド、戻りの値を収めるポインタ、渡せるサイズ
    Public Declare Function Zip Lib "zip32j" (ByVal hWnd As IntPtr,
                     ByVal szCmdLine As String,
                     ByVal szOutput As String,
                     ByVal dwSize As Integer) As Integer

    ''' <summary>
    ''' ZIP32J.DLLを利用したファイルの圧縮
    ''' </summary>
    ''' <param name="whdc"></param>
    ''' <param name="strComm">zip のコマンドライン</param>
    ''' <param name="rPutStr">zip の出力</param>
    ''' <returns></returns>
    Public Function pZip32J(ByVal whdc As IntPtr,
                     ByVal strComm As String,
                     Optional ByRef rPutStr As String = "") As eRetCode

        'とりあえず失敗で初期化
        pZip32J = eRetCode.failed
        '局所宣言
        Dim intMyBufLen As Integer = Len(rPutStr)

        If intMyBufLen = 0 Then
            intMyBufLen = 2048
        End If
        rPutStr = Space(intMyBufLen)

        If Trim(strComm) = "" Then
            '実行文がからの場合
        Else
            Try
                '正常終了時0を返すため、0で戻っているか確認
                If Zip(whdc, strComm, rPutStr, intMyBufLen) = 0 Then
                    If InStr(rPutStr, vbNullChar) Then
                        'NULL文字以降をカットする
                        rPutStr = Trim(Mid(rPutStr, 1, InStr(rPutStr, vbNullChar) - 1))
                    End If
                    pZip32J = eRetCode.ok
                End If
            Catch ex As Exception

            End Try
        End If

    End Function

End Module
