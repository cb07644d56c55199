'起動：設定・DB・ロック日・担当者・ファンクションキー
Imports H0591MHA

<Collection("画面")>
Public Class StartTests

    Public Sub New()
        AppRunner.psb準備()
    End Sub

    <Fact>
    Public Sub 起動するとヘッダーと１頁目のキーが表示される()
        Dim strHead() As String = Nothing
        Dim blnKey() As Boolean = Nothing
        AppRunner.pfcRun(Sub(frm)
                             ' The header and key arrays are copied inside the run so they are
                             ' still available after it ends.
                             strHead = CType(AppRunner.pfcHead(frm).mcntHP_NAME.Clone(), String())
                             blnKey = CType(AppRunner.pfcFkey(frm).mcntFPintF_FUNC.Clone(), Boolean())
                         End Sub)
        Assert.Equal({"1", "1", "1", "山田太郎"}, {strHead(4), strHead(6), strHead(8), strHead(9)})
        Assert.Equal("H0591MHA", strHead(1))
        ' Right after start, F1, F9, F10, F11 and F21 are expected on, and F3, F5 and F12 off.
        Assert.Equal({True, True, True, True, True}, {blnKey(1), blnKey(9), blnKey(10), blnKey(11), blnKey(21)})
        Assert.Equal({False, False, False}, {blnKey(3), blnKey(5), blnKey(12)})
        ' Starting must leave the settings XML under the INI folder.
        Assert.True(File.Exists(Path.Combine(AppRunner.gstrAppDir, "INI", "H0591MHA_売上CSV取込.xml")))
    End Sub

    <Theory>
    <InlineData(20230131, 0, 20230228, 98)>
    <InlineData(20230115, 10, 20230131, 8)>
    <InlineData(0, 10, 0, 8)>
    Public Sub ロック日の月末と伝票行数(intLock As Integer, intGyo As Integer, intLockEnd As Integer, intURDENGYO As Integer)
        ' The cases are: lock 20230131 gives 20230228, 20230115 gives 20230131, and 0 stays 0.
        ' URDENGYO 0 gives 98, and 10 gives 8.
        AppRunner.pfcSQL($"UPDATE SYSTM SET URILOCK = {intLock}, URDENGYO = {intGyo}")
        ' The value is reset so the 0 case cannot pass on a value left by an earlier test.
        gintLockDateEnd = 0
        AppRunner.pfcRun(Sub(frm) Return)
        Assert.Equal(intLockEnd, gintLockDateEnd)
        Assert.Equal(intURDENGYO, gintURDENGYO)
    End Sub

    <Fact>
    Public Sub 未登録の担当者は検索が開き選んだ担当者で終了時に保存される()
        ' Person code 00099 is not registered, so start is expected to open the person search.
        AppRunner.psb初期設定("Xml担当者=00099")
        Dim strName As String = Nothing
        Dim lstDialog = AppRunner.pfcRun(Sub(frm) strName = AppRunner.pfcHead(frm).mcntHP_NAME(9),
                                          Function(f)
                                              Dim m = TryCast(f, frmMASTER_GET.mfrmMASTER_GET)
                                              If m Is Nothing Then Return False
                                              ' The handler answers the search as if code 1 had
                                              ' been picked and confirmed.
                                              m.mlngOutCD = 1 : m.mblnOutFlag = True
                                              Return False
                                          End Function)
        Assert.Contains("担当者検索", lstDialog)
        Assert.Equal("山田太郎", strName)
        ' The settings file is read as Shift_JIS and must hold the chosen code, padded to 00001.
        Assert.Contains("<Xml担当者>00001</Xml担当者>", File.ReadAllText(Path.Combine(AppRunner.gstrAppDir, "INI", "初期設定.xml"), Text.Encoding.GetEncoding("Shift_JIS")))
    End Sub
End Class
