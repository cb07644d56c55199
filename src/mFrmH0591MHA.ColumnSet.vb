' Copies one CSV field into the record gudtURTZ(intLine) and checks it as it goes; the column
' number intXml chooses the target field, and most values are trimmed before they are stored. Each
' column's settings in gudt項目Data control the checks: intCheck turns on the master and arithmetic
' checks, and intFlag decides whether one column's value is carried into another. A failed check
' does not stop the work; it sets mintERR to 9 or gintERRType and adds ",name(tag)" to mstrErr, so
' one row gathers every problem found in it. Several checks read fields filled by other columns of
' the same row (store code, kubun, quantity, nebiki kubun), so they give the intended result only
' when those columns were stored first. Master lookups go through the shared objects gobjKMF,
' gobjJan and gobjSyohn, whose input properties are set just before each call.
Imports System.Math
Partial Public Class mFrmH0591MHA
    Inherits System.Windows.Forms.Form

#Region "CSV設定"
    ''' <summary>
    ''' CSVデータの格納（データは配列へ）
    ''' </summary>
    ''' <param name="intLine">配列の行</param>
    ''' <param name="intXml">XMLの列</param>
    ''' <param name="strData">CSVデータ</param>
    ''' <returns>正常：true、異常：false</returns>
    ''' <remarks></remarks>
    Private Function FncCSV_Data_Set(ByVal intLine As Integer, ByVal intXml As Integer, ByVal strData As String) As Boolean
        '## 2013.01.15 ADD STA --------------------------------------------------------------------------------------------------
        Dim bolReturn As Boolean = True
        ' Column display name, used as the label of each entry this call adds to mstrErr; it stays
        ' empty for column numbers 90 and above, none of which use it.
        Dim strKName As String = ""
        ' Only the value 1 turns on the optional checks below; any other value, including the 0
        ' set next, skips them. The checks that are not wrapped in intChk (kubun, JAN format,
        ' ITAK, tax kubun, nebiki kubun rules) run every time.
        Dim intChk As Integer
        '## 2013.01.15 ADD END --------------------------------------------------------------------------------------------------

        intChk = 0

        '## 2013.01.15 MOD STA --------------------------------------------------------------------------------------------------
        If intXml < 90 Then
            ' The item table is read only for column numbers below 90, so the control columns 90
            ' to 92 and the extra columns 101 to 110 never index it.
            strKName = Trim(gudt項目Data(intXml).strName)
            ' intCheck comes from the item table, so switching a column's checks on or off is a
            ' table change, not a code change.
            intChk = gudt項目Data(intXml).intCheck
        End If
        '## 2013.01.15 MOD END --------------------------------------------------------------------------------------------------

        With gudtURTZ(intLine)
            ' Column numbers that have no Case here (such as 1, 6, 12, 17, 45 to 52, 59 and 69 to
            ' 89) are ignored and do not mark the row.
            Select Case intXml
                Case 2  '仕入日付
                    ' The stored value is trimmed first, as in every column except the error-text
                    ' column 91, so padding around a CSV field does not reach the record.
                    .mintSDATE = Trim(strData)
                    '## 2013.01.15 ADD STA --------------------------------------------------------------------------------------------------
                    If intChk = 1 Then
                        ' The check reads the value already stored, so a bad date stays in the
                        ' record and the row is only marked.
                        If FncDate_check(.mintSDATE) = False Then
                            .mintERR = 9
                            ' Each error entry starts with a comma, so repeated failures build a
                            ' list such as ",name(DATE),name(C)" in mstrErr.
                            .mstrErr = .mstrErr & "," & strKName & "(DATE)"
                        End If
                    End If

                    ' mintERR covers the whole row so far, not only this column: if any earlier
                    ' column already failed, the delivery date is not defaulted here.
                    If .mintERR = 0 Then
                        ' The flag of column 9 (delivery date) is read here. When it is 0 the
                        ' delivery date takes the purchase date; if column 9 is processed later,
                        ' Case 9 overwrites this copy with the CSV value.
                        If gudt項目Data(9).intFlag = 0 Then  '値飛ばしFlag
                            .mintDDATE = .mintSDATE
                        End If
                    End If
                    '## 2013.01.15 ADD END --------------------------------------------------------------------------------------------------

                Case 3  '店コード
                    ' The store code is kept even when its check fails, because columns 4, 18 and
                    ' 19 later pass it to their own checks.
                    .mintTENPO = Trim(strData)
                    '## 2013.01.15 ADD STA --------------------------------------------------------------------------------------------------
                    If intChk = 1 Then
                        ' A failed store check adds the bad code itself to the message, e.g.
                        ' ",name(123)".
                        If FncTenpo_Check(.mintTENPO) = False Then
                            .mintERR = 9
                            .mstrErr = .mstrErr & "," & strKName & "(" & .mintTENPO & ")"
                        End If
                    End If
                    '## 2013.01.15 ADD END --------------------------------------------------------------------------------------------------

                Case 4  'レジNo
                    ' Stored without conversion of meaning; the check below pairs it with the
                    ' store code.
                    .mintREGNO = Trim(strData)
                    '## 2013.01.15 ADD STA --------------------------------------------------------------------------------------------------
                    If intChk = 1 Then
                        ' The register check pairs this value with mintTENPO from column 3; if
                        ' column 4 is processed first, it is checked against whatever store code
                        ' the record already holds.
                        If FncRegMF_Check(.mintTENPO, .mintREGNO) = False Then
                            .mintERR = 9
                            .mstrErr = .mstrErr & "," & strKName & "(" & .mintREGNO & ")"
                        End If
                    End If
                    '## 2013.01.15 ADD END --------------------------------------------------------------------------------------------------

                Case 5  '区分
                    .mintKUBN = Trim(strData)
                    ' The value must be 1, 2 or 3 (mixed sale, see column 40). This check runs
                    ' whatever intChk is.
                    If .mintKUBN = 1 Or .mintKUBN = 2 Or .mintKUBN = 3 Then
                    Else
                        ' This column, like the date, store, register and Case 19 checks, sets the
                        ' fixed code 9, while most other columns set gintERRType.
                        .mintERR = 9
                        .mstrErr = .mstrErr & "," & strKName & "(C)"
                    End If

                Case 7  '客コード
                    ' This customer code can be replaced later by the lookup in Case 8 when column
                    ' 8 follows it.
                    .mlngKYAKU = Trim(strData)
                    '## 2013.01.15 ADD STA --------------------------------------------------------------------------------------------------
                    If intChk = 1 Then
                        If FncKMF_Check(.mlngKYAKU) = False Then
                            ' The error code comes from gintERRType, not the fixed 9 used by the
                            ' purchase date and store checks.
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strKName & "(" & .mlngKYAKU & ")"
                        End If
                    End If
                    '## 2013.01.15 ADD END --------------------------------------------------------------------------------------------------

                Case 8  '得意先CCD
                    ' The customer CCD is checked first; the lookup below runs only if the row has
                    ' no error so far.
                    .mlngCCD = Trim(strData)
                    '## 2013.01.15 ADD STA --------------------------------------------------------------------------------------------------
                    If intChk = 1 Then
                        If FncCCD_Check(.mlngCCD) = False Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strKName & "(" & .mlngCCD & ")"
                        End If
                    End If

                    ' As in Case 2, any earlier error on the row (not only this column's) stops
                    ' the lookup.
                    If .mintERR = 0 Then
                        ' The flag of column 7 (customer code) is read here: when it is 0, the
                        ' customer code is taken from the master instead of being left as read
                        ' from the CSV.
                        If gudt項目Data(7).intFlag = 0 Then  '値飛ばしFlag
                            ' The company must be set on the shared object before fncGetByCCD,
                            ' because the lookup is called with only the CCD.
                            gobjKMF.mintKaisya = gintIni会社

                            ' gudtURTZ(intLine) is written out in full inside the With block; it
                            ' is the same record as the With target.
                            If gobjKMF.fncGetByCCD(gudtURTZ(intLine).mlngCCD) = True Then
                                ' Only the first returned master record (index 0) is used; if the
                                ' lookup returns False, mlngKYAKU keeps the value stored by Case
                                ' 7.
                                gudtURTZ(intLine).mlngKYAKU = gobjKMF.mudtKMF(0).mlngCD
                            End If
                        End If
                    End If
                    '## 2013.01.15 ADD END --------------------------------------------------------------------------------------------------

                Case 9  '納品日付
                    ' This overwrites any delivery date copied from the purchase date in Case 2.
                    .mintDDATE = Trim(strData)
                    '## 2013.01.15 ADD STA --------------------------------------------------------------------------------------------------
                    If intChk = 1 Then
                        ' Unlike the purchase date check, a failed delivery date sets gintERRType,
                        ' not 9.
                        If FncDate_check(.mintDDATE) = False Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strKName & "(DATE)"
                        End If
                    End If
                    '## 2013.01.15 ADD END --------------------------------------------------------------------------------------------------

                Case 10  '伝票Ｎｏ
                    ' The slip number and the line number below are stored without any check.
                    .mintDENP = Trim(strData)

                Case 11  '行番号
                    .mintGYO = Trim(strData)

                Case 13  '担当者
                    ' The same pattern as the store check: store, then check the master only when
                    ' intChk is 1.
                    .mlngTANTO = Trim(strData)
                    '## 2013.01.15 ADD STA --------------------------------------------------------------------------------------------------
                    If intChk = 1 Then
                        If FncTanto_Check(.mlngTANTO) = False Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strKName & "(" & .mlngTANTO & ")"
                        End If
                    End If
                    '## 2013.01.15 ADD END --------------------------------------------------------------------------------------------------

                Case 14  '仕入先
                    ' The supplier, maker and department columns below all use gintERRType and put
                    ' the bad value in the message.
                    .mintSIIRE = Trim(strData)
                    '## 2013.01.15 ADD STA --------------------------------------------------------------------------------------------------
                    If intChk = 1 Then
                        If FncSiire_Check(.mintSIIRE) = False Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strKName & "(" & .mintSIIRE & ")"
                        End If
                    End If
                    '## 2013.01.15 ADD END --------------------------------------------------------------------------------------------------

                Case 15  'メーカー
                    .mintMAKER = Trim(strData)
                    '## 2013.01.15 ADD STA --------------------------------------------------------------------------------------------------
                    If intChk = 1 Then
                        If FncMaker_Check(.mintMAKER) = False Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strKName & "(" & .mintMAKER & ")"
                        End If
                    End If
                    '## 2013.01.15 ADD END --------------------------------------------------------------------------------------------------

                Case 16  ' 部門
                    .mintBUMON = Trim(strData)

                    '## 2013.01.15 ADD STA --------------------------------------------------------------------------------------------------
                    If intChk = 1 Then
                        If FncBumon_Check(.mintBUMON) = False Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strKName & "(" & .mintBUMON & ")"
                        End If
                    End If
                    '## 2013.01.15 ADD END --------------------------------------------------------------------------------------------------

                Case 18  'ＪＡＮ
                    ' A JAN of zero or below skips every JAN check, including the product master
                    ' check.
                    .mlngJAN = Trim(strData)
                    If .mlngJAN > 0 Then
                        ' gobjJan is shared, so its input is set immediately before fncＪＡＮ_Chk
                        ' reads it.
                        gobjJan.mlngInJAN = .mlngJAN
                        ' The JAN format check runs whatever intChk is; only the product master
                        ' check in the Else branch depends on intChk.
                        If Not gobjJan.fncＪＡＮ_Chk() Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strKName & "(" & .mlngJAN & ")"
                        Else
                            '２．２．商品Ｍ
                            '項目属性
                            If intChk = 1 Then
                                ' Company, store code (from column 3) and JAN are all set before
                                ' fncSyohn_Check, so the product is checked against the row's
                                ' store.
                                gobjSyohn.mintKaisya = gintIni会社
                                gobjSyohn.mintTenpo = .mintTENPO
                                gobjSyohn.mlngCd = .mlngJAN

                                If gobjSyohn.fncSyohn_Check() = False Then
                                    .mintERR = gintERRType
                                    .mstrErr = .mstrErr & "," & strKName & "(" & .mlngJAN & ")"
                                End If
                            End If
                        End If
                    End If

                Case 19  '数量
                    ' The value goes into mintMIX even though the header comment says quantity,
                    ' and it is checked together with the store code from column 3.
                    .mintMIX = Trim(strData)
                    '## 2013.01.15 ADD STA --------------------------------------------------------------------------------------------------
                    If intChk = 1 Then
                        If FncMixMT_Check(.mintTENPO, .mintMIX) = False Then
                            .mintERR = 9
                            ' The message shows the store code, not the mintMIX value, so the
                            ' entry names the store whose check failed.
                            .mstrErr = .mstrErr & "," & strKName & "(" & .mintTENPO & ")"
                        End If
                    End If
                    '## 2013.01.15 ADD END --------------------------------------------------------------------------------------------------

                Case 20  '依託
                    ' Checked on every call: only 0 or 1 passes, so a value of 2 marks the row
                    ' with "(C)".
                    .mintITAK = Trim(strData)
                    If .mintITAK = 0 Or .mintITAK = 1 Then
                    Else
                        .mintERR = gintERRType
                        .mstrErr = .mstrErr & "," & strKName & "(C)"
                    End If

                Case 21  '特売
                    .mintTOKUBAI = Trim(strData)

                Case 22  '税区分(⑯→⑬)
                    ' Checked on every call: only 0, 1, 2 or 9 passes; 3, for example, marks the
                    ' row with "(C)".
                    .mintTAXKUBN = Trim(strData)
                    '## 2019.03.27 MOD STA --------------------------------------------------------------------------------------------------
                    If .mintTAXKUBN = 0 Or .mintTAXKUBN = 1 Or .mintTAXKUBN = 2 Or .mintTAXKUBN = 9 Then
                        '## 2019.03.27 MOD  END --------------------------------------------------------------------------------------------------
                    Else
                        .mintERR = gintERRType
                        .mstrErr = .mstrErr & "," & strKName & "(C)"
                    End If

                Case 23  '個数
                    ' mdecKOSU is the multiplier for the total checks in columns 30 to 35, 62, 64,
                    ' 67 and 68, so it must be stored before those columns to give the intended
                    ' result.
                    .mdecKOSU = Trim(strData)

                Case 24  '売上計(10)
                    ' Columns 24 to 29 are per-unit amounts. Each pairs with a total column six
                    ' places later (24 with 30, 25 with 31, through 29 with 35).
                    .mdecDKIN = Trim(strData)

                Case 25  '売上消費税
                    .mdecDKINS = Trim(strData)

                Case 26  '返品計(16)
                    .mdecUKIN = Trim(strData)

                Case 27  '返品消費税
                    .mdecUKINS = Trim(strData)

                Case 28  '売上対象計
                    .mdecURKIN = Trim(strData)

                Case 29  '売上消費税対象
                    .mdecURKINS = Trim(strData)

                Case 30  '売上計
                    ' The total is checked against quantity times the unit amount from column 24.
                    .mdecDKEI = Trim(strData)
                    '## 2013.01.15 ADD STA --------------------------------------------------------------------------------------------------
                    If intChk = 1 Then
                        ' Worked case: KOSU 3 and DKIN 150 need DKEI 450; a CSV value of 449 or
                        ' 450.5 marks the row, because the comparison is exact with no rounding
                        ' tolerance.
                        If Not .mdecKOSU * .mdecDKIN = .mdecDKEI Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strKName & "(C)"
                        End If
                    End If
                    '## 2013.01.15 ADD END --------------------------------------------------------------------------------------------------

                Case 31  '売上消費税計
                    ' Checked against KOSU times the unit tax from column 25.
                    .mdecDKEIS = Trim(strData)
                    '## 2013.01.15 ADD STA --------------------------------------------------------------------------------------------------
                    If intChk = 1 Then
                        If Not .mdecKOSU * .mdecDKINS = .mdecDKEIS Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strKName & "(C)"
                        End If
                    End If
                    '## 2013.01.15 ADD END --------------------------------------------------------------------------------------------------

                Case 32  '返品計
                    ' Checked against KOSU times the unit amount from column 26.
                    .mdecUKEI = Trim(strData)
                    '## 2013.01.15 ADD STA --------------------------------------------------------------------------------------------------
                    If intChk = 1 Then
                        If Not .mdecKOSU * .mdecUKIN = .mdecUKEI Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strKName & "(C)"
                        End If
                    End If
                    '## 2013.01.15 ADD END --------------------------------------------------------------------------------------------------

                Case 33  '返品消費税計
                    .mdecUKEIS = Trim(strData)
                    '## 2013.01.15 ADD STA --------------------------------------------------------------------------------------------------
                    If intChk = 1 Then
                        If Not .mdecKOSU * .mdecUKINS = .mdecUKEIS Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strKName & "(C)"
                        End If
                    End If
                    '## 2013.01.15 ADD END --------------------------------------------------------------------------------------------------

                Case 34  '売上対象計(22)
                    ' Checked against KOSU times column 28; column 35 below uses column 29 in the
                    ' same way.
                    .mdecURKEI = Trim(strData)
                    '## 2013.01.15 ADD STA --------------------------------------------------------------------------------------------------
                    If intChk = 1 Then
                        If Not .mdecKOSU * .mdecURKIN = .mdecURKEI Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strKName & "(C)"
                        End If
                    End If
                    '## 2013.01.15 ADD END --------------------------------------------------------------------------------------------------

                Case 35  '売上消費税対象計
                    .mdecURKEIS = Trim(strData)
                    '## 2013.01.15 ADD STA --------------------------------------------------------------------------------------------------
                    If intChk = 1 Then
                        If Not .mdecKOSU * .mdecURKINS = .mdecURKEIS Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strKName & "(C)"
                        End If
                    End If
                    '## 2013.01.15 ADD END --------------------------------------------------------------------------------------------------

                Case 36  'ネバ区分
                    ' The nebiki kubun is read later by columns 37 to 39, so it must be stored
                    ' before them.
                    .mintNKUBN = Trim(strData)
                    ' Only the upper limit is tested here: 9 passes and 10 fails.
                    If .mintNKUBN > 9 Then
                        .mintERR = gintERRType
                        .mstrErr = .mstrErr & "," & strKName & "(C)"
                    End If

                Case 37 'ネバ引
                    .mdecNEBK = Trim(strData)
                    ' A zero amount is accepted under any nebiki kubun; only a non-zero amount is
                    ' tied to the kubun.
                    If .mdecNEBK = 0 Then
                    Else
                        ' Worked case: NEBK 100 with NKUBN 4 marks the row, while the same amount
                        ' with NKUBN 6 passes. Column 38 below applies the same rule.
                        Select Case .mintNKUBN
                            Case 1, 2, 3, 6
                            Case Else
                                .mintERR = gintERRType
                                .mstrErr = .mstrErr & "," & strKName & "(C)"
                        End Select
                    End If

                Case 38 'ネバ引消費税
                    .mdecNEBKS = Trim(strData)
                    If .mdecNEBKS = 0 Then

                    Else
                        Select Case .mintNKUBN
                            Case 1, 2, 3, 6
                            Case Else
                                .mintERR = gintERRType
                                .mstrErr = .mstrErr & "," & strKName & "(C)"
                        End Select
                    End If

                Case 39 '正引案分
                    .mdecSKEIANBN = Trim(strData)
                    ' Unlike columns 37 and 38, this rule does not look at the amount: whenever
                    ' column 39 is present, any NKUBN other than 6 marks the row, even when the
                    ' value is 0.
                    Select Case .mintNKUBN
                        Case 6

                        Case Else
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strKName & "(C)"
                    End Select

                Case 40 '混売案分
                    .mdecMIXANBN = Trim(strData)
                    ' This reads the kubun from column 5: the column is accepted only when that
                    ' kubun is 3, whatever the amount.
                    Select Case .mintKUBN
                        Case 3
                        Case Else
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strKName & "(C)"
                    End Select

                Case 41 '消費税案分
                    ' The tax share and the two line counts below are stored without checks.
                    .mdecTAXANBN = Trim(strData)

                Case 42 '帯広店行数(13)
                    .mintKYKSO = Trim(strData)

                Case 43 '帯広店行数(15)
                    .mintKYKSO1 = Trim(strData)

                Case 44  '処理時間
                    .mintUTIME = Trim(strData)
                    '## 2013.01.15 ADD STA --------------------------------------------------------------------------------------------------
                    If intChk = 1 Then
                        ' Only the upper limit is tested, and only when intChk is 1: 235959 passes
                        ' and 240000 marks the row with "(DATE)".
                        If .mintUTIME > 235959 Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strKName & "(DATE)"
                        End If
                    End If
                    '## 2013.01.15 ADD END --------------------------------------------------------------------------------------------------

                Case 53  'ﾒｰｶｰ品番
                    ' The maker part number is kept as trimmed text, with no check.
                    .mstrHINBAN = Trim(strData)

                Case 54  '商品分類２
                    '--------------------------------------------------------------------------
                    .mintCOLONO = Trim(strData)
                    '## 2013.01.15 ADD STA --------------------------------------------------------------------------------------------------
                    If intChk = 1 Then
                        ' FncSName_Check takes a fixed first argument for each column: 8 here, 6
                        ' for column 55 and 3 for column 56.
                        If FncSName_Check(8, .mintCOLONO) = False Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strKName & "(" & .mintCOLONO & ")"
                        End If
                    End If
                    '## 2013.01.15 ADD END --------------------------------------------------------------------------------------------------

                Case 55  '商品分類５
                    .mintSIZENO = Trim(strData)
                    '## 2013.01.15 ADD STA --------------------------------------------------------------------------------------------------
                    If intChk = 1 Then
                        ' The same check as column 54, with the first argument 6.
                        If FncSName_Check(6, .mintSIZENO) = False Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strKName & "(" & .mintSIZENO & ")"
                        End If
                    End If
                    '## 2013.01.15 ADD END --------------------------------------------------------------------------------------------------

                Case 56  '商品分類１
                    .mintKISETU = Trim(strData)
                    '## 2013.01.15 ADD STA --------------------------------------------------------------------------------------------------
                    If intChk = 1 Then
                        ' The same check as column 54, with the first argument 3.
                        If FncSName_Check(3, .mintKISETU) = False Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strKName & "(" & .mintKISETU & ")"
                        End If
                    End If
                    '## 2013.01.15 ADD END --------------------------------------------------------------------------------------------------

                Case 57  '商品分類３
                    ' Columns 57 and 58 are stored as trimmed text with no check.
                    .mstrCOLOR = Trim(strData)

                Case 58  '商品分類４
                    .mstrSSIZE = Trim(strData)

                Case 60  '物産_上代
                    ' Column 60 is stored only; columns 61 and 63 are the unit values for the
                    ' totals in 62 and 64.
                    .mdecBUDUMI_P = Trim(strData)

                Case 61  '物産_金額
                    .mdecBUDUMI_PKIN = Trim(strData)

                Case 62  '物産_計
                    .mdecBUDUMI_PKEI = Trim(strData)
                    '## 2013.01.15 ADD STA --------------------------------------------------------------------------------------------------
                    If intChk = 1 Then
                        ' Worked case: KOSU 2 and BUDUMI_PKIN 500 need BUDUMI_PKEI 1000; any other
                        ' value marks the row.
                        If Not .mdecKOSU * .mdecBUDUMI_PKIN = .mdecBUDUMI_PKEI Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strKName & "(C)"
                        End If
                    End If
                    '## 2013.01.15 ADD END --------------------------------------------------------------------------------------------------

                Case 63  '物産_金額消費税
                    .mdecBUDUMI_KIN = Trim(strData)

                Case 64  '物産_消費税計
                    .mdecBUDUMI_KEI = Trim(strData)
                    '## 2013.01.15 ADD STA --------------------------------------------------------------------------------------------------
                    If intChk = 1 Then
                        ' The same exact-product rule, pairing column 64 with the unit tax in
                        ' column 63.
                        If Not .mdecKOSU * .mdecBUDUMI_KIN = .mdecBUDUMI_KEI Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strKName & "(C)"
                        End If
                    End If
                    '## 2013.01.15 ADD END --------------------------------------------------------------------------------------------------

                Case 65 'SDシール_上代
                    ' The SD seal columns follow the same pairing: 65 is the unit for the total in
                    ' 67, and 66 is the unit for 68.
                    .mdecSDKIN = Trim(strData)

                Case 66 'SDシール_金額
                    .mdecSDKINS = Trim(strData)

                Case 67 'SDシール_計
                    .mdecSDKEI = Trim(strData)
                    '## 2013.01.15 ADD STA --------------------------------------------------------------------------------------------------
                    If intChk = 1 Then
                        ' Checked against KOSU times the unit amount from column 65.
                        If Not .mdecKOSU * .mdecSDKIN = .mdecSDKEI Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strKName & "(C)"
                        End If
                    End If
                    '## 2013.01.15 ADD END --------------------------------------------------------------------------------------------------

                Case 68 'SDシール_金額消費税
                    .mdecSDKEIS = Trim(strData)
                    '## 2013.01.15 ADD STA --------------------------------------------------------------------------------------------------
                    If intChk = 1 Then
                        ' Checked against KOSU times the unit value from column 66.
                        If Not .mdecKOSU * .mdecSDKINS = .mdecSDKEIS Then
                            .mintERR = gintERRType
                            .mstrErr = .mstrErr & "," & strKName & "(C)"
                        End If
                    End If

                    '## 2013.01.15 ADD STA --------------------------------------------------------------------------------------------------
                Case 90 'エラーフラグ
                    ' The CSV text is ignored: whenever column 90 is present, the row is marked
                    ' with gintERRType.
                    .mintERR = gintERRType

                Case 91 'エラー内容
                    ' The raw text is added without trimming and without a name label, after the
                    ' same leading comma as other entries.
                    .mstrErr = .mstrErr & "," & strData

                Case 92 '更新キー
                    ' Whenever column 92 is present, the row is set to the fixed code 9, whatever
                    ' the data says.
                    .mintERR = 9
                    '## 2013.01.15 ADD END --------------------------------------------------------------------------------------------------

                Case 101  '数量
                    ' Columns 101 to 110 fill mdecKEI1 to mdecKEI10 in order, with no checks.
                    .mdecKEI1 = Trim(strData)
                Case 102
                    .mdecKEI2 = Trim(strData)
                Case 103
                    .mdecKEI3 = Trim(strData)
                Case 104
                    .mdecKEI4 = Trim(strData)
                Case 105
                    .mdecKEI5 = Trim(strData)
                Case 106
                    .mdecKEI6 = Trim(strData)
                Case 107
                    .mdecKEI7 = Trim(strData)
                Case 108
                    .mdecKEI8 = Trim(strData)
                Case 109
                    .mdecKEI9 = Trim(strData)
                Case 110
                    .mdecKEI10 = Trim(strData)
            End Select
            ' bolReturn is never changed in this function, so the result is True; callers learn
            ' the outcome from mintERR and mstrErr on the record.
            Return bolReturn
        End With

    End Function
#End Region


End Class
