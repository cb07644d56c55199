' Copies one sales line at a time from the gudtURTZ source array into the detail arrays of
' gobjURTZ配列, flipping signs for type-2 lines with a positive quantity and adding each line into
' form-level running totals for quantity, sales, discount and three tax categories. The second
' method then builds the slip rows in the same object: a header row carrying those running totals,
' followed by one row per nonzero KEI amount of the source line, or a single row when those
' amounts sum to zero, and finally writes a one-line log entry. Because the header reads the
' accumulated totals, subURTZM_Set has to run for the slip's lines before subURTZT_Set is called.
' gintUrtzM_Co, gintTouroku_Co and the totals are shared state that these methods add to but never
' clear.
Imports System.Math
Imports GrapeCity.ActiveReports.Export.Pdf.Section
Imports GrapeCity.ActiveReports.Document.Section
Imports GrapeCity.ActiveReports.SectionReportModel

Partial Public Class mFrmH0591MHA
    Inherits System.Windows.Forms.Form

    '----------------------------------------------------
    '機能：売上データ配列へ書込む
    '引数：IN intline：書込み元配列Ｃｏ
    '戻値：なし
    Private Sub subURTZM_Set(ByVal intLine As Integer)
        ' Sign applied to quantity, total, discount and accumulated amounts of this line; it is
        ' set again below before first use.
        Dim intSign As Integer = 1
        With gobjURTZ配列
            ' The detail counter is advanced before writing, so each call fills the next free slot
            ' (count 4 becomes slot 5) and the M arrays must already be large enough for it.
            gintUrtzM_Co = gintUrtzM_Co + 1
            ' Creation and update stamps come from the local clock, as an eight-digit
            ' year-month-day value and a six-digit hour-minute-second value.
            .MmintSETDATE(gintUrtzM_Co) = Format(Now(), "yyyyMMdd")
            .MmintHENDATE(gintUrtzM_Co) = 0
            .MmintDELDATE(gintUrtzM_Co) = 0
            .MmintKOSDATE(gintUrtzM_Co) = Format(Now(), "yyyyMMdd")
            .MmintKOSTIME(gintUrtzM_Co) = Format(Now(), "HHmmss")    '時分秒
            .MmintTNMTNO(gintUrtzM_Co) = gintIni端末            '端末番号
            .MmstrPGMID(gintUrtzM_Co) = gstrPGMID         'プログラムＩＤ

            ' Only a type-2 line with a positive quantity is flipped: quantity 3 is stored as -3,
            ' while a type-2 line that already has -3 keeps sign 1 and stays -3, so either way the
            ' stored quantity ends up negative.
            If gudtURTZ(intLine).mintKUBN = 2 And gudtURTZ(intLine).mdecKOSU > 0 Then
                'ロス
                intSign = -1
            Else
                intSign = 1
            End If

            .MmintPRSEQ(gintUrtzM_Co) = gudtURTZ(intLine).mintPRSEQ    'プロセス
            .MmintPRMODE(gintUrtzM_Co) = 1    'プロセス
            .MmintPRTYPE(gintUrtzM_Co) = 1    'プロセス

            .MmintKAISYA(gintUrtzM_Co) = gintIni会社      '会社
            .MmintSDATE(gintUrtzM_Co) = gudtURTZ(intLine).mintSDATE     '処理日付
            .MmintTENPO(gintUrtzM_Co) = gudtURTZ(intLine).mintTENPO     '店舗
            .MmintREGNO(gintUrtzM_Co) = gudtURTZ(intLine).mintREGNO     'レジ番号
            .MmintKUBN(gintUrtzM_Co) = gudtURTZ(intLine).mintKUBN     '区分
            .MmintMKUBN(gintUrtzM_Co) = 0     '市場区分
            .MmlngKYAKU(gintUrtzM_Co) = gudtURTZ(intLine).mlngKYAKU     '客
            .MmlngCCD(gintUrtzM_Co) = gudtURTZ(intLine).mlngCCD     'メーカーコード
            .MmintDDATE(gintUrtzM_Co) = gudtURTZ(intLine).mintDDATE     '伝票日付
            .MmintDENP(gintUrtzM_Co) = gudtURTZ(intLine).mintDENP     '伝票番号
            .MmintGYO(gintUrtzM_Co) = gudtURTZ(intLine).mintGYO     '行№
            .MmintBGYO(gintUrtzM_Co) = 0     '分類集計行
            .MmlngTANTO(gintUrtzM_Co) = gudtURTZ(intLine).mlngTANTO     '担当者
            .MmintSIIRE(gintUrtzM_Co) = gudtURTZ(intLine).mintSIIRE     '仕入先
            .MmintMAKER(gintUrtzM_Co) = gudtURTZ(intLine).mintMAKER     'ﾒｰｶｰ
            .MmintBUMON(gintUrtzM_Co) = gudtURTZ(intLine).mintBUMON     '部門コード
            .MmintKYKSU(gintUrtzM_Co) = 0     '客数
            .MmlngJAN(gintUrtzM_Co) = gudtURTZ(intLine).mlngJAN     'JANコード
            .MmintMIX(gintUrtzM_Co) = gudtURTZ(intLine).mintMIX     'ﾐｯｸｽ１
            .MmintITAK(gintUrtzM_Co) = gudtURTZ(intLine).mintITAK     '委託区分
            .MmintTOKUBAI(gintUrtzM_Co) = gudtURTZ(intLine).mintTOKUBAI     '特売区分
            .MmintTAXKUBN(gintUrtzM_Co) = gudtURTZ(intLine).mintTAXKUBN    '税区分
            ' Only quantity, the KEI totals and the discount fields are multiplied by the sign;
            ' the per-unit style amounts such as DKIN, UKIN and URKIN are copied unchanged.
            .MmdecKOSU(gintUrtzM_Co) = gudtURTZ(intLine).mdecKOSU * intSign     '個数
            .MmdecDKIN(gintUrtzM_Co) = gudtURTZ(intLine).mdecDKIN     '伝票金額
            .MmdecDKINS(gintUrtzM_Co) = gudtURTZ(intLine).mdecDKINS     '伝票金額消費税額
            .MmdecUKIN(gintUrtzM_Co) = gudtURTZ(intLine).mdecUKIN     '売上金額
            .MmdecUKINS(gintUrtzM_Co) = gudtURTZ(intLine).mdecUKINS     '売上金額消費税額
            .MmdecURKIN(gintUrtzM_Co) = gudtURTZ(intLine).mdecURKIN     '売上額(消費税金額)
            .MmdecURKINS(gintUrtzM_Co) = gudtURTZ(intLine).mdecURKINS     '売上金額消費税額
            .MmdecDKEI(gintUrtzM_Co) = gudtURTZ(intLine).mdecDKEI * intSign     '伝票金額(計)
            .MmdecDKEIS(gintUrtzM_Co) = gudtURTZ(intLine).mdecDKEIS * intSign     '伝票金額(消費税額)計
            .MmdecUKEI(gintUrtzM_Co) = gudtURTZ(intLine).mdecUKEI * intSign     '売上金額(計)
            .MmdecUKEIS(gintUrtzM_Co) = gudtURTZ(intLine).mdecUKEIS * intSign     '売上額(消費税額)計
            .MmdecURKEI(gintUrtzM_Co) = gudtURTZ(intLine).mdecURKEI * intSign     '売上額計（消費税込）
            .MmdecURKEIS(gintUrtzM_Co) = gudtURTZ(intLine).mdecURKEIS * intSign     '売上額消費税額
            .MmintNKUBN(gintUrtzM_Co) = gudtURTZ(intLine).mintNKUBN     '値引区分
            .MmdecNEBK(gintUrtzM_Co) = gudtURTZ(intLine).mdecNEBK * intSign     '値引額
            .MmdecNEBKS(gintUrtzM_Co) = gudtURTZ(intLine).mdecNEBKS * intSign     '値引額消費税額
            .MmdecSKEIANBN(gintUrtzM_Co) = gudtURTZ(intLine).mdecSKEIANBN     '正景按分
            .MmdecMIXANBN(gintUrtzM_Co) = gudtURTZ(intLine).mdecMIXANBN     'MIX換算値
            .MmdecTAXANBN(gintUrtzM_Co) = gudtURTZ(intLine).mdecTAXANBN     '消費税額按分
            .MmintKYKSO(gintUrtzM_Co) = gudtURTZ(intLine).mintKYKSO     '客層
            .MmintKYKSO1(gintUrtzM_Co) = gudtURTZ(intLine).mintKYKSO1     '客層
            .MmintUTIME(gintUrtzM_Co) = gudtURTZ(intLine).mintUTIME     '売上時
            .MmintZKOSIN(gintUrtzM_Co) = gudtURTZ(intLine).mintZKOSIN     '前回更新処理通番
            .MmstrHINBAN(gintUrtzM_Co) = gudtURTZ(intLine).mstrHINBAN     '品番
            .MmintCOLONO(gintUrtzM_Co) = gudtURTZ(intLine).mintCOLONO     'カラーコード
            .MmintSIZENO(gintUrtzM_Co) = gudtURTZ(intLine).mintSIZENO     'サイズコード
            .MmintKISETU(gintUrtzM_Co) = gudtURTZ(intLine).mintKISETU     '季節
            .MmstrCOLOR(gintUrtzM_Co) = gudtURTZ(intLine).mstrCOLOR     'カラー
            .MmstrSSIZE(gintUrtzM_Co) = gudtURTZ(intLine).mstrSSIZE     'サイズ
            .MmintSENDFLAG(gintUrtzM_Co) = 0    '転送済フラグ
            .MmintPACKFLAG(gintUrtzM_Co) = 0    '梱包フラグ
            .MmintPROMOTE(gintUrtzM_Co) = 0    'プロモーション区分
            .MmintRMOM(gintUrtzM_Co) = 0    '粗利計算除外区分
            .MmintSTORECD_MAIN(gintUrtzM_Co) = 0    '店舗_メーン
            .MmintCHARGECB(gintUrtzM_Co) = 0    '機器利用料計算区分
            .MmintDATEPAIED(gintUrtzM_Co) = 0    'レイアウトサービス支払済日付
            .MmintAPPLYPOINT(gintUrtzM_Co) = 0    '付与ポイント
            .MmintCLASS(gintUrtzM_Co) = 0    '分類コード
            .MmintHINBAN_N(gintUrtzM_Co) = 0
            .MmintCOLOR_N(gintUrtzM_Co) = 0
            ' Unless item setting 13 has flag 1, the person value copied above is overwritten with
            ' entry 8 of CntHP.mcntHP_NAME; subURTZT_Set makes the same choice for the header row.
            If gudt項目Data(13).intFlag = 1 Then
                'なにもしない
            Else
                .MmlngTANTO(gintUrtzM_Co) = CntHP.mcntHP_NAME(8)
            End If
            '集計用
            gdecKOSU = gdecKOSU + (gudtURTZ(intLine).mdecKOSU * intSign)
            gdecURKEIS = gdecURKEIS + (gudtURTZ(intLine).mdecURKEIS * intSign)
            gdecNEBK = gdecNEBK + (gudtURTZ(intLine).mdecNEBK * intSign)
            ' Tax totals are split by tax category; any TAXKUBN other than 0, 1 or 2 still counts
            ' toward quantity, sales and discount but adds to none of the tax totals.
            Select Case gudtURTZ(intLine).mintTAXKUBN
                Case 0
                    '税込
                    gdecSTAX_ALL = gdecSTAX_ALL + (gudtURTZ(intLine).mdecURKEI * intSign)
                    gdecSTAX = gdecSTAX + ((gudtURTZ(intLine).mdecURKEIS - gudtURTZ(intLine).mdecURKEI) * intSign)
                Case 1
                    '外税
                    gdecUTAX_ALL = gdecUTAX_ALL + (gudtURTZ(intLine).mdecURKEIS * intSign)
                    gdecUTAX = gdecUTAX + ((gudtURTZ(intLine).mdecURKEIS - gudtURTZ(intLine).mdecURKEI) * intSign)
                Case 2
                    '非課税
                    gdecHTAX_ALL = gdecHTAX_ALL + (gudtURTZ(intLine).mdecURKEI * intSign)
            End Select
            ' These remaining amounts are copied without the sign and are not accumulated.
            .MmdecBUDUMI_P(gintUrtzM_Co) = gudtURTZ(intLine).mdecBUDUMI_P
            .MmdecBUDUMI_PKIN(gintUrtzM_Co) = gudtURTZ(intLine).mdecBUDUMI_PKIN
            .MmdecBUDUMI_PKEI(gintUrtzM_Co) = gudtURTZ(intLine).mdecBUDUMI_PKEI
            .MmdecBUDUMI_KIN(gintUrtzM_Co) = gudtURTZ(intLine).mdecBUDUMI_KIN
            .MmdecBUDUMI_KEI(gintUrtzM_Co) = gudtURTZ(intLine).mdecBUDUMI_KEI
            .MmdecSDKIN(gintUrtzM_Co) = gudtURTZ(intLine).mdecSDKIN
            .MmdecSDKINS(gintUrtzM_Co) = gudtURTZ(intLine).mdecSDKINS
            .MmdecSDKEI(gintUrtzM_Co) = gudtURTZ(intLine).mdecSDKEI
            .MmdecSDKEIS(gintUrtzM_Co) = gudtURTZ(intLine).mdecSDKEIS
        End With
        ' Counts every detail row written, including flipped ones.
        gintTouroku_Co = gintTouroku_Co + 1
    End Sub

    '----------------------------------------------------
    '機能：データ配列へ書込む
    '引数：IN intline：書込み元配列Ｃｏ
    '戻値：なし
    Private Sub subURTZT_Set(ByVal intLine As Integer)
        ' Log text is built from the source line after all rows are written.
        Dim strLog As String = ""
        With gudtURTZ(intLine)
            Dim dec As Decimal
            Dim intC As Integer

            Dim intGyo As Integer
            ' Row number 1 is always the header; breakdown rows start at 2.
            intGyo = 1

            ' Each row, header included, is preceded by a call to SubURTZT_配列_Set1, and its fields
            ' are then written at index gintUrtzT_Co; keep that order when adding rows.
            SubURTZT_配列_Set1()

            ' Same type-2, positive-quantity rule as in subURTZM_Set, so the KEI breakdown gets
            ' the same sign as the detail rows.
            If .mintKUBN = 2 And .mdecKOSU > 0 Then
                'ロス
                intC = -1
            Else
                intC = 1
            End If

            With gobjURTZ配列
                .TmintKAISYA(gintUrtzT_Co) = gintIni会社
                .TmintSDATE(gintUrtzT_Co) = gudtURTZ(intLine).mintSDATE
                .TmintTENPO(gintUrtzT_Co) = gudtURTZ(intLine).mintTENPO
                .TmintREGNO(gintUrtzT_Co) = gudtURTZ(intLine).mintREGNO
                .TmintKUBN(gintUrtzT_Co) = gudtURTZ(intLine).mintKUBN
                .TmlngKYAKU(gintUrtzT_Co) = gudtURTZ(intLine).mlngKYAKU
                .TmlngCCD(gintUrtzT_Co) = gudtURTZ(intLine).mlngCCD
                .TmintDDATE(gintUrtzT_Co) = gudtURTZ(intLine).mintDDATE
                .TmintDENP(gintUrtzT_Co) = gudtURTZ(intLine).mintDENP
                .TmintGYO(gintUrtzT_Co) = intGyo
                If gudt項目Data(13).intFlag = 1 Then
                    .TmlngTANTO(gintUrtzT_Co) = gudtURTZ(intLine).mlngTANTO    '担当者
                Else
                    .TmlngTANTO(gintUrtzT_Co) = CntHP.mcntHP_NAME(8)
                End If
                .TmintKYKSO(gintUrtzT_Co) = gudtURTZ(intLine).mintKYKSO     '客層
                .TmintUTIME(gintUrtzT_Co) = gudtURTZ(intLine).mintUTIME     '売上時
                .TmintDKUBN(gintUrtzT_Co) = 0
                .TmDecDATA1(gintUrtzT_Co) = 1
                ' DATA2 to DATA11 take the running totals built by subURTZM_Set, which are already
                ' signed, so they are not multiplied by intC again.
                .TmDecDATA2(gintUrtzT_Co) = gdecKOSU     '数量
                .TmDecDATA3(gintUrtzT_Co) = gdecURKEIS
                .TmDecDATA4(gintUrtzT_Co) = gdecNEBK     '値引額
                .TmDecDATA7(gintUrtzT_Co) = gdecSTAX_ALL
                .TmDecDATA8(gintUrtzT_Co) = gdecUTAX_ALL
                .TmDecDATA9(gintUrtzT_Co) = gdecHTAX_ALL
                .TmDecDATA10(gintUrtzT_Co) = gdecSTAX
                .TmDecDATA11(gintUrtzT_Co) = gdecUTAX
                .TmDecDATA12(gintUrtzT_Co) = 0
                .TmDecDATA13(gintUrtzT_Co) = 0
                ' The memo fields get a single space rather than being left empty.
                .TmstrMEMO1(gintUrtzT_Co) = " "
                .TmstrMEMO2(gintUrtzT_Co) = " "
                .TmintSENDFLAG(gintUrtzT_Co) = 0
                ' Advances the row number so the first breakdown row becomes row 2.
                intGyo = intGyo + 1
            End With

            ' The ten KEI amounts are summed only to decide between a single row and a per-slot
            ' breakdown; the sign does not affect the zero test.
            dec = ((((((((((.mdecKEI1 + .mdecKEI2) + .mdecKEI3) + .mdecKEI4) + .mdecKEI5) + .mdecKEI6) + .mdecKEI7) + .mdecKEI8) + .mdecKEI9) + .mdecKEI10) * intC)

            ' A zero sum also covers amounts that cancel out, such as KEI1 500 and KEI2 -500,
            ' which then produce one row holding gdecURKEIS instead of two breakdown rows.
            If dec = 0 Then
                SubURTZT_配列_Set1()

                SubURTZT_配列_Set2(intLine, intGyo)
                ' The single row is marked as breakdown slot 1 and carries the signed sales total
                ' instead of a KEI amount.
                gobjURTZ配列.TmintDKUBN(gintUrtzT_Co) = 1
                gobjURTZ配列.TmDecDATA1(gintUrtzT_Co) = gdecURKEIS

            Else
                ' Each nonzero slot gets its own row, whose DKUBN is the slot number and whose row
                ' number is the next consecutive one: with KEI1 1000 and KEI3 500 on a flipped
                ' line, row 2 gets slot 1 with -1000 and row 3 gets slot 3 with -500.
                If .mdecKEI1 <> 0 Then
                    'レコードセット

                    SubURTZT_配列_Set1()
                    SubURTZT_配列_Set2(intLine, intGyo)

                    With gobjURTZ配列
                        .TmintDKUBN(gintUrtzT_Co) = 1
                        .TmDecDATA1(gintUrtzT_Co) = gudtURTZ(intLine).mdecKEI1 * intC
                    End With
                    intGyo = intGyo + 1
                End If
                If .mdecKEI2 <> 0 Then
                    'レコードセット

                    SubURTZT_配列_Set1()
                    SubURTZT_配列_Set2(intLine, intGyo)

                    With gobjURTZ配列
                        .TmintDKUBN(gintUrtzT_Co) = 2
                        .TmDecDATA1(gintUrtzT_Co) = gudtURTZ(intLine).mdecKEI2 * intC
                    End With
                    intGyo = intGyo + 1
                End If
                If .mdecKEI3 <> 0 Then
                    'レコードセット

                    SubURTZT_配列_Set1()
                    SubURTZT_配列_Set2(intLine, intGyo)

                    With gobjURTZ配列
                        .TmintDKUBN(gintUrtzT_Co) = 3
                        .TmDecDATA1(gintUrtzT_Co) = gudtURTZ(intLine).mdecKEI3 * intC
                    End With
                    intGyo = intGyo + 1
                End If
                If .mdecKEI4 <> 0 Then
                    'レコードセット

                    SubURTZT_配列_Set1()
                    SubURTZT_配列_Set2(intLine, intGyo)

                    With gobjURTZ配列
                        .TmintDKUBN(gintUrtzT_Co) = 4
                        .TmDecDATA1(gintUrtzT_Co) = gudtURTZ(intLine).mdecKEI4 * intC
                    End With
                    intGyo = intGyo + 1
                End If
                If .mdecKEI5 <> 0 Then
                    'レコードセット

                    SubURTZT_配列_Set1()
                    SubURTZT_配列_Set2(intLine, intGyo)

                    With gobjURTZ配列
                        .TmintDKUBN(gintUrtzT_Co) = 5
                        .TmDecDATA1(gintUrtzT_Co) = gudtURTZ(intLine).mdecKEI5 * intC
                    End With
                    intGyo = intGyo + 1
                End If
                If .mdecKEI6 <> 0 Then
                    'レコードセット

                    SubURTZT_配列_Set1()
                    SubURTZT_配列_Set2(intLine, intGyo)

                    With gobjURTZ配列
                        .TmintDKUBN(gintUrtzT_Co) = 6
                        .TmDecDATA1(gintUrtzT_Co) = gudtURTZ(intLine).mdecKEI6 * intC
                    End With
                    intGyo = intGyo + 1
                End If
                If .mdecKEI7 <> 0 Then
                    'レコードセット

                    SubURTZT_配列_Set1()
                    SubURTZT_配列_Set2(intLine, intGyo)

                    With gobjURTZ配列
                        .TmintDKUBN(gintUrtzT_Co) = 7
                        .TmDecDATA1(gintUrtzT_Co) = gudtURTZ(intLine).mdecKEI7 * intC
                    End With
                    intGyo = intGyo + 1
                End If
                If .mdecKEI8 <> 0 Then
                    'レコードセット

                    SubURTZT_配列_Set1()

                    SubURTZT_配列_Set2(intLine, intGyo)

                    With gobjURTZ配列
                        .TmintDKUBN(gintUrtzT_Co) = 8
                        .TmDecDATA1(gintUrtzT_Co) = gudtURTZ(intLine).mdecKEI8 * intC
                    End With
                    intGyo = intGyo + 1
                End If
                ' Slots 9 and 10 follow the same pattern, so a line can produce at most eleven
                ' rows, the header plus ten breakdowns.
                If .mdecKEI9 <> 0 Then
                    SubURTZT_配列_Set1()
                    SubURTZT_配列_Set2(intLine, intGyo)

                    With gobjURTZ配列
                        .TmintDKUBN(gintUrtzT_Co) = 9
                        .TmDecDATA1(gintUrtzT_Co) = gudtURTZ(intLine).mdecKEI9 * intC
                    End With
                    intGyo = intGyo + 1
                End If
                If .mdecKEI10 <> 0 Then
                    SubURTZT_配列_Set1()
                    SubURTZT_配列_Set2(intLine, intGyo)

                    With gobjURTZ配列
                        .TmintDKUBN(gintUrtzT_Co) = 10
                        .TmDecDATA1(gintUrtzT_Co) = gudtURTZ(intLine).mdecKEI10 * intC
                    End With
                    intGyo = intGyo + 1
                End If
            End If


            'ログファイル出力

            strLog = strLog & "処理日付:" & Format(.mintSDATE, "#0") & ","
            ' Every field is written with the "#0" format and followed by a comma, so the log line
            ' ends in a trailing comma.
            strLog = strLog & "店舗:" & Format(.mintTENPO, "#0") & ","
            strLog = strLog & "レジ番号:" & Format(.mintREGNO, "#0") & ","
            strLog = strLog & "区分:" & Format(.mintKUBN, "#0") & ","
            strLog = strLog & "伝票番号:" & Format(.mintDENP, "#0") & ","

        End With

        ' The fixed 売上登録 prefix marks this line as a sales registration entry in the log.
        strLog = "売上登録," & strLog

        ' One log entry is written per call, after all rows for the source line are in place.
        Call gobjCommDB.psbログ出力(strLog)

    End Sub

End Class
