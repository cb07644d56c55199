'定義確認・定義変更・担当者・中止（F9・Shift+F9・Shift+F1・F3）
Imports H0591MHA

''' <summary>
''' Classes in this xUnit collection run one at a time. The shared database, INI files and module
''' state require this.
''' </summary>
<Collection("画面")>
Public Class DefinitionTests
    ''' <summary>
    ''' The same file that AppRunner.psb定義 deletes and rewrites.
    ''' </summary>
    Private ReadOnly mstrDef As String = Path.Combine(AppRunner.gstrAppDir, "INI", "H0591MHA_売上CSV取込.xml")
    Private ReadOnly menc As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts from reset settings and
    ''' empty sales tables.
    ''' </summary>
    Public Sub New()
        AppRunner.psb準備()
    End Sub

    '定義画面の行（項目名 → 行）
    Private Shared Function pfcRow(ByVal f As Form, ByVal strItem As String) As DataGridViewRow
        ' Single throws unless the form has exactly one grid and exactly one row whose first cell
        ' equals strItem.
        Return f.Controls.OfType(Of DataGridView)().Single().Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = strItem)
    End Function

    Private Shared Sub psbButton(ByVal f As Form, ByVal strText As String)
        ' Posted with BeginInvoke, so the click runs after objAnswer has returned and the timer
        ' tick has ended.
        f.BeginInvoke(Sub() f.Controls.OfType(Of Button)().Single(Function(b) b.Text = strText).PerformClick())
    End Sub

    <Fact>
    Public Sub F9は定義ファイルを読取専用で表示する()
        Dim strCells() As String = Nothing
        Dim blnReadOnly, blnSave As Boolean
        ' Key 9 opens the definition viewer. The answer copies three cells of the Xml店舗 row, the
        ' grid's read-only state and the 保存 button's state, then returns False so the timer closes
        ' the viewer.
        AppRunner.pfcRun(Sub(frm) AppRunner.psbKey(frm, 9),
                         Function(f)
                             If Not TypeOf f Is FrmH0591MHA_変更 Then Return False
                             strCells = pfcRow(f, "Xml店舗").Cells.Cast(Of DataGridViewCell)().Skip(2).Take(3).Select(Function(c) CStr(c.Value)).ToArray()
                             blnReadOnly = f.Controls.OfType(Of DataGridView)().Single().ReadOnly
                             blnSave = f.Controls.OfType(Of Button)().Single(Function(b) b.Text = "保存").Enabled
                             Return False
                         End Function)
        ' Cells are trimmed of half-width and full-width spaces. The values match the default text
        ' "店舗,0001,001" that ExecTests rewrites.
        Assert.Equal({"店舗", "0001", "001"}, strCells.Select(Function(s) s.Trim().Trim("　"c)).ToArray())
        Assert.True(blnReadOnly)
        Assert.False(blnSave)
    End Sub

    'Shift+F9：変更した項目が保存され、次の起動で読まれる。ほかの項目（原価）は元のまま
    <Fact>
    Public Sub 定義変更を保存すると次の起動で使われる()
        ' psb準備 deleted the definition file. This run writes the default file, so the original
        ' Xml原価 element can be captured.
        AppRunner.pfcRun(Sub(frm) Return)
        Dim strGenka As String = System.Text.RegularExpressions.Regex.Match(File.ReadAllText(mstrDef, menc), "<Xml原価>.*</Xml原価>").Value
        Dim strBefore As String = Nothing
        AppRunner.pfcRun(Sub(frm)
                             strBefore = ReadTests.pfcLabel(frm, "txtOK_File")
                             ' Slot 21 is Shift+F9.
                             AppRunner.psbKey(frm, 21)
                         End Sub,
                         Function(f)
                             If Not TypeOf f Is FrmH0591MHA_変更 Then Return False
                             pfcRow(f, "Xml正常ファイル").Cells(1).Value = "/tmp/新OK"
                             psbButton(f, "保存")
                             ' True stops the timer from closing the form, so the posted 保存 click
                             ' acts on a live dialog.
                             Return True
                         End Function)
        Dim strOK As String = Nothing
        AppRunner.pfcRun(Sub(frm) strOK = ReadTests.pfcLabel(frm, "txtOK_File"))
        ' Before the change the OK file path lies under the default folder. After a restart it
        ' begins with the new folder followed by the file prefix.
        Assert.StartsWith("c:\Mate\READ_OK_FILE\", strBefore)
        Assert.StartsWith("/tmp/新OK\OK_売上File_", strOK)
        Assert.Contains("原価税抜", strGenka)
        Assert.Contains(strGenka, File.ReadAllText(mstrDef, menc))
    End Sub

    <Fact>
    Public Sub 定義変更を閉じると定義ファイルは変わらない()
        AppRunner.pfcRun(Sub(frm) Return)
        ' Compared byte for byte, so any rewrite fails the test even if the content looks the
        ' same.
        Dim bytBefore() As Byte = File.ReadAllBytes(mstrDef)
        AppRunner.pfcRun(Sub(frm) AppRunner.psbKey(frm, 21),
                         Function(f)
                             If Not TypeOf f Is FrmH0591MHA_変更 Then Return False
                             pfcRow(f, "Xml正常ファイル").Cells(1).Value = "/tmp/新OK"
                             psbButton(f, "閉じる")
                             Return True
                         End Function)
        Assert.Equal(bytBefore, File.ReadAllBytes(mstrDef))
    End Sub

    'Shift+F1：パスワードのない担当者はそのまま、ある担当者は違うパスワードを拒み、検索からやり直す
    <Theory>
    <InlineData(1, "", "00001", "山田太郎", 1)>
    <InlineData(2, "1111,1234", "00002", "佐藤花子", 2)>
    Public Sub 担当者を変更する(lngCD As Long, strPass As String, strCD As String, strName As String, intLookup As Integer)
        ' Splitting "" gives one empty string, which the filter drops, leaving an empty queue. In
        ' the first data row no password is asked and the search runs once. In the second, 1111 is
        ' refused, the search runs again and 1234 is accepted, which makes two searches and
        ' empties the queue.
        Dim quePass As New Queue(Of String)(strPass.Split(","c).Where(Function(s) s <> ""))
        Dim strHead() As String = Nothing
        Dim lstDialog = AppRunner.pfcRun(Sub(frm)
                                             AppRunner.psbKey(frm, 13)
                                             ' Cloned at once, so later screen changes cannot
                                             ' alter the captured header. Entries 8 and 9 hold the
                                             ' code and the name.
                                             strHead = CType(AppRunner.pfcHead(frm).mcntHP_NAME.Clone(), String())
                                         End Sub,
                                         Function(f)
                                             If TypeOf f Is frmMASTER_GET.mfrmMASTER_GET Then
                                                 ' Sets the chosen code and the output flag. The
                                                 ' False below then lets the timer close the search
                                                 ' form.
                                                 CType(f, frmMASTER_GET.mfrmMASTER_GET).mlngOutCD = lngCD
                                                 CType(f, frmMASTER_GET.mfrmMASTER_GET).mblnOutFlag = True
                                             ElseIf TypeOf f Is frmPassWord.mfrmPassWord Then
                                                 CType(f, frmPassWord.mfrmPassWord).txtPassWord.Text = quePass.Dequeue()
                                             End If
                                             Return False
                                         End Function)
        Assert.Equal({strCD, strName}, {strHead(8), strHead(9)})
        Assert.Equal(intLookup, lstDialog.Where(Function(s) s = "担当者検索").Count())
        Assert.Empty(quePass)
    End Sub

    <Fact>
    Public Sub F3で読込後の件数とキーが初期化される()
        Dim strCount As String = Nothing
        Dim blnKey() As Boolean = Nothing
        AppRunner.pfcRun(Sub(frm)
                             ReadTests.pfcRead(frm, ReadTests.mstrOK1)
                             AppRunner.psbKey(frm, 3)
                             strCount = ReadTests.pfcLabel(frm, "lblRead_Co") & ReadTests.pfcLabel(frm, "lblOK_Co")
                             ' Cloned right after F3, so the flags reflect the state after the
                             ' reset.
                             blnKey = CType(AppRunner.pfcFkey(frm).mcntFPintF_FUNC.Clone(), Boolean())
                         End Sub)
        Assert.Equal("", strCount)
        ' After the reset, keys 10 and 11 are on and keys 12 and 3 are off.
        Assert.Equal({True, True, False, False}, {blnKey(10), blnKey(11), blnKey(12), blnKey(3)})
    End Sub
End Class
