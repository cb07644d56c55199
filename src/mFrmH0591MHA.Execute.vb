' Turns the rows already parsed into gudtURTZ into header (M) and detail (T) entries in
' gobjURTZ配列, inserts them into the database in one transaction, then writes every read line to
' the OK or NG CSV and deletes the read file. Fnc実行処理 fixes the store list and calls Fnc実行処理_Main.
' That method clears the arrays, counts the slots needed (SubURTZ_配列_Max_Get), ReDims to those
' counts and fills them (SubURTZ_配列_Data_set). It then inserts M then T, optionally inserts
' history, commits and runs Fnc実行後処理. The counting pass must match the filling pass, because the
' arrays are sized from it.
Imports System.IO
Partial Public Class mFrmH0591MHA
    Inherits System.Windows.Forms.Form

    '*************************************************************************************
    '機能      : URTZT_配列set
    '
    '引数      :  なし 
    '
    '機能説明  : URTZT()に設定する
    '
    '*************************************************************************************
    Private Sub SubURTZT_配列_Set1()

        'URTZT作成
        gintUrtzT_Co = gintUrtzT_Co + 1
        ' Opens a new detail slot. The counter starts at -1, so the first call fills index 0. The
        ' date and time fields take Format(Now) strings such as yyyyMMdd and HHmmss, which VB
        ' converts on assignment.
        With gobjURTZ配列
            .TmintSETDATE(gintUrtzT_Co) = Format(Now, "yyyyMMdd")  '登録／更新年月日
            .TmintHENDATE(gintUrtzT_Co) = 0                        '変換日付
            .TmintDELDATE(gintUrtzT_Co) = 0                        '削除年月日
            .TmintKOSDATE(gintUrtzT_Co) = Format(Now, "yyyyMMdd")  '更新年月日
            .TmintKOSTIME(gintUrtzT_Co) = Format(Now, "HHmmss")    '更新時刻
            .TmintTNMTNO(gintUrtzT_Co) = gintIni端末               '端末№
            .TmstrPGMID(gintUrtzT_Co) = gstrPGMID                  'ＰＧ－ＩＤ
            .TmintPRSEQ(gintUrtzT_Co) = gobjCommDB.mintUritzSEQ_888 '更新ＳＥＱ
            .TmintPRMODE(gintUrtzT_Co) = 1                         '更新モード
        End With

    End Sub

    ''' <summary>
    ''' Writes into the slot at the current gintUrtzT_Co without advancing it, so SubURTZT_配列_Set1
    ''' must run first for the same entry. intLine picks the source row and intGyo is stored as the
    ''' line number.
    ''' </summary>
    Private Sub SubURTZT_配列_Set2(ByVal intLine As Integer, ByVal intGyo As Integer)

        With gudtURTZ(intLine)
            gobjURTZ配列.TmintKAISYA(gintUrtzT_Co) = gintIni会社                   '会社
            gobjURTZ配列.TmintSDATE(gintUrtzT_Co) = .mintSDATE  '処理日付
            gobjURTZ配列.TmintTENPO(gintUrtzT_Co) = .mintTENPO   '店舗
            gobjURTZ配列.TmintREGNO(gintUrtzT_Co) = .mintREGNO   'ﾚｼﾞ№
            gobjURTZ配列.TmintKUBN(gintUrtzT_Co) = .mintKUBN     '区分
            gobjURTZ配列.TmlngKYAKU(gintUrtzT_Co) = .mlngKYAKU   '客数
            gobjURTZ配列.TmlngCCD(gintUrtzT_Co) = .mlngCCD       'CCD
            gobjURTZ配列.TmintDDATE(gintUrtzT_Co) = .mintDDATE   '伝票日付
            gobjURTZ配列.TmintDENP(gintUrtzT_Co) = .mintDENP     '伝票NO

            gobjURTZ配列.TmintGYO(gintUrtzT_Co) = intGyo         '行

            ' Item 13's flag picks the person code: 1 takes it from the row, anything else takes
            ' it from CntHP.mcntHP_NAME(8).
            If gudt項目Data(13).intFlag = 1 Then
                '単票担当者コード
                gobjURTZ配列.TmlngTANTO(gintUrtzT_Co) = .mlngTANTO   '担当者
            Else
                gobjURTZ配列.TmlngTANTO(gintUrtzT_Co) = CntHP.mcntHP_NAME(8)   '担当者
            End If

            gobjURTZ配列.TmintKYKSO(gintUrtzT_Co) = .mintKYKSO   '競争相手
            gobjURTZ配列.TmintUTIME(gintUrtzT_Co) = .mintUTIME   '受信時刻
            gobjURTZ配列.TmintDKUBN(gintUrtzT_Co) = 1            '売上区分

            ' gdecURKEIS is zeroed by FncWrite_Item_main right after subURTZT_Set, so it holds the
            ' accumulated total only while that call is running. Every other amount column is
            ' written as zero here.
            gobjURTZ配列.TmDecDATA1(gintUrtzT_Co) = gdecURKEIS         '売上額計
            gobjURTZ配列.TmDecDATA2(gintUrtzT_Co) = 0                  '値引
            gobjURTZ配列.TmDecDATA3(gintUrtzT_Co) = 0                  '後払い
            gobjURTZ配列.TmDecDATA4(gintUrtzT_Co) = 0                  'クレジット
            gobjURTZ配列.TmDecDATA7(gintUrtzT_Co) = 0       'コード部門計
            gobjURTZ配列.TmDecDATA8(gintUrtzT_Co) = 0                 '伝票枚数
            gobjURTZ配列.TmDecDATA9(gintUrtzT_Co) = 0                 '免税計
            gobjURTZ配列.TmDecDATA10(gintUrtzT_Co) = 0                  '一括値引計
            gobjURTZ配列.TmDecDATA11(gintUrtzT_Co) = 0                  '消費税集計単位計
            gobjURTZ配列.TmDecDATA12(gintUrtzT_Co) = 0               '非課税対象額
            gobjURTZ配列.TmDecDATA13(gintUrtzT_Co) = 0               '戻り伝票集計
            gobjURTZ配列.TmstrMEMO1(gintUrtzT_Co) = " "          'メモ１
            gobjURTZ配列.TmstrMEMO2(gintUrtzT_Co) = " "          'メモ２
            gobjURTZ配列.TmintSENDFLAG(gintUrtzT_Co) = 0         '送信済フラグ
        End With
    End Sub

    ''' <summary>
    ''' The read, OK and NG streams are closed first and their lock flags cleared, because
    ''' Fnc実行後処理_Go reopens the read file and the file cannot be deleted while held open.
    ''' </summary>
    Private Function Fnc実行後処理() As Boolean
        Dim blnRsp As Boolean = True

        Dim objfsFileDel_1 As System.IO.FileInfo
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

        '処理結果をOK.NGファイルに出力する
        If Fnc実行後処理_Go() = True Then
            '読込ファイルを削除する
            objfsFileDel_1 = New System.IO.FileInfo(gstrReadFile)
            ' The source file is deleted only after the OK/NG output returns True, so a failed
            ' output leaves the input in place for another run.
            objfsFileDel_1.Delete()
        Else
            blnRsp = False
        End If

        Fnc実行後処理 = blnRsp
    End Function

    ''' <summary>
    ''' Rereads the read file line by line and pairs each data line with gudtURTZ(intRow) by
    ''' position. Lines with mintERR 0 go to the OK file, and all other lines go to the NG file,
    ''' each prefixed with a status, the row number and either the processing stamp or the error
    ''' text.
    ''' </summary>
    Private Function Fnc実行後処理_Go() As Boolean
        Dim blnRsp As Boolean = True     'Fncの戻り値
        Dim stfile As System.IO.StreamReader   '読込ファイル
        Dim intRow As Integer = 0
        Dim strMsg As String

        stfile = New StreamReader(gstrReadFile, System.Text.Encoding.Default)

        CntFP.mcntFPstrMsg = "後処理中です。"
        CntFP.cntsubFP_Disp(5)

        CntFP.Refresh()


        CntFP.mcntFPintPbar(0) = Trim(lblRead_Co.Text)
        CntFP.mcntFPintPbar(1) = 0
        CntFP.cntsubFP_Disp(6)

        CntFP.Refresh()

        ' Skips the title and header lines by starting the row counter below zero. With both flags
        ' set, intRow starts at -2, so the third physical line becomes row 1. With one flag set,
        ' the second line becomes row 1.
        If gint1LineFlag > 0 And gint2LineFlag > 0 Then
            intRow = -2
        Else
            If gint1LineFlag > 0 Or gint2LineFlag > 0 Then
                intRow = -1
            End If
        End If

        Do Until stfile.Peek = -1

            strMsg = stfile.ReadLine()

            intRow = intRow + 1
            If intRow > 0 Then
                If gudtURTZ(intRow).mintERR = 0 Then
                    gobjCommDB.mstrCSV_Write_File_Name = gstrOKFile
                    ' Example OK line: for row 5, processed on date 20240101 at time 93015, the
                    ' prefix is "正常,5,20240101,00093015," followed by the original line. The time
                    ' is padded to eight digits.
                    strMsg = "正常," & Format(intRow, "#0") & "," & Format(gudtURTZ(intRow).mintSyoriDate, "00000000") & "," & Format(gudtURTZ(intRow).mintSyoriTime, "00000000") & "," & strMsg
                    gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strMsg)


                Else
                    gobjCommDB.mstrCSV_Write_File_Name = gstrNGFile
                    ' Error code 9 marks a row that was never sent to the database (the sizing and
                    ' filling passes take only mintERR below 9). Commas are stripped from the
                    ' error text so it stays one CSV column.
                    If gudtURTZ(intRow).mintERR = 9 Then
                        strMsg = "未処理エラー," & Format(intRow, "#0") & "," & Replace(gudtURTZ(intRow).mstrErr, ",", "") & "," & strMsg
                    Else
                        strMsg = "処理エラー," & Format(intRow, "#0") & "," & Replace(gudtURTZ(intRow).mstrErr, ",", "") & "," & strMsg
                    End If
                    gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strMsg)
                End If

                CntFP.mcntFPintPbar(1) = intRow
                CntFP.cntsubFP_Disp(6)
            End If

        Loop

        stfile.Close()

        CntFP.mcntFPstrMsg = ""
        CntFP.cntsubFP_Disp(5)

        CntFP.Refresh()


        Fnc実行後処理_Go = blnRsp

    End Function

    ''' <summary>
    ''' When item 3's flag is 1 the store list from the screen is used as is. Otherwise the stores
    ''' ticked in gFrm店舗選択 are copied into gintTenpo. If none are configured, a message is shown and
    ''' the function still returns True without processing.
    ''' </summary>
    Private Function Fnc実行処理() As Boolean
        Dim blnRsp As Boolean = True

        Dim intForCnt As Integer

        If gudt項目Data(3).intFlag = 1 Then
            ' 画面上の店舗繰り返しを採用する
            blnRsp = Fnc実行処理_Main()
        Else

            If gFrm店舗選択.mintTenpo_Max = 0 Then
                MsgBox("対象店舗が設定されていません。")
            Else
                With gFrm店舗選択
                    gintTenpo_max = 0
                    ' gintTenpo is filled from index 1 upward and grows by one element per
                    ' selected store, so index 0 is left unused and gintTenpo_max equals the
                    ' selected count.
                    For intForCnt = 0 To .mintTenpo_Max - 1
                        If .mudtTENPO_SET(intForCnt).blnTSEL = True Then
                            gintTenpo_max = gintTenpo_max + 1
                            ReDim Preserve gintTenpo(gintTenpo_max)
                            gintTenpo(gintTenpo_max) = .mudtTENPO_SET(intForCnt).intCd
                        End If
                    Next intForCnt

                    blnRsp = Fnc実行処理_Main()

                End With
            End If
        End If

        Fnc実行処理 = blnRsp

    End Function

    Private Function Fnc実行処理_Main() As Boolean
        Dim blnRsp As Boolean = True     'Fncの戻り値


        Dim intRead_Co As Integer
        ' The read count is parsed from the label text, so lblRead_Co must hold a number when this
        ' runs.
        intRead_Co = CInt(lblRead_Co.Text)

        gintWrite_Co = 0
        gintTouroku_Co = 0

        lblSyori_Co.Text = Format(gintWrite_Co, "#,##0")
        lblTouroku_Co.Text = Format(gintTouroku_Co, "#,##0")

        gobjCommDB.psbログ出力("実行処理開始しました。")

        CntFP.mcntFPstrMsg = "実行処理中です。"
        CntFP.cntsubFP_Disp(5)

        CntFP.Refresh()


        With gobjURTZ配列
            .SubUrtzM_配列_Clear()
            .SubUrtzT_配列_Clear()

            ' Both maxima are reset before SubURTZ_配列_Max_Get because that routine only adds to
            ' them.
            gintUrtzM_Max = 0
            gintUrtzT_Max = 0

            SubURTZ_配列_Max_Get()

            .SubUrtzM_配列_ReDim(gintUrtzM_Max)
            .SubUrtzT_配列_ReDim(gintUrtzT_Max)

            '配列(更新用)に追加する()
            gintUrtzM_Co = -1
            ' Both counters start at -1 so that each pre-increment in the set routines yields a
            ' 0-based index.
            gintUrtzT_Co = -1

            'URTZ配列へ追加
            SubURTZ_配列_Data_set()

            'トランザクション開始
            mtrnOracle = mcnnMate.BeginTransaction
            ' The insert object gets the same transaction, so the M, T and history inserts commit
            ' together or not at all.
            gobjURTZ配列.mtrnOracle = mtrnOracle

            ' gintMax tells each insert routine how many filled slots to write, so it must be
            ' switched between the M count and the T count before every call.
            .gintMax = gintUrtzM_Max
            If .FncURTZM_InSert配列 = True Then
                .gintMax = gintUrtzT_Max
                If .FncURTZT_InSert配列 = True Then

                Else
                    blnRsp = False
                End If
            Else
                blnRsp = False
            End If

            '処理履歴への登録()
            If blnRsp = True Then
                ' History tables are written only when gintIni履歴実行 is 1, and only after both main
                ' inserts succeeded.
                If gintIni履歴実行 = 1 Then
                    .gintMax = gintUrtzM_Max
                    If .FncURPRM_InSert配列 = True Then
                        .gintMax = gintUrtzT_Max
                        If .FncURPRT_InSert配列 = True Then

                        Else
                            blnRsp = False
                        End If
                    Else
                        blnRsp = False
                    End If
                End If
            End If

        End With

        lblSyori_Co.Text = Format(gintWrite_Co, "#,##0")
        lblTouroku_Co.Text = Format(gintTouroku_Co, "#,##0")

        CntFP.mcntFPstrMsg = ""
        CntFP.cntsubFP_Disp(5)

        CntFP.Refresh()


        ' Commit happens only when every insert succeeded. The OK/NG output and the file deletion
        ' follow only after a successful commit.
        If blnRsp = True Then
            'トランザクション終了（コミット）
            mtrnOracle.Commit()
        End If

        If blnRsp = True Then
            blnRsp = Fnc実行後処理()
        End If

        If blnRsp = True Then

            ' In auto-run mode no message box is shown and the form closes itself once the result
            ' is logged.
            If gblnAutoRun = False Then
                MsgBox("実行処理を終了しました。")
                Call gobjCommDB.psbログ出力("実行処理を終了しました。")
            Else
                Call gobjCommDB.psbログ出力("実行処理を終了しました。")
                Me.Close()
            End If

        Else
            If gblnAutoRun = False Then
                MsgBox("実行中にエラーが発生しました。")
                Call gobjCommDB.psbログ出力("実行中にエラーが発生しました。")
            Else
                Call gobjCommDB.psbログ出力("実行中にエラーが発生しました。")
                Me.Close()
            End If
        End If

        Fkey(12) = False
        Call subFkey_Function()

        Fnc実行処理_Main = blnRsp	  '処理終了

    End Function

    ''' <summary>
    ''' Sizing pass. Every row with mintERR below 9 needs one M slot, and each 999 line adds T slots
    ''' through subURTZT_Max_get. This mirrors SubURTZ_配列_Data_set, which walks the same rows.
    ''' </summary>
    Private Sub SubURTZ_配列_Max_Get()
        Dim intCount As Integer
        Dim intRead_File_Co As Integer
        Dim blnRsp As Boolean

        intRead_File_Co = CInt(lblRead_Co.Text)

        For intCount = 1 To intRead_File_Co
            If gudtURTZ(intCount).mintERR < 9 Then
                gintUrtzM_Max = gintUrtzM_Max + 1
                blnRsp = FncMax_Get_Main(intCount)
                If blnRsp = True Then

                Else

                End If
            End If
        Next intCount

    End Sub

    Private Function FncMax_Get_Main(ByVal intLine As Integer) As Boolean

        Dim blnRsp As Boolean

        blnRsp = True

        With gudtURTZ(intLine)

            '明細行
            If (.mintLine = 999) Then
                Call subURTZT_Max_get(intLine)
            Else
            End If
        End With
        FncMax_Get_Main = blnRsp

    End Function

    ''' <summary>
    ''' Reserves one T slot for the line itself, plus either one slot when the ten totals sum to
    ''' zero or one slot per non-zero total. Example: KEI1=100 and KEI2=50 give 1+2=3 slots.
    ''' KEI1=100 and KEI3=-100 sum to zero and give 1+1=2 slots.
    ''' </summary>
    Private Sub subURTZT_Max_get(ByVal intLine As Integer)
        Dim decBuf As Decimal

        With gudtURTZ(intLine)
            gintUrtzT_Max = gintUrtzT_Max + 1
            decBuf = .mdecKEI1 + .mdecKEI2 + .mdecKEI3 + .mdecKEI4 + .mdecKEI5 + .mdecKEI6 + .mdecKEI7 + .mdecKEI8 + .mdecKEI9 + .mdecKEI10

            If decBuf = 0 Then
                gintUrtzT_Max = gintUrtzT_Max + 1
            Else
                If .mdecKEI1 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If
                If .mdecKEI2 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If
                If .mdecKEI3 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If
                If .mdecKEI4 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If
                If .mdecKEI5 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If
                If .mdecKEI6 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If
                If .mdecKEI7 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If
                If .mdecKEI8 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If
                If .mdecKEI9 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If
                If .mdecKEI10 <> 0 Then
                    gintUrtzT_Max = gintUrtzT_Max + 1
                End If
            End If

        End With
    End Sub


    ''' <summary>
    ''' Filling pass over the same rows as the sizing pass. Each row written gets the current date
    ''' and time stamped into mintSyoriDate and mintSyoriTime, which the OK file output later
    ''' prints.
    ''' </summary>
    Private Sub SubURTZ_配列_Data_set()
        Dim intRead_File_Co As Integer
        Dim blnRsp As Boolean
        Dim intForCnt As Integer

        intRead_File_Co = CInt(lblRead_Co.Text)

        gintWrite_Co = 0
        gintTouroku_Co = 0

        gintUrtzM_Co = -1
        gintUrtzT_Co = -1

        For intForCnt = 1 To intRead_File_Co
            If gudtURTZ(intForCnt).mintERR < 9 Then
                gintWrite_Co = gintWrite_Co + 1
                blnRsp = FncWrite_Item_main(intForCnt)
                If blnRsp = True Then

                    gudtURTZ(intForCnt).mintSyoriDate = Format(Now, "yyyyMMdd")
                    gudtURTZ(intForCnt).mintSyoriTime = Format(Now, "HHmmss")
                Else

                End If
            End If

            ' The labels are redrawn only when a count is a multiple of 100, which limits
            ' repainting on large files.
            If gintWrite_Co Mod 100 = 0 Then
                lblSyori_Co.Text = Format(gintWrite_Co, "#,##0")
                lblSyori_Co.Refresh()
            End If
            If gintTouroku_Co Mod 100 = 0 Then
                lblTouroku_Co.Text = Format(gintTouroku_Co, "#,##0")
                lblTouroku_Co.Refresh()
            End If

            'ステイタスバー(行数)表示
            CntFP.mcntFPintPbar(1) = intForCnt
            CntFP.cntsubFP_Disp(6)

        Next intForCnt

    End Sub

    ''' <summary>
    ''' A line with mintLine 999 closes a group: it adds a header and detail entries, then zeroes
    ''' the running totals so the next group starts from zero. Any other line adds only a header
    ''' entry.
    ''' </summary>
    Private Function FncWrite_Item_main(ByVal intLine As Integer) As Boolean

        Dim blnRsp As Boolean

        blnRsp = True

        With gudtURTZ(intLine)

            '明細行
            If (.mintLine = 999) Then
                Call subURTZM_Set(intLine)
                Call subURTZT_Set(intLine)
                gdecKOSU = 0
                gdecURKEIS = 0
                gdecNEBK = 0
                gdecSTAX_ALL = 0
                gdecUTAX_ALL = 0
                gdecHTAX_ALL = 0
                gdecSTAX = 0
                gdecUTAX = 0

            Else
                'ヘッダー部分
                Call subURTZM_Set(intLine)

            End If
        End With
        FncWrite_Item_main = blnRsp

    End Function

    '******************************************
    ' 画面初期化
    '******************************************
    Public Sub sub画面初期化()


        ' Shows the file paths from the globals and blanks the count labels before any file is
        ' read.
        txtRead_File.Text = gstrReadFile
        txtOK_File.Text = gstrOKFile
        txtNG_File.Text = gstrNGFile

        lblRead_Co.Text = ""
        lblOK_Co.Text = ""
        lblOKNG_Co.Text = ""
        lblNG_CO.Text = ""
        lblSyori_Co.Text = ""

        'エラー出力ラジオボタン on
        rbnERROff.Checked = True

        'エラーメモ
        If System.IO.File.Exists(gstrNGFile) = True Then
            ' A warning is shown whenever an NG file already exists at the configured path.
            lblERR_Memo.Text = "エラーデーターがあります。確認してください。"
        Else
            lblERR_Memo.Text = ""
        End If

        'タイトルと種別行
        If gint1LineFlag = 1 Then
            If gstr種別 = "" Then
                lbl種別.Text = "ファイル種別の行があります。"
            Else
                lbl種別.Text = "ファイル種別の行があります。種別は : " & gstr種別 & " :です。 "
            End If
        Else
            lbl種別.Text = "種別の行はありません。"
        End If

        'ヘッド行

        If gint2LineFlag = 1 Then
            lblヘッド.Text = "ヘダーの行があります。"
        Else
            lblヘッド.Text = "ヘダーの行はありません。"
        End If


        lblTouroku_Co.Text = ""

        '対象店舗ラベル初期化
        gFrm店舗選択.mstr名称 = "対象店舗自由"
        ' Clears every store selection and resets the label, so Fnc実行処理 starts with no stores
        ' ticked unless the user picks some.
        gFrm店舗選択.subProc_Ｇ全解除()



        'Fキー設定
        Fkey(1) = True
        Fkey(3) = False
        Fkey(5) = False
        Fkey(6) = False
        Fkey(7) = False
        Fkey(8) = False
        Fkey(10) = True
        Fkey(9) = True
        Fkey(11) = True
        Fkey(12) = False
        Fkey(13) = True
        Fkey(17) = True
        Fkey(21) = True

        subFkey_Function()


        CntFP.mcntFPstrMsg = ""
        CntFP.cntsubFP_Disp(5)

        CntFP.mcntFPintPbar(0) = 0
        CntFP.mcntFPintPbar(1) = 0
        CntFP.cntsubFP_Disp(6)

    End Sub

    Private Function FncPDFFile_Out() As Integer

        ' Full-width and half-width spaces are removed from the title before it is used in the
        ' dialog title and in the default name, giving for example "<title>_<PGMID>.PDF".
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"
        gobjCommDB.pfcCSV_Write_Main()

        FncPDFFile_Out = gobjCommDB.mintCSV_Write_Status

        ' The write status is mapped to message numbers 0→29, 1→21, 2→22 and any other value→20.
        ' If the message lookup fails, the previous status text is redisplayed. The raw status is
        ' returned to the caller.
        Select Case FncPDFFile_Out
            Case 0
                If gobjCommDB.FncGET_MSG(29, 29) = True Then
                    CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                End If
                CntFP.cntsubFP_Disp(5)
            Case 1
                If gobjCommDB.FncGET_MSG(21, 21) = True Then
                    CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                End If
                CntFP.cntsubFP_Disp(5)
            Case 2
                If gobjCommDB.FncGET_MSG(22, 22) = True Then
                    CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                End If
                CntFP.cntsubFP_Disp(5)
            Case Else
                If gobjCommDB.FncGET_MSG(20, 20) = True Then
                    CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                End If
                CntFP.cntsubFP_Disp(5)
        End Select

    End Function

End Class
