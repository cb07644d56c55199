Imports System.IO

'*******************************************************************************
' H0591MHA 売上CSV取込　共通モジュール（グローバル変数・共通関数・起動）
'*******************************************************************************
Public Module modH0591MHA

    '-------------------------------------------------------------------------------
    ' 構造体
    '-------------------------------------------------------------------------------
    '定義体の項目（0～203）
    Public Structure 項目Data
        ''' <summary>
        ''' For entry 202, SubOK_FIle_Delete takes strDummy as the backup folder, strName as the
        ''' file-name prefix and intFlag as the number of days to keep.
        ''' </summary>
        Dim strDummy As String
        Dim strName As String
        Dim intFlag As Integer
        Dim intColam As Integer
        Dim intCheck As Integer
        Dim intNumeric As Integer
        Dim intZero As Integer
        Dim intByte As Integer
        Dim intNull As Integer
    End Structure

    '帳票ヘッダー
    Public Structure 帳票ヘッダー項目Data
        ''' <summary>
        ''' The error report in mFrmRptPrint reads only the first nine names, from element 0, as its
        ''' column headings.
        ''' </summary>
        Dim mstrHeaderNm1, mstrHeaderNm2, mstrHeaderNm3, mstrHeaderNm4, mstrHeaderNm5 As String
        Dim mstrHeaderNm6, mstrHeaderNm7, mstrHeaderNm8, mstrHeaderNm9, mstrHeaderNm10 As String
        Dim mstrHeaderNm11, mstrHeaderNm12, mstrHeaderNm13, mstrHeaderNm14, mstrHeaderNm15 As String
        Dim mstrHeaderNm16, mstrHeaderNm17, mstrHeaderNm18, mstrHeaderNm19, mstrHeaderNm20 As String
        Dim mstrHeaderNm21, mstrHeaderNm22, mstrHeaderNm23, mstrHeaderNm24, mstrHeaderNm25 As String
        Dim mstrHeaderNm26, mstrHeaderNm27, mstrHeaderNm28, mstrHeaderNm29, mstrHeaderNm30 As String
    End Structure

    'コマンド引数
    Public Structure CommandData
        Dim mstrConnand As String
    End Structure

    '取込行
    Public Structure URTZ
        ''' <summary>
        ''' Zero means the row passed. mFrmRptPrint lists every row with a nonzero value, labelling
        ''' 9 as 未処理エラー and any other value as 処理エラー, and prints mstrErr without its first
        ''' character.
        ''' </summary>
        Dim mintERR As Integer
        Dim mstrErr As String
        Dim mintLine As Integer
        Dim mintPRSEQ As Integer
        Dim mintSyoriDate As Integer
        Dim mintSyoriTime As Integer
        ''' <summary>
        ''' The error report prints SDATE, TENPO, REGNO, DENP and GYO from this line, together with
        ''' mlngJAN.
        ''' </summary>
        Dim mintSDATE, mintTENPO, mintREGNO, mintKUBN, mintDDATE, mintDENP, mintGYO As Integer
        Dim mlngKYAKU, mlngCCD, mlngTANTO, mlngJAN As Long
        Dim mintSIIRE, mintMAKER, mintBUMON, mintMIX, mintITAK, mintTOKUBAI, mintTAXKUBN As Integer
        Dim mdecKOSU, mdecDKIN, mdecDKINS, mdecUKIN, mdecUKINS, mdecURKIN, mdecURKINS As Decimal
        Dim mdecDKEI, mdecDKEIS, mdecUKEI, mdecUKEIS, mdecURKEI, mdecURKEIS As Decimal
        Dim mintNKUBN As Integer
        Dim mdecNEBK, mdecNEBKS, mdecSKEIANBN, mdecMIXANBN, mdecTAXANBN As Decimal
        Dim mintKYKSO, mintKYKSO1, mintUTIME, mintZKOSIN As Integer
        Dim mstrHINBAN, mstrCOLOR, mstrSSIZE As String
        Dim mintCOLONO, mintSIZENO, mintKISETU As Integer
        Dim mdecBUDUMI_P, mdecBUDUMI_PKIN, mdecBUDUMI_PKEI, mdecBUDUMI_KIN, mdecBUDUMI_KEI As Decimal
        Dim mdecSDKIN, mdecSDKINS, mdecSDKEI, mdecSDKEIS As Decimal
        Dim mdecKEI1, mdecKEI2, mdecKEI3, mdecKEI4, mdecKEI5, mdecKEI6, mdecKEI7, mdecKEI8, mdecKEI9, mdecKEI10 As Decimal
    End Structure

    '-------------------------------------------------------------------------------
    ' プログラム
    '-------------------------------------------------------------------------------
    Public gstrPGMID As String = "H0591MHA"
    Public gstrVER As String
    Public gstrAPL_PATH As String
    Public gHeaderTitle As String
    Public gstrH0591MHATitle As String
    Public gstr種別 As String
    Public gblnAutoRun As Boolean
    ''' <summary>
    ''' mFrmRptPrint reads this when it loads. 1 shows the report, 2 prints it and 3 writes a PDF;
    ''' any other value builds the report and then does nothing with it.
    ''' </summary>
    Public gintPrintType As Integer
    ''' <summary>
    ''' mFrmRptPrint falls back to gstrIniプリンター when this is empty. It also falls back when this is
    ''' Nothing, because VB compares Nothing as equal to "".
    ''' </summary>
    Public gstrPrinterNm As String

    '画面の色（ファンクションキー）
    Public gcolBフリー As Color = Color.LightSkyBlue
    Public gcolFフリー As Color = Color.Black
    Public gcolB新規 As Color = Color.LightGreen
    Public gcolF新規 As Color = Color.Black
    Public gcolB変更 As Color = Color.Khaki
    Public gcolF変更 As Color = Color.Black
    Public gcolB削除 As Color = Color.LightSalmon
    Public gcolF削除 As Color = Color.Black
    Public gcolB印字 As Color = Color.Plum
    Public gcolF印字 As Color = Color.Black

    '初期設定
    Public gintIni会社, gintIni店舗, gintIni端末, gintInt複数起動 As Integer
    Public gstrIni名称, gstrIni端末名称, gstrIniオラクル As String
    Public glngIni担当者 As Long
    Public gstrIniCSV_READ_PATH, gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH, gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH, gstrIniPDF_PATH, gstrIniLOG_PATH, gstrIniLOG As String
    Public gintIni端末Level, gintIni担当Level, gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord, gintIniPrintNo, gintIni検索, gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    Public gintIni週開始曜日, gintIni下代表示, gintIniTotalPage, gintIni履歴実行 As Integer

    'システム
    Public gintSTART_Date, gintSTART_Time As Integer
    Public gintLockDate, gintLockDateEnd As Integer
    Public gblnEnableLockDate_SDate, gblnEnableLockDate_DDate As Boolean
    Public gintURDENGYO As Integer
    Public gintRound歩積_原価 As Integer

    '定義体
    Public gudt項目Data(203) As 項目Data
    ''' <summary>
    ''' The array has a single element, and its readers use index 0.
    ''' </summary>
    Public gudt帳票ヘッダー項目Data(0) As 帳票ヘッダー項目Data
    Public gudtCommandData(5) As CommandData
    Public gint1LineFlag, gint2LineFlag As Integer
    Public gintMax_URTZMcolam, gintMax_URTZTcolam As Integer

    'ファイル
    Public gstrReadFile, gstrOKFile, gstrNGFile, gstrCSV_File_Name As String
    Public Fs_READ, Fs_OK, Fs_NG As FileStream
    Public gblnRead_File_Lock, gblnOK_File_Lock, gblnNG_File_Lock As Boolean

    '読込・実行
    Public gudtURTZ(0) As URTZ
    Public gintRead_Max As Integer
    Public gintERRType As Integer
    Public gintOK_Co, gintOKNG_Co, gintNG_Co As Integer
    Public gintWrite_Co, gintTouroku_Co As Integer
    Public gintUrtzM_Co, gintUrtzT_Co, gintUrtzM_Max, gintUrtzT_Max As Integer
    Public gintBack_SDATE, gintBack_TENPO, gintBack_REGNO, gintBack_KUBN, gintBack_DENP As Integer
    Public gintData_SDATE, gintData_TENPO, gintData_REGNO, gintData_KUBN, gintData_DENP As Integer
    Public gdecKOSU, gdecURKEIS, gdecNEBK, gdecSTAX_ALL, gdecUTAX_ALL, gdecHTAX_ALL, gdecSTAX, gdecUTAX As Decimal
    Public gintTenpo() As Integer
    Public gintTenpo_max As Integer

    'マスタ一覧（キー列は画面が作成）
    Public gdtbTenpo As New DataTable
    Public gdtbBumon As New DataTable
    Public gdtbMaker As New DataTable
    Public gdtbClass As New DataTable
    Public gdtbSiire As New DataTable
    Public gdtbHinban As New DataTable
    Public gdtbTanto As New DataTable
    Public gdtbSname As New DataTable
    Public gdtbRegMF As New DataTable
    Public gdtbMixMT As New DataTable
    Public gdtbDenpErr As New DataTable
    Public gdtbGyoErr As New DataTable

    '共通クラス
    Public gobjCommDB As New clsCommDB.mclsCommDB
    Public gobjTenpo As New clsTENPO.mclsTENPO
    Public gobjBumon As New clsBUMON.mclsBUMON
    Public gobjTanto As New clsTANTO.mclsTANTO
    Public gobjSiire As New clsSIIRE.mclsSIIRE
    Public gobjSystm As New clsSYSTM.mclsSYSTM
    Public gobjMaker As New clsMAKER.mclsMAKER
    Public gobjClass As New clsCLASS.mclsCLASS
    Public gobjHinban As New clsHINBAN.mclsHINBAN
    Public gobjSname As New clsSNAME.mclsSNAME
    Public gobjSyohn As New clsSYOHN.mclsSYOHN
    Public gobjTaxMF As New clsTAXMF.mclsTAXMF
    Public gobjRegMF As New clsREGMF.mclsREGMF
    Public gobjKMF As New clsKMF.mclsKMF
    Public gobjMIXMT As New clsMIXMT.mclsMIXMT
    Public gobjJan As New clsJAN.mclsJAN
    Public gobj共通TAX As New cls共通TAX.mcls共通TAX
    Public gobjURTZ As New clsURTZ.mclsURTZ
    Public gobjURTZ配列 As New clsURTZ.mclsURTZ配列
    Public gobjPassWord As New frmPassWord.mfrmPassWord
    Public gFrm店舗選択 As New frm店舗選択.mfrm店舗選択

    '端数処理 intType 0:四捨五入 1:切捨て 2:切上げ（小数 intKeta 桁）
    Public Function fncRound(ByVal decData As Decimal, ByVal intKeta As Integer, ByVal intType As Integer) As Decimal
        ' This delegates to the shared fncRound in cls共通TAX, so the rounding rules live there.
        Return cls共通TAX.mcls共通TAX.fncRound(decData, intKeta, intType)
    End Function

    '部門の税番号で税込額を求める（intKubn 2:非課税はそのまま）
    Public Function fncGet税込額2(ByVal decData As Decimal, ByVal intKubn As Integer, ByVal intBumon As Integer) As Decimal
        ' Tax category 2 (non-taxable) skips every lookup and returns the amount unchanged.
        If intKubn = 2 Then Return decData
        With gobjBumon
            ' gobjBumon is a shared global, so its buffer is cleared before the key is set. If the
            ' department lookup fails, tax number 1 is used instead.
            .sub部門_Clear_All()
            .mudtBUMON(0).mintKAISYA = gintIni会社
            .mudtBUMON(0).mintCD = intBumon
            gobjTaxMF.mintCD = If(.fnc部門_get(), .mudtBUMON(0).mintTAXNO, 1)
        End With
        gobjTaxMF.mintKAISYA = gintIni会社
        ' If the tax master row cannot be read, the amount is returned with no tax added.
        If gobjTaxMF.fncTAXMF_Check() = False Then Return decData
        With gobj共通TAX
            .mintInKeta = 0
            .mintInType = 0
            ' A zero mintZDATE, or one later than the system date, selects mdecRITU1; otherwise
            ' mdecRITU2 applies, so mintZDATE marks when the second rate takes effect. CInt rounds
            ' a fractional rate to a whole number using banker's rounding, so 8.5 becomes 8.
            .mintTAX = CInt(If(gobjTaxMF.mintZDATE = 0 Or gobjTaxMF.mintZDATE > gobjCommDB.mintSYSDATE, gobjTaxMF.mdecRITU1, gobjTaxMF.mdecRITU2))
            .mdecTAXOutData = decData
            ' The result is read back from mdecTAXInData after subTAXIN, so all the inputs above
            ' must be set before the call.
            .subTAXIN()
            Return .mdecTAXInData
        End With
    End Function

    '正常（OK）バックアップのうち、定義 202 の日数（Flag）より古いものを削除
    Public Sub SubOK_FIle_Delete()
        Dim strDir As String = gudt項目Data(202).strDummy
        ' A missing, blank or Nothing folder ends the routine and nothing is deleted.
        If Directory.Exists(strDir) = False Then Exit Sub
        ' The cutoff is the date intFlag days before today, in yyyyMMdd form. With intFlag 30, a
        ' file stamped 31 days ago is deleted, while one stamped exactly 30 days ago is kept
        ' because the test below uses strict less-than.
        Dim strLimit As String = Format(Now.AddDays(-gudt項目Data(202).intFlag), "yyyyMMdd")
        For Each strFile As String In Directory.GetFiles(strDir, gudt項目Data(202).strName & "_????????.csv")
            Dim strDate As String = Right(Path.GetFileNameWithoutExtension(strFile), 8)
            ' Both sides are eight-character yyyyMMdd strings, so text comparison matches date
            ' order. IsNumeric skips files whose last eight characters are not numeric.
            If IsNumeric(strDate) AndAlso strDate < strLimit Then
                ' If another process has the file locked, File.Delete throws. That ends the loop,
                ' and any later files are left untouched.
                File.Delete(strFile)
            End If
        Next
    End Sub

    ''' <summary>
    ''' This is the entry point; it runs the main form mFrmH0591MHA on the message loop until that
    ''' form closes.
    ''' </summary>
    Public Sub Main()
        Application.Run(New mFrmH0591MHA)
    End Sub

End Module
