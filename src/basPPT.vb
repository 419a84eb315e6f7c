' Drives PowerPoint through COM interop to check a presentation path and to export a presentation
' to PDF. pPPTConvPDF derives the source file from the target PDF path, preferring a .ppt over a
' .pptx. It deletes any existing PDF, then opens, saves as PDF, closes and quits PowerPoint in
' that order. A step label is recorded along the way so that an error message names the stage
' reached. Outcomes are returned as eRetCode, with optional message text.
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint

Module basPPT

    ''' <summary>
    ''' powerpoint アプリケーションをオープンする
    ''' </summary>
    ''' <param name="strFileFull">開くファイル（フルパス）</param>
    ''' <param name="bolReadOnly">読込モードか？</param>
    ''' <param name="bolMsg">エラー時にメッセージ出すか？初期：False</param>
    ''' <returns></returns>
    Public Function pOpenPowerPint(ByRef objPPt As Application,
                        ByVal strFileFull As String,
                        Optional ByVal bolReadOnly As Boolean = False,
                        Optional bolMsg As Boolean = False) As eRetCode

        '局所宣言
        Dim strMsg As String
        Dim rtnCd As eRetCode = eRetCode.failed


        ' Returns failed at once when pChk_File does not find the file; the message box appears
        ' only when bolMsg is True.
        rtnCd = pChk_File(strFileFull)
        If rtnCd = eRetCode.failed Then

            If bolMsg = True Then
                strMsg = "pOpenPowerPintでエラーがありました."
                strMsg &= vbCrLf & " 指定のファイルが存在しない."
                'エラーメッセージを表示する
                MsgBox(strMsg, MsgBoxStyle.Critical, "確認")
            Else
            End If

            pOpenPowerPint = eRetCode.failed
            Exit Function
        Else
        End If

        Try

            pOpenPowerPint = eRetCode.ok

        Catch ex As Exception
            If bolMsg = True Then
                strMsg = "pOpenPowerPintでエラーがありました."
                strMsg &= vbCrLf & " " & ex.Message
                strMsg &= vbCrLf & "のエラーがありました."
                'エラーメッセージを表示する
                MsgBox(strMsg, MsgBoxStyle.Critical, "確認")
            Else
            End If

            pOpenPowerPint = eRetCode.failed

        End Try

    End Function

    ''' <summary>
    ''' PDfにファイルを出力する関数
    ''' </summary>
    ''' <param name="strFilePDF">出力先のファイル</param>
    ''' <param name="bolPutErrMsg">エラーメッセージを出力するか(True:出す)</param>
    ''' <param name="rMsgErr">出力されたエラーを返す場合</param>
    ''' <returns></returns>
    Public Function pPPTConvPDF(ByVal strFilePDF As String,
                        ByVal bolPutErrMsg As Boolean,
                        Optional ByRef rMsgErr As String = "") As eRetCode

        '局所定義
        Dim rtn As eRetCode = eRetCode.failed
        ' The Application is created at declaration, before the source lookup, so PowerPoint
        ' starts even when no .ppt or .pptx exists.
        Dim objApp As New Application
        Dim objPre As Presentation = Nothing                'Presentationオブジェクト作成
        Dim strFileWk As String = pGetFileName2NoExtend(strFilePDF) & ".pptx"
        Dim strFileWkPPT As String = pGetFileName2NoExtend(strFilePDF) & ".ppt"
        Dim strFilePPT As String = ""
        Dim strFileName As String = pGetFilePathName2FileNameNet(strFilePDF)

        Dim strMsgErr As String = ""
        Dim strStep As String = ""

        '元ファイルのチェック
        pRetVal = pChk_File(strFileWkPPT)
        ' The .ppt candidate is tested first, so when files with both extensions share the base
        ' name, the .ppt one is converted.
        If pRetVal = eRetCode.ok Then
            '対称ファイル（ppt）があった場合
            strFilePPT = strFileWkPPT
        Else
            '.pptx要
            pRetVal = pChk_File(strFileWk)
            If pRetVal = eRetCode.ok Then
                '対称ファイル（pptx）があった場合
                strFilePPT = strFileWk
            End If
        End If


        ' With no source found, the conversion block is skipped and the function returns failed
        ' with no message box and no rMsgErr text.
        If strFilePPT = "" Then
        Else

            '開くファイルが存在している場合削除する

            pRetVal = pChk_File(strFilePDF)
            If pRetVal = eRetCode.ok Then
                ' Any existing PDF at the target path is deleted before conversion.
                pFileDelete(strFilePDF, "")
            End If

            Try

                strStep = "01.Open PPT"
                ' アプリケーションを表示する
                objApp.Visible = MsoTriState.msoTrue
                '画面の毛状態を決める
                objApp.WindowState = PpWindowState.ppWindowMinimized

                ' 元のプレゼンテーションを開く
                objPre =
                    objApp.Presentations.Open(strFilePPT, MsoTriState.msoFalse, MsoTriState.msoFalse, MsoTriState.msoTrue)

                ' PDFファイルに名前をつけて保存する
                strStep = "02.Save PDF"
                objPre.SaveAs(strFilePDF,
                                 PpSaveAsFileType.ppSaveAsPDF, MsoTriState.msoTriStateMixed)
                ' Marking the presentation as saved keeps Close from prompting about unsaved
                ' changes.
                objPre.Saved = MsoTriState.msoTrue      '保存ダイアログのキャンセル

                ' プレゼンテーションを閉じる
                strStep = "03.Close PPT"
                objPre.Close()

                '画面の毛状態を決める
                objApp.WindowState = PpWindowState.ppWindowMinimized
                pSleepDoEvents(500)

                ' PowerPointを閉じる
                strStep = "04.Quit PPT"
                objApp.Quit()

                strStep = "99.Final Release"
                'リソースの解放
                Marshal.ReleaseComObject(objPre)
                Marshal.ReleaseComObject(objApp)
                objApp = Nothing

                rtn = eRetCode.ok

            Catch ex As Exception
                strMsgErr = "pOpenPowerPintでエラーがありました."
                strMsgErr &= vbCrLf & " " & ex.Message
                strMsgErr &= vbCrLf & " Step   : " & strStep
                strMsgErr &= vbCrLf & " FileNm : " & strFileName
                strMsgErr &= vbCrLf & "のエラーがありました."
                ' rMsgErr receives the text, with step label and file name, only when an exception
                ' occurs; on success it is left as passed.
                rMsgErr = strMsgErr

                If Not bolPutErrMsg Then
                Else
                    MsgBox(strMsgErr, MsgBoxStyle.Critical, "確認")
                End If

            Finally
                strStep = "99.Final GC.Collect"
                ' The Finally block runs after success or failure, forcing a garbage collection
                ' followed by a short pause.
                GC.Collect()
                pSleepDoEvents(100)
            End Try

        End If


        '念のためにプロセスを探して終了
        Try
            ' Runs whether or not a conversion happened. Each process returned for that name is
            ' killed, and any exception is ignored, so this loop never changes the returned code.
            For Each p As System.Diagnostics.Process In
                System.Diagnostics.Process.GetProcessesByName(
                                         "POWERPNT.EXE")
                'Kill()メソッドを呼ぶ
                p.Kill()
                Debug.Print(p.ProcessName & ":" & p.Id.ToString & "を終了します")
            Next
        Catch ex As Exception
        End Try

        ' ok only when every step through ReleaseComObject completed without an exception.
        Return rtn

    End Function


End Module
