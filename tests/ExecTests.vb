'実行・設定・自動実行（F12・Shift+F5・引数 1）：登録、OK/NG ファイル、バックアップ削除
Imports H0591MHA

<Collection("画面")>
Public Class ExecTests
    ''' <summary>
    ''' Per-test folders under the work folder. The constructor deletes them and creates them again
    ''' empty.
    ''' </summary>
    Private ReadOnly mstrOK As String = Path.Combine(AppRunner.gstrWork, "OK")
    Private ReadOnly mstrNG As String = Path.Combine(AppRunner.gstrWork, "NG")
    Private ReadOnly mstrREAD As String = Path.Combine(AppRunner.gstrWork, "READ")

    Public Sub New()
        AppRunner.psb準備()
        For Each strDir As String In {mstrOK, mstrNG, mstrREAD}
            If Directory.Exists(strDir) Then Directory.Delete(strDir, True)
            Directory.CreateDirectory(strDir)
        Next
    End Sub

    ''' <summary>
    ''' Points the definition's default c:\Mate folders at the three test folders, then applies the
    ''' caller's pairs, e.g. "計１,0000" becomes "計１,0001".
    ''' </summary>
    Private Sub psb定義(ByVal ParamArray strReplace() As String)
        AppRunner.psb定義({"c:\Mate\READ_FILE", mstrREAD, "c:\Mate\READ_OK_FILE", mstrOK, "c:\Mate\READ_NG_FILE", mstrNG}.Concat(strReplace).ToArray())
    End Sub

    ''' <summary>
    ''' COUNT(*) comes back as a 64-bit value, hence Long.
    ''' </summary>
    Private Shared Function pfcCount(ByVal strSQL As String) As Long
        Return CLng(AppRunner.pfcSQL(strSQL))
    End Function

    <Fact>
    Public Sub 実行で登録されOKとNGファイルが書かれ読込ファイルが消える()
        psb定義()
        Dim strFile As String = ""
        Dim blnF12 As Boolean = True
        Dim lstDialog = AppRunner.pfcRun(Sub(frm)
                                             ' Three lines: the two OK samples and one for slip
                                             ' 5003, which is expected to end up in the NG file.
                                             strFile = ReadTests.pfcRead(frm, ReadTests.mstrOK1, ReadTests.mstrOK2,
                                                 "3,20261215,102000,5003,1,1,1,4901234567894,,10,1,110,77,110,1,0")
                                             AppRunner.psbKey(frm, 12)
                                             ' Read after F12 returns; the key must then be off.
                                             blnF12 = AppRunner.pfcFkey(frm).mcntFPintF_FUNC(12)
                                         End Sub)
        Assert.False(blnF12)
        ' The two OK lines become two detail rows of slip 5001.
        Assert.Equal(2, pfcCount("SELECT COUNT(*) FROM URTZM WHERE DENP = 5001 AND KAISYA = 1 AND TENPO = 1"))
        Assert.Equal(3D, CDec(AppRunner.pfcSQL("SELECT SUM(KOSU) FROM URTZM")))
        Assert.Equal("1:3:330|1:330", CStr(AppRunner.pfcSQL("SELECT string_agg(GYO || ':' || trim_scale(DATA2) || ':' || trim_scale(DATA3), '|' ORDER BY GYO) FROM URTZT WHERE DKUBN = 0")) & "|" &
                     CStr(AppRunner.pfcSQL("SELECT string_agg(DKUBN || ':' || trim_scale(DATA1), '|') FROM URTZT WHERE GYO = 2")))
        ' The history tables stay empty while Xml履歴実行 keeps its template value.
        Assert.Equal(0, pfcCount("SELECT COUNT(*) FROM URPRM"))
        ' The OK backup is named with today's date. Only the third input line lands in the NG
        ' file.
        Dim strOK() As String = File.ReadAllLines(Path.Combine(mstrOK, "OK_売上File_" & Format(Now, "yyyyMMdd") & ".csv"))
        Assert.Equal(2, strOK.Length)
        Assert.StartsWith("正常,1,", strOK(0))
        Dim strNG() As String = File.ReadAllLines(Path.Combine(mstrNG, "NG_売上File.csv"))
        Assert.StartsWith("未処理エラー,3,", strNG.Single())
        ' A successful run deletes the read file.
        Assert.False(File.Exists(strFile))
    End Sub

    'ロス（区分 2）は数量と合計が反転し、0 でない支払（計１・計３）ごとに支払行ができる。履歴実行 1 で履歴にも
    <Fact>
    Public Sub ロスの反転と支払行と履歴()
        ' Xml履歴実行=1 also writes the history tables URPRM and URPRT.
        AppRunner.psb初期設定("Xml履歴実行=1")
        ' As the 店舗 test below shows, 0000 marks an item as not read. These pairs therefore make
        ' 計１ and 計３ read.
        psb定義("計１,0000", "計１,0001", "計３,0000", "計３,0001")
        AppRunner.pfcRun(Sub(frm)
                             ' A 区分 2 line with quantity 2, total 220, and 100 and 120 for 計１ and
                             ' 計３.
                             ReadTests.pfcRead(frm, "1,20261215,101500,6001,1,1,2,4901234567894,,10,2,110,77,220,1,0,100,0,120,0,0,0,0,0,0,0")
                             AppRunner.psbKey(frm, 12)
                         End Sub)
        ' Traced through: quantity 2 gives KOSU -2, and total 220 gives URKEIS -220.
        Assert.Equal("-2:-220", CStr(AppRunner.pfcSQL("SELECT trim_scale(KOSU) || ':' || trim_scale(URKEIS) FROM URTZM")))
        ' Ordered by line, the slip row carries -220 in DATA3. It is followed by one payment row
        ' for 計１ (-100) and one for 計３ (-120). A zero payment gives no row.
        Assert.Equal("0:-220|1:-100|3:-120", CStr(AppRunner.pfcSQL("SELECT string_agg(DKUBN || ':' || trim_scale(CASE DKUBN WHEN 0 THEN DATA3 ELSE DATA1 END), '|' ORDER BY GYO) FROM URTZT")))
        Assert.Equal(1, pfcCount("SELECT COUNT(*) FROM URPRM"))
        ' One detail row and three slip rows are copied to history.
        Assert.Equal(3, pfcCount("SELECT COUNT(*) FROM URPRT"))
    End Sub

    <Fact>
    Public Sub 登録に失敗すると何も残らず読込ファイルも残る()
        psb定義()
        ' The constraint makes every URTZT insert for slip 5001 fail.
        AppRunner.pfcSQL("ALTER TABLE URTZT ADD CONSTRAINT 試験_失敗 CHECK (DENP <> 5001)")
        Dim strFile As String = ""
        Try
            AppRunner.pfcRun(Sub(frm)
                                 strFile = ReadTests.pfcRead(frm, ReadTests.mstrOK1)
                                 AppRunner.psbKey(frm, 12)
                             End Sub)
        Finally
            ' Dropped in Finally, so later tests see the normal table even if the run throws.
            AppRunner.pfcSQL("ALTER TABLE URTZT DROP CONSTRAINT 試験_失敗")
        End Try
        ' Detail rows written before the failing slip insert must not remain.
        Assert.Equal(0, pfcCount("SELECT COUNT(*) FROM URTZM"))
        ' After the failure the read file is kept and no OK backup is written.
        Assert.True(File.Exists(strFile))
        Assert.False(File.Exists(Path.Combine(mstrOK, "OK_売上File_" & Format(Now, "yyyyMMdd") & ".csv")))
    End Sub

    <Fact>
    Public Sub 起動時に日数を過ぎたOKバックアップだけ消える()
        psb定義()
        ' Files 31 and 29 days old bracket the deletion limit from both sides.
        Dim strOld As String = Path.Combine(mstrOK, "OK_売上File_" & Format(Now.AddDays(-31), "yyyyMMdd") & ".csv")
        Dim strNew As String = Path.Combine(mstrOK, "OK_売上File_" & Format(Now.AddDays(-29), "yyyyMMdd") & ".csv")
        File.WriteAllText(strOld, "")
        File.WriteAllText(strNew, "")
        ' Cleanup happens at startup, so an empty run is enough.
        AppRunner.pfcRun(Sub(frm) Return)
        Assert.False(File.Exists(strOld))
        Assert.True(File.Exists(strNew))
    End Sub

    '店舗を読まない定義：設定で店舗を選ぶまでは実行できない
    <Fact>
    Public Sub 店舗を読まない定義は設定の店舗選択が要る()
        ' 0000 stops 店舗 from being read. Without a chosen store, F12 then registers nothing.
        psb定義("店舗,0001,001", "店舗,0000,001")
        AppRunner.pfcRun(Sub(frm)
                             ReadTests.pfcRead(frm, ReadTests.mstrOK1)
                             AppRunner.psbKey(frm, 12)
                         End Sub)
        Assert.Equal(0, pfcCount("SELECT COUNT(*) FROM URTZM"))
        Dim strName As String = Nothing
        Dim blnClick As Boolean = False
        AppRunner.pfcRun(Sub(frm)
                             ' Slot 17 is Shift+F5, the settings form. It is modal, so the name is
                             ' read after the form closes.
                             AppRunner.psbKey(frm, 17)
                             strName = gFrm店舗選択.mstr名称
                             ReadTests.pfcRead(frm, ReadTests.mstrOK1)
                             AppRunner.psbKey(frm, 12)
                         End Sub,
                         Function(f)
                             If TypeOf f Is frm店舗選択.mfrm店舗選択 Then
                                 ' Checks the second store, which gives the name "対象店舗:2".
                                 ' Returning False lets the timer close the list.
                                 CType(f, frm店舗選択.mfrm店舗選択).lstTenpo.SetItemChecked(1, True)
                             ElseIf TypeOf f Is FrmH0591MHA_設定 Then
                                 ' When the settings form first appears, the 店舗選択 click is posted
                                 ' and the form is kept open. Afterwards it stays open only while
                                 ' gFrm店舗選択 is visible, and then the timer closes it.
                                 If blnClick Then Return gFrm店舗選択.Visible
                                 blnClick = True
                                 f.BeginInvoke(Sub() f.Controls.OfType(Of Button)().First(Function(b) b.Text = "店舗選択").PerformClick())
                                 Return True
                             End If
                             Return False
                         End Function)
        Assert.Equal("対象店舗:2", strName)
        Assert.Equal(1, pfcCount("SELECT COUNT(*) FROM URTZM"))
    End Sub

    '自動実行：引数 1 で起動したプログラムが定義の読込ファイルを登録し、ログを書いて終わる
    <Fact>
    Public Sub 自動実行で登録して終了する()
        psb定義()
        ' A header, one OK line and the 5003 line that goes to NG.
        Dim strFile As String = Path.Combine(mstrREAD, "URIAGE.CSV")
        File.WriteAllLines(strFile, {ReadTests.mstrHead, ReadTests.mstrOK1, "3,20261215,102000,5003,1,1,1,4901234567894,,10,1,110,77,110,1,0"})
        Dim strLogDir As String = Path.Combine(AppRunner.gstrWork, "LOG")
        ' Emptied so that exactly one log file exists after the run.
        If Directory.Exists(strLogDir) Then Directory.Delete(strLogDir, True)
        Dim strExeDir As String = AppDomain.CurrentDomain.BaseDirectory
        ' The child process reads its INI files next to H0591MHA.exe, so the files prepared under
        ' gstrAppDir are copied there.
        Directory.CreateDirectory(Path.Combine(strExeDir, "INI"))
        For Each strIni As String In Directory.GetFiles(Path.Combine(AppRunner.gstrAppDir, "INI"))
            File.Copy(strIni, Path.Combine(strExeDir, "INI", Path.GetFileName(strIni)), True)
        Next
        ' The argument 1 starts the program in automatic mode. The path is quoted in case it
        ' contains spaces.
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(strExeDir, "H0591MHA.exe") & """ 1") With {.UseShellExecute = False}
        ' Lets Mono map Windows-style paths (backslashes, letter case) onto this file system.
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Dim p As Process = Process.Start(psi)
        ' Waits up to one minute, then requires exit code 0.
        Assert.True(p.WaitForExit(60000))
        Assert.Equal(0, p.ExitCode)
        ' Only the OK line is registered. The read file is deleted, and the NG file holds one
        ' line.
        Assert.Equal(1, pfcCount("SELECT COUNT(*) FROM URTZM"))
        Assert.False(File.Exists(strFile))
        Assert.Single(File.ReadAllLines(Path.Combine(mstrNG, "NG_売上File.csv")))
        Dim strLog As String = File.ReadAllText(Directory.GetFiles(strLogDir).Single())
        Assert.Contains("実行処理を終了しました。", strLog)
        ' The log must end with the automatic-run end message.
        Assert.EndsWith("自動実行終了しました。", strLog.TrimEnd())
    End Sub
End Class
