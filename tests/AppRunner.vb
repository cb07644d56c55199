'*******************************************************************************
' 試験用：画面を Sub Main と同じく起動し、試験手順を画面のスレッドで実行する。
' 試験用 DB（h0591mha_test）と、その DB を指す初期設定ファイルを用意する。
'*******************************************************************************
Imports System.Reflection
Imports System.Threading
Imports H0591MHA

Public Class AppRunner
    ''' <summary>
    ''' Four folders above the test binaries. The database script runs from here, and the template
    ''' 初期設定.xml is read from src/INI beneath it.
    ''' </summary>
    Public Shared ReadOnly gstrRoot As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))
    ''' <summary>
    ''' Both INI files are written under this folder, where the screen started in this process reads
    ''' them.
    ''' </summary>
    Public Shared ReadOnly gstrAppDir As String = Application.StartupPath
    ''' <summary>
    ''' Shared work folder. The settings point the CSV read and write paths, the PDF path and the
    ''' LOG folder into it.
    ''' </summary>
    Public Shared ReadOnly gstrWork As String = Path.Combine(Path.GetTempPath(), "H0591MHA_test")
    ''' <summary>
    ''' Set only after the database script has succeeded, so the database is rebuilt once per test
    ''' process rather than before every test.
    ''' </summary>
    Private Shared mblnDB As Boolean

    '試験用 DB を作り直し、マスタ見本を読む
    Public Shared Sub psbDB初期化()
        If mblnDB Then Exit Sub
        ' The script rebuilds the test database with sample masters. Its exit code is checked
        ' after waiting. On failure the assertion throws before the flag is set, so the next call
        ' tries again.
        Dim p As Process = Process.Start(New ProcessStartInfo("bash", "stubs/db_start.sh h0591mha_test sample --fresh") With {.WorkingDirectory = gstrRoot, .UseShellExecute = False})
        p.WaitForExit()
        Assert.Equal(0, p.ExitCode)
        mblnDB = True
    End Sub

    '各試験の前：DB の設定と売上を既定に、初期設定と取込定義を既定に
    Public Shared Sub psb準備()
        psbDB初期化()
        ' Both statements go through one ExecuteScalar call. The four sales tables are emptied so
        ' that counts in every test start from zero.
        pfcSQL("UPDATE SYSTM SET URILOCK = 20261130, URDENGYO = 10, HASU = 0; TRUNCATE URTZM, URTZT, URPRM, URPRT")
        ' Settings are written before the definition. Called with no arguments, psb定義 only deletes
        ' the definition file.
        psb初期設定()
        psb定義()
    End Sub

    ''' <summary>
    ''' Opens a new connection for each call and returns the first column of the first row. This
    ''' serves both counts and sums and statements whose result is ignored.
    ''' </summary>
    Public Shared Function pfcSQL(ByVal strSQL As String) As Object
        Using cnn As New Npgsql.NpgsqlConnection(pstrConnect)
            cnn.Open()
            Using cmd As New Npgsql.NpgsqlCommand(strSQL, cnn)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' The same string is written into the settings file as Xmlオラクル, so the screen and the
    ''' assertions use the same database.
    ''' </summary>
    Public Shared ReadOnly pstrConnect As String = "Host=127.0.0.1;Port=5432;Database=h0591mha_test;Username=h0591mha;Password=h0591mha"

    '初期設定ファイル（設定値を差し替えて書く）
    Public Shared Sub psb初期設定(ByVal ParamArray strSet() As String)
        Dim objSer As New Xml.Serialization.XmlSerializer(GetType(clsCommDB.XmlSetting))
        ' CType to ValueType succeeds only for a boxed structure. Keeping the box lets
        ' FieldInfo.SetValue below change this one instance rather than a copy.
        Dim objSet As ValueType
        Using r As New StreamReader(Path.Combine(gstrRoot, "src", "INI", "初期設定.xml"), Text.Encoding.GetEncoding("Shift_JIS"))
            objSet = CType(objSer.Deserialize(r), ValueType)
        End Using
        ' Defaults are applied first and then strSet, so a caller's "Name=Value" for the same
        ' field is applied later and wins.
        Dim lst As New List(Of String)(New String() {"Xmlオラクル=" & pstrConnect, "XmlLOG_PATH=" & Path.Combine(gstrWork, "LOG"),
            "XmlCSV_READ_PATH=" & gstrWork, "XmlCSV_WRITE_PATH=" & gstrWork, "XmlPDF_PATH=" & gstrWork})
        lst.AddRange(strSet)
        For Each strKV As String In lst
            Dim s() As String = strKV.Split(New Char() {"="c}, 2)
            GetType(clsCommDB.XmlSetting).GetField(s(0)).SetValue(objSet, s(1))
        Next
        Directory.CreateDirectory(Path.Combine(gstrAppDir, "INI"))
        ' False overwrites the earlier file, so settings from a previous test never carry over.
        Using w As New StreamWriter(Path.Combine(gstrAppDir, "INI", "初期設定.xml"), False, Text.Encoding.GetEncoding("Shift_JIS"))
            objSer.Serialize(w, objSet)
        End Using
    End Sub

    '取込定義ファイルを既定に戻し、項目の文字列を差し替える（例："伝票番号,0001" → "伝票番号,0000"）
    Public Shared Sub psb定義(ByVal ParamArray strReplace() As String)
        Dim strDef As String = Path.Combine(gstrAppDir, "INI", "H0591MHA_売上CSV取込.xml")
        File.Delete(strDef)
        ' Without replacements the file is simply left deleted.
        If strReplace.Length = 0 Then Exit Sub
        ' A run with an empty step lets the screen's startup write the default file again, which
        ' the read below needs.
        pfcRun(Sub(frm) Return)
        Dim enc As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")
        Dim strText As String = File.ReadAllText(strDef, enc)
        ' Arguments come as search and replacement pairs, and each pair replaces every occurrence,
        ' e.g. "店舗,0001,001" becomes "店舗,0000,001". An odd count fails on the last index.
        For i As Integer = 0 To strReplace.Length - 1 Step 2
            strText = strText.Replace(strReplace(i), strReplace(i + 1))
        Next
        File.WriteAllText(strDef, strText, enc)
    End Sub

    '前の起動で閉じた共通クラス・一覧を作り直す（プロセスを起動し直すのと同じ状態に）
    Private Shared Sub psbGlobals初期化()
        ' All tests share this process. Each public shared field of modH0591MHA whose type is a
        ' class with a parameterless constructor gets a new instance. Strings, arrays and other
        ' fields keep their values, except those reset below.
        For Each fi As FieldInfo In GetType(modH0591MHA).GetFields(BindingFlags.Public Or BindingFlags.Static)
            If fi.FieldType.IsClass AndAlso fi.FieldType IsNot GetType(String) AndAlso Not fi.FieldType.IsArray _
               AndAlso fi.FieldType.GetConstructor(Type.EmptyTypes) IsNot Nothing Then
                fi.SetValue(Nothing, Activator.CreateInstance(fi.FieldType))
            End If
        Next
        gblnAutoRun = False
        ' The upper bound is 5, so the array has six entries.
        gudtCommandData = New modH0591MHA.CommandData(5) {}
        ' Dialogs routed through this hook answer Cancel without being shown.
        clsCommDB.mclsCommDB.gfncShowDialog = Function(dlg) DialogResult.Cancel
    End Sub

    Public Shared Function pfcControl(Of T)(ByVal frm As Form, ByVal strName As String) As T
        ' Looks the name up as a property, public or not. An unknown name makes GetProperty return
        ' Nothing, and the call fails.
        Return CType(frm.GetType().GetProperty(strName, BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Public).GetValue(frm), T)
    End Function

    Public Shared Function pfcFkey(ByVal frm As mFrmH0591MHA) As cntFkeyPanel.cntFkeyPanel
        Return pfcControl(Of cntFkeyPanel.cntFkeyPanel)(frm, "CntFP")
    End Function

    Public Shared Function pfcHead(ByVal frm As mFrmH0591MHA) As cntHaedPanel.cntHeadPanel
        Return pfcControl(Of cntHaedPanel.cntHeadPanel)(frm, "CntHP")
    End Function

    'ファンクションキー（13 以上は Shift の頁）
    Public Shared Sub psbKey(ByVal frm As mFrmH0591MHA, ByVal intSlot As Integer)
        ' Slots 13 to 24 switch the panel to page 2 and press the slot minus 12. For example, 21
        ' presses key 9 on page 2 (Shift+F9). The panel always ends on page 1.
        With pfcFkey(frm)
            If intSlot > 12 Then .cntsubFP_Disp(2)
            .cntFkey_Down_Chk(If(intSlot > 12, intSlot - 12, intSlot))
            .cntsubFP_Disp(1)
        End With
    End Sub

    ''' <summary>
    ''' 画面を起動し、Shown の後に試験手順を実行して閉じる。開いたダイアログは objAnswer に渡す
    ''' （True を返せば処理済み、それ以外は閉じる）。閉じたダイアログの題名を返す。
    ''' </summary>
    Public Shared Function pfcRun(ByVal objTest As Action(Of mFrmH0591MHA), Optional ByVal objAnswer As Func(Of Form, Boolean) = Nothing) As List(Of String)
        psbDB初期化()
        Directory.CreateDirectory(gstrWork)
        Dim lstDialog As New List(Of String)
        Dim exTest As Exception = Nothing
        ' Each run gets its own thread and message loop. Application.Run returns once frm closes.
        Dim th As New Thread(
            Sub()
                Try
                    psbGlobals初期化()
                    Dim frm As New mFrmH0591MHA
                    ' Every 150 ms, each visible form other than frm is logged by title and closed
                    ' unless objAnswer returns True. A form kept open is logged again on every
                    ' later tick. A modal dialog runs its own message loop on this thread, so the
                    ' timer keeps firing while a step waits on one.
                    Dim tmr As New Windows.Forms.Timer With {.Interval = 150}
                    AddHandler tmr.Tick,
                        Sub()
                            ' Copied to a list because closing a form changes OpenForms during the
                            ' loop.
                            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                If f Is frm OrElse Not f.Visible Then Continue For
                                lstDialog.Add(f.Text)
                                If objAnswer Is Nothing OrElse Not objAnswer(f) Then f.Close()
                            Next
                        End Sub
                    tmr.Start()
                    AddHandler frm.Shown,
                        Sub()
                            ' BeginInvoke defers the step until the Shown handlers have finished.
                            ' The form is closed afterwards even when the step throws, and the
                            ' exception is kept for the test thread.
                            frm.BeginInvoke(Sub()
                                                Try
                                                    If Not frm.IsDisposed Then objTest(frm)
                                                Catch ex As Exception
                                                    exTest = ex
                                                End Try
                                                If Not frm.IsDisposed Then frm.Close()
                                            End Sub)
                        End Sub
                    Application.Run(frm)
                    tmr.Stop()
                Catch ex As Exception
                    exTest = ex
                End Try
            End Sub)
        ' Windows Forms needs a single-threaded apartment on the UI thread.
        th.SetApartmentState(ApartmentState.STA)
        th.Start()
        ' Waits two minutes at most. On timeout the assertion fails and the thread is left
        ' running.
        Assert.True(th.Join(120000), "画面が終了しない")
        If exTest IsNot Nothing Then Throw New Exception("試験失敗", exTest)
        Return lstDialog
    End Function
End Class
