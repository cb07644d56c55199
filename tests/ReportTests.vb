'エラー表示・印字・PDF・CSV（F5～F8）：エラー行だけが帳票とファイルに出る
Imports H0591MHA

''' <summary>
''' Being in the same collection as the other screen tests keeps these from running in parallel with
''' them.
''' </summary>
<Collection("画面")>
Public Class ReportTests
    ''' <summary>
    ''' There is one good row and two failing ones: a bad JAN on slip 5002 and store 3 on slip 5003.
    ''' The reports should list only the last two.
    ''' </summary>
    Private Shared ReadOnly mstrLines() As String = {ReadTests.mstrOK1,
        "1,20261215,102000,5002,1,1,1,4901234567890,,10,1,110,77,110,1,0",
        "3,20261215,102000,5003,1,1,1,4901234567894,,10,1,110,77,110,1,0"}

    Public Sub New()
        AppRunner.psb準備()
    End Sub

    Private Shared Function pfcPdfText(ByVal strFile As String) As String
        ' Runs pdftotext with -layout and "-" so the text goes to standard output. The output is
        ' read to the end before WaitForExit, so a full redirected pipe cannot stall the tool.
        Dim p As Process = Process.Start(New ProcessStartInfo("pdftotext", "-layout """ & strFile & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim strText As String = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return strText
    End Function

    '保存先ファイルの選択に答える
    Private Shared Sub psb保存先(ByVal strFile As String)
        clsCommDB.mclsCommDB.gfncShowDialog = Function(dlg)
                                                  ' Nothing stands for the user cancelling the save
                                                  ' dialog.
                                                  If strFile Is Nothing Then Return DialogResult.Cancel
                                                  dlg.FileName = strFile
                                                  Return DialogResult.OK
                                              End Function
    End Sub

    <Fact>
    Public Sub F5でエラー行が画面に表示される()
        Dim lstText As New List(Of String)
        AppRunner.pfcRun(Sub(frm)
                             ReadTests.pfcRead(frm, mstrLines)
                             AppRunner.psbKey(frm, 5)
                         End Sub,
                         Function(f)
                             ' The second lambda looks at each form it is given. When the form
                             ' holds an ActiveReports viewer, the text of every item on every page
                             ' is collected.
                             Dim vwr = f.Controls.OfType(Of GrapeCity.ActiveReports.Viewer.Win.Viewer)().FirstOrDefault()
                             If vwr IsNot Nothing Then lstText.AddRange(vwr.Document.Pages.SelectMany(Function(p) p.Items).Select(Function(i) i.Text))
                             Return False
                         End Function)
        Assert.Contains("商品(4901234567890)", lstText)
        Assert.Contains("店舗(3),レジ(1)", lstText)
        Assert.Contains("エラータイプ", lstText)
        ' Slip 5001 belongs to the only good row, so its absence shows that valid rows are not
        ' printed.
        Assert.DoesNotContain("5001", lstText)
    End Sub

    <Fact>
    Public Sub F6でプリンターのスプールにPDFが書かれる()
        Dim strSpool As String = Path.Combine(Path.GetTempPath(), "H0591MHA_spool", "PDF")
        ' The spool folder is emptied first so that Single sees only the PDF from this run.
        If Directory.Exists(strSpool) Then Directory.Delete(strSpool, True)
        AppRunner.pfcRun(Sub(frm)
                             ReadTests.pfcRead(frm, mstrLines)
                             AppRunner.psbKey(frm, 6)
                         End Sub)
        Dim strText As String = pfcPdfText(Directory.GetFiles(strSpool).Single())
        Assert.Contains("商品(4901234567890)", strText)
        Assert.Contains("未処理エラー", strText)
    End Sub

    <Fact>
    Public Sub F7で選んだファイルにPDFが書かれる()
        Dim strPdf As String = Path.Combine(AppRunner.gstrWork, "エラー.PDF")
        ' Deleting the target before the run lets the later read prove that F7 wrote it.
        File.Delete(strPdf)
        AppRunner.pfcRun(Sub(frm)
                             ReadTests.pfcRead(frm, mstrLines)
                             psb保存先(strPdf)
                             AppRunner.psbKey(frm, 7)
                         End Sub)
        Dim strText As String = pfcPdfText(strPdf)
        Assert.Contains("商品(4901234567890)", strText)
        Assert.Contains("店舗(3),レジ(1)", strText)
    End Sub

    'F8：表題、列見出し、エラー行。エラー種別は未処理（9）と処理（エラー行売上処理する：1）
    <Fact>
    Public Sub F8でエラー行のCSVが書かれ種別が分かれる()
        Dim strCsv As String = Path.Combine(AppRunner.gstrWork, "エラー.CSV")
        File.Delete(strCsv)
        AppRunner.pfcRun(Sub(frm)
                             ' The option is set before reading. The expected CSV then marks the
                             ' bad-JAN row as 処理エラー, while the store-3 row stays 未処理エラー.
                             AppRunner.pfcControl(Of RadioButton)(frm, "rbnERROn").Checked = True
                             ReadTests.pfcRead(frm, mstrLines)
                             psb保存先(strCsv)
                             AppRunner.psbKey(frm, 8)
                         End Sub)
        Dim strLine() As String = File.ReadAllLines(strCsv)
        ' The file holds the title line, the column header line and one line per error row: 2 + 2
        ' = 4.
        Assert.Equal(4, strLine.Length)
        Assert.Equal("売上ＣＳＶ取込処理(H0591MHA)", strLine(0))
        Assert.StartsWith("ライン,処理日,店舗,レジ番号,伝票番号,行,商品,エラータイプ,エラー内容 ", strLine(1))
        ' The error content follows an empty field and ends with a trailing comma.
        Assert.Equal("2,20261215,1,1,5002,1,4901234567890,処理エラー,,商品(4901234567890),", strLine(2))
        Assert.StartsWith("3,20261215,3,1,5003,1,4901234567894,未処理エラー,", strLine(3))
    End Sub

    <Theory>
    <InlineData(7, "エラー.PDF")>
    <InlineData(8, "エラー.CSV")>
    Public Sub 保存先を取り消すと何も書かれない(intKey As Integer, strName As String)
        Dim strFile As String = Path.Combine(AppRunner.gstrWork, strName)
        File.Delete(strFile)
        Dim strMsg As String = Nothing
        Dim lstDialog = AppRunner.pfcRun(Sub(frm)
                                             ReadTests.pfcRead(frm, mstrLines)
                                             ' Nothing makes the save dialog return Cancel.
                                             psb保存先(Nothing)
                                             AppRunner.psbKey(frm, intKey)
                                             strMsg = AppRunner.pfcFkey(frm).mcntFPstrMsg
                                         End Sub)
        Assert.False(File.Exists(strFile))
        Assert.Equal("印刷処理を終了します。", strMsg)
        ' Besides nothing being written and the end message showing, pfcRun must record no dialog
        ' for the cancelled save.
        Assert.Empty(lstDialog)
    End Sub
End Class
