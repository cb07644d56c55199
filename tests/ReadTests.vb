'検索・読込（F11・F10）：ファイル選択、各列の検査、マスタ検査、伝票・行の採番と重複
Imports H0591MHA

''' <summary>
''' xUnit runs tests in the same collection one at a time. The screen tests depend on this because
''' they share the form runner, the work folder, the database and the global gudtURTZ results.
''' </summary>
<Collection("画面")>
Public Class ReadTests
    Public Const mstrHead As String = "店舗,処理日付,時刻,伝票,行,レジ,区分,JAN,予備,部門,数量,売価税込,原価税込,売価合計税込,担当者,カード"
    Public Const mstrOK1 As String = "1,20261215,101500,5001,1,1,1,4901234567894,,10,2,110,77,220,1,0"
    Public Const mstrOK2 As String = "1,20261215,101500,5001,2,1,1,4901234567894,,10,1,110,77,110,1,0"

    ''' <summary>
    ''' xUnit builds a new instance for every test, so AppRunner.psb準備 runs before each test in this
    ''' class.
    ''' </summary>
    Public Sub New()
        AppRunner.psb準備()
    End Sub

    'CSV を書き、F11 で選んで F10 で読む
    Public Shared Function pfcRead(ByVal frm As mFrmH0591MHA, ByVal ParamArray strLine() As String) As String
        ' Selection has to come first, because F10 reads the file whose path the F11 dialog
        ' answered with.
        Dim strFile As String = pfc選択(frm, strLine)
        AppRunner.psbKey(frm, 10)
        Return strFile
    End Function

    Public Shared Function pfc選択(ByVal frm As mFrmH0591MHA, ByVal ParamArray strLine() As String) As String
        Dim strFile As String = Path.Combine(AppRunner.gstrWork, "URIAGE.CSV")
        ' The header is always put first, so callers pass only data rows. With no rows, the file
        ' holds just the header.
        File.WriteAllLines(strFile, {mstrHead}.Concat(strLine))
        ' Replaces the shared dialog hook so the F11 file dialog returns OK with the written path
        ' without a user. The hook stays set for any later dialog in the same run.
        clsCommDB.mclsCommDB.gfncShowDialog = Function(dlg)
                                                  dlg.FileName = strFile
                                                  Return DialogResult.OK
                                              End Function
        AppRunner.psbKey(frm, 11)
        Return strFile
    End Function

    Public Shared Function pfcLabel(ByVal frm As mFrmH0591MHA, ByVal strName As String) As String
        ' The label text is trimmed so it can be compared with plain values such as "5".
        Return AppRunner.pfcControl(Of Control)(frm, strName).Text.Trim()
    End Function

    <Fact>
    Public Sub 読込で件数とエラー行が表示されキーが切り替わる()
        Dim strCounts() As String = Nothing
        Dim blnKey() As Boolean = Nothing
        Dim strFile As String = ""
        AppRunner.pfcRun(Sub(frm)
                             ' There are five rows: two good ones, a JAN that differs only in its
                             ' last digit, store 3, and an empty quantity. The run should
                             ' therefore count 5 read, 2 OK and 3 NG.
                             strFile = pfcRead(frm, mstrOK1, mstrOK2,
                                 "1,20261215,102000,5002,1,1,1,4901234567890,,10,1,110,77,110,1,0",
                                 "3,20261215,102000,5003,1,1,1,4901234567894,,10,1,110,77,110,1,0",
                                 "1,20261215,102000,5004,1,1,1,4901234567894,,10,,110,77,110,1,0")
                             strCounts = {pfcLabel(frm, "txtRead_File"), pfcLabel(frm, "lblRead_Co"), pfcLabel(frm, "lblOK_Co"), pfcLabel(frm, "lblNG_CO")}
                             ' The key array is copied inside the run so the state right after F10
                             ' is kept for the assertions.
                             blnKey = CType(AppRunner.pfcFkey(frm).mcntFPintF_FUNC.Clone(), Boolean())
                         End Sub)
        Assert.Equal({strFile, "5", "2", "3"}, strCounts)
        ' After a read, F12 and F5 are expected on and F9 to F11 off.
        Assert.Equal({True, True, False, False, False}, {blnKey(12), blnKey(5), blnKey(9), blnKey(10), blnKey(11)})
        ' Good rows keep mintERR 0, and each failing row gets 9.
        Assert.Equal({0, 0, 9, 9, 9}, {gudtURTZ(1).mintERR, gudtURTZ(2).mintERR, gudtURTZ(3).mintERR, gudtURTZ(4).mintERR, gudtURTZ(5).mintERR})
        Assert.False(File.Exists(Path.Combine(AppRunner.gstrWork, "URIAGE_temp.csv")))
        Assert.Contains("商品(4901234567890)", gudtURTZ(3).mstrErr)
        Assert.Contains("店舗(3)", gudtURTZ(4).mstrErr)
        ' An empty quantity is reported with the code Nu. A non-numeric one gives N instead, as
        ' the column tests show.
        Assert.Contains("数量(Nu)", gudtURTZ(5).mstrErr)
        '商品マスタからの補完と税込からの税抜（部門 10 の税番号 1：10%）
        Assert.Equal({200D, 100D, 220D}, {gudtURTZ(1).mintSIIRE, gudtURTZ(1).mdecURKIN, gudtURTZ(1).mdecURKEIS})
    End Sub

    '税込から税抜（売上売価）と税抜から税込（原価）：端数区分と税率切替日
    <Theory>
    <InlineData(0, 20191001, "93.64", "80.69")>
    <InlineData(1, 20191001, "93.64", "80.68")>
    <InlineData(2, 20191001, "93.63", "80.69")>
    <InlineData(0, 20261216, "95.37", "79.22")>
    Public Sub 消費税の端数処理と税率切替日(intHasu As Integer, intZDate As Integer, strURKIN As String, strSDKINS As String)
        ' The shared masters are changed for this case only. The Finally block restores HASU 0,
        ' ZDATE 20191001 and SDKIN 70 even if the run throws.
        AppRunner.pfcSQL($"UPDATE SYSTM SET HASU = {intHasu}; UPDATE TAXMF SET ZDATE = {intZDate}; UPDATE SYOHN SET SDKIN = 73.35")
        Try
            AppRunner.pfcRun(Sub(frm) pfcRead(frm, "1,20261215,101500,5001,1,1,1,4901234567894,,10,1,103,77,103,1,0"))
        Finally
            AppRunner.pfcSQL("UPDATE SYSTM SET HASU = 0; UPDATE TAXMF SET ZDATE = 20191001; UPDATE SYOHN SET SDKIN = 70")
        End Try
        ' The tax in 103 at 10% is 103×10/110 = 9.3636…. Rounding (0) and truncation (1) both
        ' leave 93.64, while rounding up (2) leaves 93.63. Cost 73.35×1.1 = 80.685 becomes 80.69,
        ' 80.68 and 80.69 for the same three cases. With ZDATE after the sale date 20261215, the
        ' expected values fit 8%: 103/1.08 = 95.37 and 73.35×1.08 = 79.218 → 79.22.
        Assert.Equal({CDec(strURKIN), CDec(strSDKINS)}, {gudtURTZ(1).mdecURKIN, gudtURTZ(1).mdecSDKINS})
    End Sub

    'マスタ検査：店舗・レジ・部門・商品（JAN のチェックデジットと商品マスタ）
    <Theory>
    <InlineData("1,20261215,101500,5001,1,9,1,4901234567894,,10,1,110,77,110,1,0", "レジ(9)")>
    <InlineData("1,20261215,101500,5001,1,1,1,4901234567894,,11,1,110,77,110,1,0", "部門(11)")>
    <InlineData("1,20261215,101500,5001,1,1,1,4900000000009,,10,1,110,77,110,1,0", "商品(4900000000009)")>
    <InlineData("1,20261215,101500,5001,1,1,1,4901234567894,,10,2,110,77,230,1,0", "売上売価合計税込(C)")>
    <InlineData("1,20261215,101500,5001,1,1,5,4901234567894,,10,1,110,77,110,1,0", "区分(C)")>
    <InlineData("1,20261215,101500,5001,1,1,1,4901234567894,,10,1,11x,77,110,1,0", "売上売価税込(N)")>
    <InlineData("1,20261215,101500,5001,1,1,1,4901234567894,,10,0,110,77,0,1,0", "数量(Z)")>
    <InlineData("1,20261215,101500,5001,1,123456,1,4901234567894,,10,1,110,77,110,1,0", "レジ(B)")>
    Public Sub 列とマスタの検査でエラーになる(strLine As String, strErr As String)
        ' In the cases above, register 9, department 11 and the unknown JAN fail the master
        ' checks. Total 230 ≠ 2×110 and class 5 give C, 11x gives N, quantity 0 gives Z, and a
        ' six-digit register gives B.
        AppRunner.pfcRun(Sub(frm) pfcRead(frm, strLine))
        ' The message is matched as a substring, since one row can carry several messages, as in
        ' "店舗(3),レジ(1)".
        Assert.NotEqual(0, gudtURTZ(1).mintERR)
        Assert.Contains(strErr, gudtURTZ(1).mstrErr)
    End Sub

    '伝票の重複：ファイル内と登録済み（URTZM）
    <Fact>
    Public Sub 伝票の重複はファイル内と登録済みの両方で見つかる()
        ' Slip 7001 is registered for store 1, register 1 on the sale date, so a file row with
        ' that slip is an external duplicate.
        AppRunner.pfcSQL("INSERT INTO URTZM (KAISYA, SDATE, TENPO, REGNO, KYAKU, DENP, GYO, TANTO) VALUES (1, 20261215, 1, 1, 0, 7001, 1, 1)")
        AppRunner.pfcRun(Sub(frm) pfcRead(frm, mstrOK1, "1,20261215,101500,5002,1,1,1,4901234567894,,10,1,110,77,110,1,0",
                                           mstrOK2, "1,20261215,101500,7001,1,1,1,4901234567894,,10,1,110,77,110,1,0"))
        Assert.Equal({0, 0, 9, 9}, {gudtURTZ(1).mintERR, gudtURTZ(2).mintERR, gudtURTZ(3).mintERR, gudtURTZ(4).mintERR})
        Assert.Contains("(内部伝票重複エラー)", gudtURTZ(3).mstrErr)
        Assert.Contains("(外部伝票重複エラー)", gudtURTZ(4).mstrErr)
    End Sub

    'ヘッダー行（行 999）は伝票を締める：直前の明細と同じ伝票なら重複でなく、登録済みの伝票なら重複、次の伝票は正常
    <Fact>
    Public Sub ヘッダー行は伝票を締め次の伝票に重複を持ち越さない()
        AppRunner.pfcSQL("INSERT INTO URTZM (KAISYA, SDATE, TENPO, REGNO, KYAKU, DENP, GYO, TANTO) VALUES (1, 20261215, 1, 1, 0, 7001, 1, 1)")
        AppRunner.pfcRun(Sub(frm) pfcRead(frm, mstrOK1, mstrOK1.Replace(",5001,1,", ",5001,999,"), mstrOK1.Replace(",5001,1,", ",7001,999,"),
                                           mstrOK1.Replace(",5001,", ",5002,"), mstrOK2.Replace(",5001,", ",5002,")))
        Assert.Equal({0, 0, 9, 0, 0}, {gudtURTZ(1).mintERR, gudtURTZ(2).mintERR, gudtURTZ(3).mintERR, gudtURTZ(4).mintERR, gudtURTZ(5).mintERR})
        Assert.Contains("(外部伝票重複エラー)", gudtURTZ(3).mstrErr)
    End Sub

    '定義を変えた列の検査：数値種別 2 の数量に文字、区分 3（混売）とミックス按分
    <Theory>
    <InlineData("数量,0001,011,00000,001", "数量,0001,011,00000,002", "1,20261215,101500,5001,1,1,1,4901234567894,,10,x,110,77,110,1,0", 9, ",数量(N)")>
    <InlineData("ミックス按分,0000,000", "ミックス按分,0001,009", "1,20261215,101500,5001,1,1,3,4901234567894,5,10,1,110,77,110,1,0", 0, "")>
    Public Sub 定義を変えた列の検査(strFrom As String, strTo As String, strLine As String, intERR As Integer, strErr As String)
        AppRunner.psb定義(strFrom, strTo)
        AppRunner.pfcRun(Sub(frm) pfcRead(frm, strLine))
        Assert.Equal(intERR, gudtURTZ(1).mintERR)
        ' Appending "" turns a Nothing error text into "", so StartsWith can also check a row with
        ' no error. An empty expectation matches any text.
        Assert.StartsWith(strErr, gudtURTZ(1).mstrErr & "")
    End Sub

    '部門売り（JAN 0）：素原価は売価合計税込から部門の原価率で出し、税は行の部門と税区分（2：税なし）で扱う
    <Fact>
    Public Sub 部門売りの原価は行の部門と税区分で出す()
        AppRunner.psb定義("売上売価税込,0001", "売上売価税込,0000", "売価合計税込,0000,000,00001", "売価合計税込,0001,012,00000",
                          "売上売価合計税込,0001,014,00001", "売上売価合計税込,0001,014,00000", "税区分,0000,000", "税区分,0001,009")
        ' This row has JAN 0, tax class 2, an empty cost, quantity 2 and an incl-tax total of 220.
        ' Both expected costs are 77, which is 35% of 220, and they are equal, so no tax is added
        ' for class 2.
        AppRunner.pfcRun(Sub(frm) pfcRead(frm, "1,20261215,101500,5001,1,1,1,0,2,10,2,220,,220,1,0"))
        Assert.Equal({77D, 77D}, {gudtURTZ(1).mdecSDKIN, gudtURTZ(1).mdecSDKINS})
    End Sub

    '１行目が１列だけ（表題の行）のファイルも読める
    <Fact>
    Public Sub 一列だけの一行目があるファイルも読める()
        Dim strCount As String = Nothing
        AppRunner.pfcRun(Sub(frm)
                             ' pfc選択 first writes a header-only file and answers the dialog with
                             ' its path. The file is then overwritten with a one-column title line
                             ' and one good row before F10 reads it.
                             File.WriteAllLines(pfc選択(frm), {"売上データ", mstrOK1})
                             AppRunner.psbKey(frm, 10)
                             strCount = pfcLabel(frm, "lblOK_Co")
                         End Sub)
        Assert.Equal("1", strCount)
    End Sub

    '採番：伝票行数（URDENGYO 4 → 2 行）を超えると新しい伝票
    <Fact>
    Public Sub 伝票行数を超える行は新しい伝票番号になる()
        AppRunner.pfcSQL("UPDATE SYSTM SET URDENGYO = 4")
        AppRunner.psb定義("伝票番号,0001", "伝票番号,0000", "行番号,0001", "行番号,0000")
        AppRunner.pfcRun(Sub(frm) pfcRead(frm, mstrOK1, mstrOK2, mstrOK2))
        AppRunner.psb定義()
        Assert.Equal(gudtURTZ(1).mintDENP, gudtURTZ(2).mintDENP)
        Assert.NotEqual(gudtURTZ(2).mintDENP, gudtURTZ(3).mintDENP)
        Assert.Equal({1, 2, 1}, {gudtURTZ(1).mintGYO, gudtURTZ(2).mintGYO, gudtURTZ(3).mintGYO})
        Assert.Equal({0, 999, 999}, {gudtURTZ(1).mintLine, gudtURTZ(2).mintLine, gudtURTZ(3).mintLine})
    End Sub

    '読込の拒否：ロック日以前の日付、ロックなし（0）で日付の読めない空行、ファイルなし
    <Theory>
    <InlineData(20261130, "1,20261130,101500,5001,1,1,1,4901234567894,,10,1,110,77,110,1,0", "売上ロック日 ")>
    <InlineData(0, "", "売上ロック日  ～ ")>
    <InlineData(20261130, Nothing, "処理対象はありませんでした。")>
    Public Sub 読込が拒否されると画面が初期化される(intLock As Integer, strLine As String, strLog As String)
        AppRunner.pfcSQL($"UPDATE SYSTM SET URILOCK = {intLock}")
        Dim strLogDir As String = Path.Combine(AppRunner.gstrWork, "LOG")
        ' The log folder is removed first so that Single finds exactly the log written by this
        ' run.
        If Directory.Exists(strLogDir) Then Directory.Delete(strLogDir, True)
        Dim strCount As String = Nothing
        AppRunner.pfcRun(Sub(frm)
                             ' When strLine is Nothing, a valid row is written so the selection
                             ' succeeds. That file is then deleted so F10 finds no file.
                             Dim strFile As String = pfc選択(frm, If(strLine, mstrOK1))
                             If strLine Is Nothing Then File.Delete(strFile)
                             AppRunner.psbKey(frm, 10)
                             strCount = pfcLabel(frm, "lblRead_Co")
                         End Sub)
        ' An empty read count shows the screen was reset instead of showing results.
        Assert.Equal("", strCount)
        Assert.Contains(strLog, File.ReadAllText(Directory.GetFiles(strLogDir).Single()))
    End Sub
End Class
