' Exports error records from gudtURTZ to a CSV file, and imports a CSV file into gudtURTZ. On
' export, the dialog settings are placed on gobjCommDB and pfcCSV_Write_Main runs. If its status
' is 0, the title line, then the column-heading line, then one line per error record are written;
' any failure ends the chain. On import, FncFile_Check runs first, then every row's dates are
' checked against the sales lock range until the first failure. The file is then rewritten in
' place with price and tax columns taken from the product master, and FncCSV読込処理_GO parses the
' rows into globals and counters. Both directions report through the CntFP message area and
' progress bar, using mode 5 for messages and mode 6 for progress.
Imports System.IO

Partial Public Class mFrmH0591MHA
    Inherits System.Windows.Forms.Form

#Region "入力処理"

    Private Sub subＣＳＶ書出処理()
        Dim intStatus As Integer
        '
        '''---変数設定
        With gobjCommDB
            ' FncGET_MSG loads the text into mstrMsg_1 only when it returns True; otherwise
            ' mcntFPstrMsg keeps whatever it held before.
            If .FncGET_MSG(26, 26) = True Then
                CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With
        '
        '''---CntFP 制御
        CntFP.cntsubFP_Disp(5)
        '
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"
        ' When gintIniCSV_WRITE_Last is 1, the dialog opens at the folder saved by the last
        ' successful export; any other value uses the configured folder.
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If
        ' Full-width and half-width spaces are stripped from gHeaderTitle, so a title "売上 一覧"
        ' gives the file name "売上一覧_" followed by gstrPGMID and ".csv".
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"
        gobjCommDB.pfcCSV_Write_Main()
        ' The result of pfcCSV_Write_Main comes back only through mintCSV_Write_Status. 0
        ' continues the export, 1 and 2 have their own messages, and any other value is treated as
        ' a write failure.
        intStatus = gobjCommDB.mintCSV_Write_Status
        If intStatus = 0 Then			  	'ZZOK----選択
            ' Data rows are written only after both the title and heading lines succeed.
            If fncCSV_Write_Head() = True Then
                '見出し設定
                If fncCSV_Write_Item() = True Then
                    '項目設定
                    With gobjCommDB
                        If .FncGET_MSG(27, 27) = True Then
                            CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If
                    End With
                    '
                    ''---CntFP 制御
                    CntFP.cntsubFP_Disp(5)
                    '
                    gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                End If
            End If
        ElseIf intStatus = 1 Then
            '---メッセージ「印刷処理を終了します。」
            With gobjCommDB
                If .FncGET_MSG(21, 21) = True Then
                    CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                CntFP.cntsubFP_Disp(5)
                '
            End With
        '
        ElseIf intStatus = 2 Then
            '---メッセージ「フォルダー名が見つかりませんでした。」
            With gobjCommDB
                If .FncGET_MSG(23, 23) = True Then
                    CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                CntFP.cntsubFP_Disp(5)
                '
            End With
        Else '---メッセージ「ファイル書出処理に失敗しました。」
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                CntFP.cntsubFP_Disp(5)
                '
            End With
        '
        End If
    End Sub
    '
    '
    '''********************************************************************************
    '''''' <summary>
    '''''' fncCSV_Write_Head()
    '''''' </summary>
    '''''' <returns>ファンクション値</returns>
    '''''' <remarks>ターゲットファイルにタイトル行を書き込む</remarks>
    '''********************************************************************************
    Private Function fncCSV_Write_Head() As Boolean
        '
        Dim strHead As String
        '
        '---タイトル設定
        strHead = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbCrLf
        ' Only this title string carries its own vbCrLf and is passed False as the second
        ' argument; the heading and data lines pass True.
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strHead) = True Then
            ' The heading line is attempted only after the title line succeeds, and either failure
            ' returns False so the caller skips the data rows.
            If fncCSV_Write_Title() = True Then '項目タイトル書き込みのへ
                fncCSV_Write_Head = True
            Else
                fncCSV_Write_Head = False
            End If
        Else
            ' Write failures in these helpers are shown in a MsgBox, not in the CntFP message area
            ' as in the caller.
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
                fncCSV_Write_Head = False
            End With
        End If
    End Function
    '
    '
    '''********************************************************************************
    '''''' <summary>
    '''''' fncCSV_Write_Title()
    '''''' </summary>
    '''''' <returns>ファンクション値</returns>
    '''''' <remarks>ターゲットファイルに項目行を書き込む</remarks>
    '''********************************************************************************
    Private Function fncCSV_Write_Title() As Boolean
        '
        Dim strTitle As String = ""
        '
        With gudt帳票ヘッダー項目Data(0)
            ' The nine heading names each get a trailing comma. This matches the nine
            ' comma-terminated fields of every data row written by fncCSV_Write_Item.
            strTitle = strTitle & .mstrHeaderNm1 & ","
            strTitle = strTitle & .mstrHeaderNm2 & ","
            strTitle = strTitle & .mstrHeaderNm3 & ","
            strTitle = strTitle & .mstrHeaderNm4 & ","
            strTitle = strTitle & .mstrHeaderNm5 & ","
            strTitle = strTitle & .mstrHeaderNm6 & ","
            strTitle = strTitle & .mstrHeaderNm7 & ","
            strTitle = strTitle & .mstrHeaderNm8 & ","
            strTitle = strTitle & .mstrHeaderNm9 & ","
        End With
        '
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strTitle) = True Then
            fncCSV_Write_Title = True
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
                fncCSV_Write_Title = False
            End With
        End If
    End Function
    '
    '
    '''********************************************************************************
    '''''' <summary>
    '''''' fncCSV_Write_Item()
    '''''' </summary>
    '''''' <returns>ファンクション値</returns>
    '''''' <remarks>ターゲットファイルに項目データを書き込む</remarks>
    '''********************************************************************************
    Private Function fncCSV_Write_Item() As Boolean
        '
        Dim strItem As String
        ' The result starts as True and becomes False only when a row write fails. If no record
        ' has an error, it stays True and the file holds only the title and heading lines.
        Dim idx As Integer = 0
        '
        fncCSV_Write_Item = True
        ''''CntFPのプログレスバー設定項目数の設定
        CntFP.mcntFPintPbar(0) = gudtURTZ.Length - 1
        CntFP.mcntFPintPbar(1) = 0

        '''---CntFP 制御
        CntFP.cntsubFP_Disp(6)
        For idx = 1 To gudtURTZ.Length - 1
            '
            strItem = ""
            With gudtURTZ(idx)
                ' Records with mintERR = 0 jump straight to Next, which also skips the progress
                ' update for them.
                If .mintERR = 0 Then
                    GoTo SkipWrite
                End If
                ' The record number is the array index, so skipped records leave gaps; errors only
                ' in records 2 and 5 are written as 2 and 5.
                strItem = strItem & Format(idx, "#0") & ","   'ＣＳＶレコード№
                strItem = strItem & Format(.mintSDATE, "#0") & ","
                strItem = strItem & Format(.mintTENPO, "#0") & ","
                strItem = strItem & Format(.mintREGNO, "#0") & ","
                strItem = strItem & Format(.mintDENP, "#0") & ","
                strItem = strItem & Format(.mintGYO, "#0") & ","
                strItem = strItem & Format(.mlngJAN, "#0") & ","
                ' mintERR 9 is labelled 未処理エラー, and any other nonzero value is labelled 処理エラー.
                If .mintERR = 9 Then
                    strItem = strItem & "未処理エラー" & ","
                Else
                    strItem = strItem & "処理エラー" & ","
                End If

                strItem = strItem & .mstrErr & ","
                ' The first failed row ends the export with False before the progress bar is
                ' finalised.
                If FncCSV_Write(strItem) = False Then
                    Return False
                End If
            End With
            '
            ''''プログレスバーの更新
            CntFP.mcntFPintPbar(1) = idx
            '''---CntFP 制御
            CntFP.cntsubFP_Disp(6)
SkipWrite:
        Next idx
        '
        CntFP.mcntFPintPbar(1) = idx - 1
        '
        CntFP.cntsubFP_Disp(6)
        '''---CntFP 再表示
        CntFP.Refresh()
        '
    End Function
    '********************************************************************************
    ''' <summary>
    ''' FncCSV_Write(strwrt)
    ''' </summary>
    ''' <param name="strData">出力データ</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    '********************************************************************************
    Private Function FncCSV_Write(ByVal strData As String) As Boolean
        '-------------------------------------------------------------------------------
        '   処理概要：データ行の書込み(CSV使用の場合の関数)
        '   制　　約：strData<>""
        '   返 り 値：True（正常終了）
        '   巻　　戻：なし
        '   備　　考：
        '-------------------------------------------------------------------------------
        '
        FncCSV_Write = True
        '
        '   ***** データ行書込み *****
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) = True Then
        Else
            ' Returns True unless pfcCSV_Write_Item fails, in which case message 20 is shown and
            ' False is returned.
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
                FncCSV_Write = False
            End With
            Exit Function
        End If
        '
    End Function
    '
    Private Function FncCSV読込処理() As Boolean
        Dim blnRead As Boolean
        FncCSV読込処理 = True
        CntFP.mcntFPstrMsg = "ＣＳＶファイル読込処理中です。"
        CntFP.cntsubFP_Disp(5)
        '''---CntFP 再表示
        CntFP.Refresh()
        gobjCommDB.psbログ出力("読込処理開始しました。")
        ' With rbnERROff checked, gintERRType becomes 9; otherwise it becomes 1.
        If rbnERROff.Checked = True Then
            gintERRType = 9
        Else
            gintERRType = 1
        End If

        '読込対象ファイル存在チェック
        If FncFile_Check() = True Then
            ' Fs_READ is closed before the lock check and the rewrite, which open gstrReadFile by
            ' path through their own streams.
            Fs_READ.Close()
            '売上ロック日チェック処理
            If Fnc入力禁止日チェック処理() = False Then
                'NGメッセージ表示      
                Dim msgDate As String = gintLockDate
                ' gintLockDate is the last locked day in yyyyMMdd form, so the message starts from
                ' the day after it. With no lock set (0) the message shows no start day.
                Dim dateAddMsg As String = ""
                If msgDate.Length >= 8 Then
                    ' A yyyyMMdd value is rearranged to yyyy/MM/dd so CDate can parse it; the day
                    ' after it is then turned into text by the implicit Date-to-String conversion.
                    Dim msgDate0 As String = msgDate.Substring(0, 4) & "/" & msgDate.Substring(4, 2) & "/" & msgDate.Substring(6, 2)
                    Dim dtLockDate As Date = CDate(msgDate0)
                    dateAddMsg = dtLockDate.AddDays(1)
                End If
                ' The end date is built by number formatting alone, so an end value in yyyyMMdd
                ' form prints as yyyy/MM/dd.
                Dim msg As String = "売上ロック日 " & dateAddMsg & " ～ " & Format(gintLockDateEnd, "0000/00/00") & " 以外のデータが含まれています。取り込みできません。"
                MessageBox.Show(msg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                gobjCommDB.psbログ出力("売上ロック日 " & dateAddMsg & " ～ " & Format(gintLockDateEnd, "0000/00/00") & " 以外のデータが含まれています。")
                FncCSV読込処理 = False
                Exit Function
            End If
            '■■■■■■■■■■■■■■■
            'データ不足分追加処理
            'グローバル単価、合計金額、単価消費税、消費税対象額、消費税を追加し上書き
            Subデータ不足分追加処理()
            '■■■■■■■■■■■■■■■

            '文字読込み
            blnRead = FncCSV読込処理_GO()
            ' The function's result is the parse result, but the counts are shown and logged
            ' whether or not the parse succeeded.
            FncCSV読込処理 = blnRead
            lblOK_Co.Text = Format(gintOK_Co, "#0")
            lblOKNG_Co.Text = Format(gintOKNG_Co, "#0")
            lblNG_CO.Text = Format(gintNG_Co, "#0")
            gobjCommDB.psbログ出力("読込処理正常件数 ," & Format(gintOK_Co, "#0") & "件")
            gobjCommDB.psbログ出力("読込処理未処理エラー件数 ," & Format(gintNG_Co, "#0") & "件")
            gblnRead_File_Lock = True
        Else
            ' On this path, each stream whose lock flag is set is closed and its flag cleared, and
            ' the function returns False.
            If gblnRead_File_Lock = True Then
                Fs_READ.Close()
                gblnRead_File_Lock = False
            End If
            If gblnOK_File_Lock = True Then
                Fs_OK.Close()
                gblnOK_File_Lock = False
            End If
            If gblnNG_File_Lock = True Then
                Fs_NG.Close()
                gblnNG_File_Lock = False
            End If
            FncCSV読込処理 = False
        End If
        ' The status message is cleared on both paths; the early lock-date exit skips this.
        CntFP.mcntFPstrMsg = ""
        CntFP.cntsubFP_Disp(5)
        '''---CntFP 再表示
        CntFP.Refresh()
    End Function
    ''' <summary>
    ''' Excel転記処理
    ''' </summary>
    Private Sub Subデータ不足分追加処理()
        Dim blnCsvData As Boolean = True
        Dim intFILE_CNT As Integer '読込行数
        ' The temporary file sits beside the source, so "D:\in\a.csv" gives "D:\in\a_temp.csv".
        Dim strTempFile As String = Path.Combine(Path.GetDirectoryName(gstrReadFile), _
                                                  Path.GetFileNameWithoutExtension(gstrReadFile) & "_temp.csv")
        intFILE_CNT = 0
        Dim strReadLine As String
        Dim lngCod As Long
        Dim lngLastCod As Long = 0
        Dim blnPrice As Boolean = False 'キー商品があるとTrue

        Using objREAD As New System.IO.StreamReader(gstrReadFile, System.Text.Encoding.Default), objWrt As StreamWriter = New StreamWriter(strTempFile, False, System.Text.Encoding.Default)
            Do Until objREAD.Peek = -1
                strReadLine = objREAD.ReadLine
                Dim strReadItem() As String = Split(strReadLine, ",")   'CSV読込行を論理項目に分解
                intFILE_CNT = intFILE_CNT + 1
                If intFILE_CNT = 1 Then
                    ' Only a file whose first line has "Excel売上" as its second field is rewritten.
                    ' For any other file, the empty temporary file is deleted and the source is
                    ' left untouched.
                    If strReadItem.Length < 2 OrElse strReadItem(1) <> "Excel売上" Then
                        blnCsvData = False
                        objREAD.Close()
                        objWrt.Close() : File.Delete(strTempFile)
                        Exit Sub
                    End If
                ElseIf intFILE_CNT > 2 Then
                    lngCod = CLng(strReadItem(6))
                    ' The master lookup runs only when the code changes, so consecutive rows with
                    ' the same code reuse the previous result and blnPrice. Because lngLastCod
                    ' starts at 0, a first code of 0 never triggers a lookup and keeps blnPrice
                    ' False.
                    If lngCod <> lngLastCod Then
                        lngLastCod = lngCod
                        With gobjSyohn
                            .sub商品_Clear_All()
                            .mudtSYOHN(0).mintKAISYA = gintIni会社
                            .mudtSYOHN(0).mintTENPO = gintIni店舗
                            .mudtSYOHN(0).mlngCD = strReadItem(6)
                            If .fnc商品_get() = False Then
                                blnPrice = False
                            Else
                                blnPrice = True
                            End If
                        End With
                    End If
                    ' When the product is found, fields 20 to 28 are overwritten; this needs at
                    ' least 29 fields, and shorter rows raise an IndexOutOfRangeException. Fields
                    ' 22, 24, 27 and 28 are per-unit values times the quantity, so mdecBUDUMI_PKIN
                    ' 100 with quantity 3 gives 300 in field 22.
                    If blnPrice Then
                        With gobjSyohn
                            strReadItem(20) = .mudtSYOHN(0).mdecBUDUMI_P
                            strReadItem(21) = .mudtSYOHN(0).mdecBUDUMI_PKIN
                            strReadItem(22) = .mudtSYOHN(0).mdecBUDUMI_PKIN * CInt(strReadItem(7))
                            strReadItem(23) = .mudtSYOHN(0).mdecBUDUMI_KIN
                            strReadItem(24) = .mudtSYOHN(0).mdecBUDUMI_KIN * CInt(strReadItem(7))
                            strReadItem(25) = .mudtSYOHN(0).mdecSDKIN
                            strReadItem(26) = .mudtSYOHN(0).mdecSDKINS
                            strReadItem(27) = .mudtSYOHN(0).mdecSDKIN * CInt(strReadItem(7))
                            strReadItem(28) = .mudtSYOHN(0).mdecSDKINS * CInt(strReadItem(7))
                        End With
                    End If
                End If
                ' Every line, changed or not, is re-joined with commas, so unchanged lines are
                ' written back exactly as read.
                objWrt.WriteLine(Join(strReadItem, ","))
            Loop
            objREAD.Close()
            objWrt.Close()
            ' Both streams are closed before the copy so the temporary file is complete and the
            ' source is released. The copy then overwrites the source and the temporary file is
            ' removed.
            File.Copy(strTempFile, gstrReadFile, True)
            File.Delete(strTempFile)
        End Using
    End Sub
    '********************************************************************************
    ''' <summary>
    ''' 入力処理
    ''' </summary>
    ''' <remarks></remarks>
    '********************************************************************************
    Private Function Fnc入力禁止日チェック処理() As Boolean
        Fnc入力禁止日チェック処理 = True

        Dim objREAD As New StreamReader(gstrReadFile, System.Text.Encoding.Default)
        Dim intFILE_CNT As Integer '読込行数
        intFILE_CNT = 0

        Do Until objREAD.Peek = -1
            Dim strReadLine As String
            strReadLine = objREAD.ReadLine
            intFILE_CNT = intFILE_CNT + 1

            If intFILE_CNT = 1 Then

                If gint1LineFlag + gint2LineFlag = 0 Then
                    If FncDate_check(strReadLine) = False Then
                        Fnc入力禁止日チェック処理 = False
                    End If
                End If

            ElseIf intFILE_CNT = 2 Then
                If gint1LineFlag + gint2LineFlag <= 1 Then
                    If FncDate_check(strReadLine) = False Then
                        Fnc入力禁止日チェック処理 = False
                    End If
                End If

            ElseIf intFILE_CNT > 2 Then
                If FncDate_check(strReadLine) = False Then
                    Fnc入力禁止日チェック処理 = False
                End If
            End If
            '
            If Fnc入力禁止日チェック処理 = False Then
                ' Reading stops at the first row that fails, and that False is the result.
                Exit Do
            End If

        Loop
        objREAD.Close()
    End Function
    '********************************************************************************
    ''' <summary>
    ''' 入力処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    '********************************************************************************
    Private Function FncDate_check(ByVal strData As String) As Boolean
        FncDate_check = True
        Try
            Dim strItemData() As String = Split(strData, ",")   'CSV読込行を論理項目に分解
            '        
            Dim intSAL_DATE As Integer = Val(strItemData(Math.Max(gudt項目Data(2).intColam - 1, 0)))  'SAL_DATEの取得
            ' Val of a blank or non-numeric field gives 0.
            Dim intDEN_DATE As Integer = Val(strItemData(Math.Max(gudt項目Data(9).intColam - 1, 0)))  'DEN_DATEの取得

            '    ※SAL_DATEがロック日付より右にないか。かつSAL_DATEがロック開始日とロック終了日の間にないか。
            '    ※DEN_DATEがロック日付より右にないか。かつDEN_DATEがロック開始日とロック終了日の間にないか。
            If gudt項目Data(2).intColam <> 0 And strItemData.Length >= gudt項目Data(2).intColam Then
                ' The check applies only while the lock is not disabled for this date and
                ' gintLockDate is positive. With lock date L and end date E, a date passes only
                ' when L < date ≤ E, so a blank date (0) always fails.
                If gblnEnableLockDate_SDate = False And 0 < gintLockDate And _
                    (intSAL_DATE <= gintLockDate Or intSAL_DATE > gintLockDateEnd) Then
                    FncDate_check = False '売上ロック日エラー
                End If
            End If
            If gudt項目Data(9).intColam <> 0 And strItemData.Length >= gudt項目Data(9).intColam Then
                ' The DEN_DATE column follows the same rule under its own enable flag, and either
                ' column alone can fail the row.
                If gblnEnableLockDate_DDate = False And 0 < gintLockDate And _
                    (intDEN_DATE <= gintLockDate Or intDEN_DATE > gintLockDateEnd) Then
                    FncDate_check = False '売上ロック日エラー
                End If
            End If

        Catch ex As Exception
            FncDate_check = False '売上ロック日エラー
        End Try
    End Function
    '
    Private Function FncCSV読込処理_GO() As Boolean
        FncCSV読込処理_GO = True
        '
        Dim objREAD As New StreamReader(gstrReadFile, System.Text.Encoding.Default)
        Dim intRead As Integer
        Dim intDataCo As Integer = 0
        intRead = 0
        gintOK_Co = 0
        gintOKNG_Co = 0
        gintNG_Co = 0
        intDataCo = 0
        '
        ReDim gudtURTZ(0)
        ReDim gudtURTZ(gintRead_Max)
        '
        ''''CntFPのプログレスバー設定項目数の設定
        CntFP.mcntFPintPbar(0) = Trim(lblRead_Co.Text)
        CntFP.mcntFPintPbar(1) = 0
        '
        '''---CntFP 制御
        CntFP.cntsubFP_Disp(6)
        '''---CntFP 再表示
        CntFP.Refresh()
        '
        Do Until objREAD.Peek = -1
            Dim strReadLine As String
            strReadLine = objREAD.ReadLine
            Dim strReadItem() As String = Split(strReadLine, ",")   'CSV読込行を論理項目に分解
            intRead = intRead + 1
            If intRead = 1 Then
                If gint1LineFlag > 0 And intRead = 1 And gstr種別 <> "" Then
                    If Trim(strReadItem(0)) = Trim(gstr種別) Then

                    Else
                        MsgBox("ファイルの種別が違います。")
                        FncCSV読込処理_GO = False
                        Exit Do
                    End If

                End If
                If gint1LineFlag > 0 Or gint2LineFlag > 0 Then

                Else
                    ' intDataCo counts only data lines, so it is the 1-based record number passed
                    ' on. The result of FncCSV_Data_処理 is ignored, so a failing row neither stops
                    ' the loop nor changes the return value.
                    intDataCo = intDataCo + 1
                    '文字データからグローバル変数へ転送
                    If FncCSV_Data_処理(strReadLine, intDataCo) = False Then
                    End If
                End If

            End If
            If intRead = 2 Then
                If gint1LineFlag > 0 And gint2LineFlag > 0 Then

                Else
                    intDataCo = intDataCo + 1
                    '文字データからグローバル変数へ転送
                    If FncCSV_Data_処理(strReadLine, intDataCo) = False Then
                    End If
                End If

            End If
            '
            If intRead > 2 Then
                intDataCo = intDataCo + 1
                '文字データからグローバル変数へ転送
                If FncCSV_Data_処理(strReadLine, intDataCo) = False Then
                End If
            End If
            '
            If intDataCo Mod 100 = 0 Then
                lblOK_Co.Text = Format(gintOK_Co, "#,##0")
                lblOKNG_Co.Text = Format(gintOKNG_Co, "#,##0")
                lblNG_CO.Text = Format(gintNG_Co, "#,##0")
                lblOK_Co.Refresh()
                lblOKNG_Co.Refresh()
                lblNG_CO.Refresh()
            End If
            ''''プログレスバーの更新
            CntFP.mcntFPintPbar(1) = intDataCo
            '''---CntFP 制御
            CntFP.cntsubFP_Disp(6)
        Loop
        '
        CntFP.mcntFPstrMsg = "ＣＳＶファイル読込後処理中です。"
        CntFP.cntsubFP_Disp(5)
        '''---CntFP 再表示
        CntFP.Refresh()
        ''PARA_NO ＆ RDR_KBN視ーケンス設定設定
        '処理またぎ対応
        SubITEM_SEQ_Set()
        objREAD.Close()
        lblOK_Co.Text = Format(gintOK_Co, "#,##0")
        lblOKNG_Co.Text = Format(gintOKNG_Co, "#,##0")
        lblNG_CO.Text = Format(gintNG_Co, "#,##0")
        lblOK_Co.Refresh()
        lblOKNG_Co.Refresh()
        lblNG_CO.Refresh()
    End Function
#End Region

End Class
