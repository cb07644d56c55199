'*******************************************************************************
' スイート共通ライブラリ clsCommDB の代わり（本体が手元にないため、呼ばれるメンバーだけ）。
' 初期設定ファイル、DB 接続、システム日付、採番、メッセージ、ログ、CSV ファイル選択・書出し。
'*******************************************************************************
Imports System.IO
Imports System.Text
Imports System.Xml.Serialization

Namespace clsCommDB

    '初期設定ファイル（INI\初期設定.xml）の内容
    Public Structure XmlSetting
        Dim Xml会社 As String
        Dim Xml店舗 As String
        Dim Xml名称 As String
        Dim Xml端末 As String
        Dim Xml端末名称 As String
        Dim Xml担当者 As String
        Dim Xml複数起動 As String
        Dim Xmlオラクル As String
        Dim XmlCSV_READ_PATH As String
        Dim XmlCSV_READ_PATHLast As String
        Dim XmlCSV_READ_Last As String
        Dim XmlCSV_WRITE_PATH As String
        Dim XmlCSV_WRITE_PATHLast As String
        Dim XmlCSV_WRITE_Last As String
        Dim XmlEXCEL_PATH As String
        Dim XmlPDF_PATH As String
        Dim XmlLOG_PATH As String
        Dim XmlLOG As String
        Dim Xml端末Level As String
        Dim Xml担当Level As String
        Dim XmlメンテMode As String
        Dim Xml実行チェック As String
        Dim XmlSuperPassWord As String
        Dim XmlPrintNo As String
        Dim Xml検索 As String
        Dim Xml処理店舗 As String
        Dim Xmlプリンター As String
        Dim Xml週開始曜日 As String
        Dim Xml下代表示 As String
        Dim XmlTotalPage As String
        Dim Xml履歴実行 As String
    End Structure

    Public Class mclsCommDB

        Public Const mstrINI_File As String = "\INI\初期設定.xml"

        Public Xml初期設定 As XmlSetting
        Public mstrPATH As String
        Public gintSYS_TYPE As Integer
        Public mstrSYSTEM_DIR As String = ""
        Public mcnnMate As New OracleConnection

        Public mintSYSDATE As Integer
        Public mintSYSDATE_Time As Integer
        Public mintUritzSEQ_999 As Integer
        Public mintUritzSEQ_888 As Integer
        Public mstrMsg_1 As String = ""

        'CSV 読込（ファイル選択）
        Public mstrCSV_Read_Title As String
        Public mstrCSV_Read_Path As String
        Public mstrCSV_Read_File_Name As String
        Public mstrCSV_Raed_Name As String
        Public mintCSV_Read_Status As Integer

        'CSV・PDF 書出し（ファイル選択）
        Public mstrCSV_Write_Title As String
        Public mstrCSV_Write_Path As String
        Public mstrCSV_Write_Name As String
        Public mstrCSV_Write_Filter As String
        Public mstrCSV_Write_Filter_Chk As String
        Public mstrCSV_Write_File_Name As String
        Public mintCSV_Write_Status As Integer

        ' ファイル選択ダイアログの表示。画面のない試験ではここを差し替える。
        Public Shared gfncShowDialog As Func(Of FileDialog, DialogResult) = Function(dlg) dlg.ShowDialog()

        ' ログの出力先と出力スイッチ（フォームが閉じた後もログを書けるよう共有）
        Private Shared mstrLogPath As String = ""
        Private Shared mblnLog As Boolean = False

        Private ReadOnly Property pstrIniFile As String
            Get
                Return mstrPATH & mstrINI_File
            End Get
        End Property

        '初期設定ファイル読込
        Public Function pfc共通開始() As Boolean
            Try
                Dim objSer As New XmlSerializer(GetType(XmlSetting))
                Using r As New StreamReader(pstrIniFile, Encoding.GetEncoding("Shift_JIS"))
                    Xml初期設定 = CType(objSer.Deserialize(r), XmlSetting)
                End Using
                mstrLogPath = Xml初期設定.XmlLOG_PATH
                mblnLog = (Trim(Xml初期設定.XmlLOG) = "1")
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        '初期設定ファイル書込
        Public Sub psb共通終了()
            Dim objSer As New XmlSerializer(GetType(XmlSetting))
            Using w As New StreamWriter(pstrIniFile, False, Encoding.GetEncoding("Shift_JIS"))
                objSer.Serialize(w, Xml初期設定)
            End Using
        End Sub

        Public Function pfcDBOpen() As Boolean
            Try
                mcnnMate.ConnectionString = Xml初期設定.Xmlオラクル
                mcnnMate.Open()
                Return True
            Catch ex As Exception
                psbログ出力ERR_LOG("DBOpen", "データベース接続失敗", ex)
                Return False
            End Try
        End Function

        Private Function pfcScalar(ByVal strSQL As String) As Object
            Using cmd As New OracleCommand(strSQL, mcnnMate)
                Return cmd.ExecuteScalar()
            End Using
        End Function

        Public Function pfcGetSysdate() As Boolean
            mintSYSDATE = CInt(pfcScalar("SELECT to_char(now(), 'YYYYMMDD')"))
            mintSYSDATE_Time = CInt(pfcScalar("SELECT to_char(now(), 'HH24MISS')"))
            Return True
        End Function

        '伝票番号の採番
        Public Function pfcGetUriitzSEQ_999() As Boolean
            mintUritzSEQ_999 = CInt(pfcScalar("SELECT nextval('URTZ_SEQ_999')"))
            Return True
        End Function

        '処理番号の採番
        Public Function pfcGetUritzSEQ_888() As Boolean
            mintUritzSEQ_888 = CInt(pfcScalar("SELECT nextval('URTZ_SEQ_888')"))
            Return True
        End Function

        'メッセージ取得（intFrom～intTo の最初の行）
        Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
            Try
                Using cmd As New OracleCommand("SELECT MSG FROM MSGMT WHERE NO BETWEEN :f AND :t ORDER BY NO", mcnnMate)
                    cmd.Parameters.Add(":f", intFrom)
                    cmd.Parameters.Add(":t", intTo)
                    Dim obj As Object = cmd.ExecuteScalar()
                    If obj Is Nothing Then Return False
                    mstrMsg_1 = CStr(obj)
                    Return True
                End Using
            Catch ex As Exception
                Return False
            End Try
        End Function

        'ログ出力（LOG_PATH\LOG_yyyyMMdd.txt に追記）
        Public Shared Sub psbログ出力(ByVal strMsg As String)
            If mblnLog = False OrElse mstrLogPath = "" Then Exit Sub
            Try
                Directory.CreateDirectory(mstrLogPath)
                File.AppendAllText(Path.Combine(mstrLogPath, "LOG_" & Format(Now, "yyyyMMdd") & ".txt"),
                                   Format(Now, "yyyy/MM/dd HH:mm:ss") & "," & strMsg & vbCrLf, Encoding.UTF8)
            Catch ex As Exception
            End Try
        End Sub

        Public Shared Sub psbログ出力ERR_LOG(ByVal strPGMID As String, ByVal strMsg As String, ByVal ex As Exception)
            Dim strLog As String = "ERR," & strPGMID & "," & strMsg
            If ex IsNot Nothing Then strLog = strLog & "," & ex.Message
            psbログ出力(strLog)
        End Sub

        'CSV 読込ファイル選択  0:選択 1:取消 2:ファイルなし 3:失敗
        Public Function pfcCSV_READ_Main() As Boolean
            Try
                Using dlg As New OpenFileDialog
                    dlg.Title = mstrCSV_Read_Title
                    If Directory.Exists(mstrCSV_Read_Path) Then dlg.InitialDirectory = mstrCSV_Read_Path
                    dlg.FileName = mstrCSV_Read_File_Name
                    dlg.Filter = "CSVファイル(" & mstrCSV_Raed_Name & ")|" & mstrCSV_Raed_Name & "|すべて(*.*)|*.*"
                    dlg.CheckFileExists = False
                    If gfncShowDialog(dlg) <> DialogResult.OK Then
                        mintCSV_Read_Status = 1
                    ElseIf Not File.Exists(dlg.FileName) Then
                        mintCSV_Read_Status = 2
                    Else
                        mstrCSV_Read_File_Name = dlg.FileName
                        mstrCSV_Read_Path = Path.GetDirectoryName(dlg.FileName)
                        mintCSV_Read_Status = 0
                    End If
                End Using
            Catch ex As Exception
                psbログ出力ERR_LOG("CSV_READ", "ファイル選択失敗", ex)
                mintCSV_Read_Status = 3
            End Try
            Return mintCSV_Read_Status = 0
        End Function

        'CSV・PDF 書出しファイル選択  0:選択 1:取消 2:フォルダーなし 9:失敗
        Public Function pfcCSV_Write_Main() As Boolean
            Try
                Using dlg As New SaveFileDialog
                    dlg.Title = mstrCSV_Write_Title
                    If Directory.Exists(mstrCSV_Write_Path) Then dlg.InitialDirectory = mstrCSV_Write_Path
                    dlg.FileName = mstrCSV_Write_Name
                    dlg.Filter = mstrCSV_Write_Filter
                    dlg.OverwritePrompt = False
                    If gfncShowDialog(dlg) <> DialogResult.OK Then
                        mintCSV_Write_Status = 1
                    Else
                        Dim strFile As String = dlg.FileName
                        If Not strFile.ToUpper.EndsWith(mstrCSV_Write_Filter_Chk.ToUpper) Then
                            strFile = strFile & mstrCSV_Write_Filter_Chk
                        End If
                        If Not Directory.Exists(Path.GetDirectoryName(strFile)) Then
                            mintCSV_Write_Status = 2
                        Else
                            mstrCSV_Write_File_Name = strFile
                            mstrCSV_Write_Path = Path.GetDirectoryName(strFile)
                            mintCSV_Write_Status = 0
                        End If
                    End If
                End Using
            Catch ex As Exception
                psbログ出力ERR_LOG("CSV_WRITE", "ファイル選択失敗", ex)
                mintCSV_Write_Status = 9
            End Try
            Return mintCSV_Write_Status = 0
        End Function

        'mstrCSV_Write_File_Name に１行書く（blnAppend False で新規）
        Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strData As String) As Boolean
            Try
                Using w As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, Encoding.Default)
                    If strData.EndsWith(vbCrLf) Then
                        w.Write(strData)
                    Else
                        w.WriteLine(strData)
                    End If
                End Using
                Return True
            Catch ex As Exception
                psbログ出力ERR_LOG(strPGMID, "CSV書出し失敗", ex)
                Return False
            End Try
        End Function

    End Class

    '各マスタクラス共通：接続と共通クラス、SQL の実行
    Public Class mclsMaster
        Public mcnnMate As OracleConnection
        Public mobjcommDB As mclsCommDB

        '１行目を読む（なければ Nothing）
        Protected Function pfcRow(ByVal strSQL As String, ByVal ParamArray objParams() As Object) As DataRow
            Dim dt As DataTable = pfcTable(strSQL, objParams)
            If dt.Rows.Count = 0 Then Return Nothing
            Return dt.Rows(0)
        End Function

        Protected Function pfcTable(ByVal strSQL As String, ByVal ParamArray objParams() As Object) As DataTable
            Dim dt As New DataTable
            Using cmd As New OracleCommand(strSQL, mcnnMate)
                For i As Integer = 0 To objParams.Length - 1
                    cmd.Parameters.Add(":p" & i, objParams(i))
                Next
                dt.Load(cmd.mobjCmd.ExecuteReader())
            End Using
            Return dt
        End Function

        '呼び出し側の DataTable（キー列は呼び出し側が作成）へ同名の列を読み込む
        Protected Sub psbFill(ByVal dtTable As DataTable, ByVal strSQL As String, ByVal ParamArray objParams() As Object)
            Dim dt As DataTable = pfcTable(strSQL, objParams)
            For Each dr As DataRow In dt.Rows
                Dim objVals(dtTable.Columns.Count - 1) As Object
                For i As Integer = 0 To dtTable.Columns.Count - 1
                    objVals(i) = dr(dtTable.Columns(i).ColumnName)
                Next
                dtTable.LoadDataRow(objVals, True)
            Next
        End Sub

        Public Function fncSQL_DataTable_Index_Get(ByVal dtTable As DataTable) As Boolean
            Call psbFill(dtTable, pstrIndexSQL, mintKAISYA)
            Return True
        End Function

        Public mintKAISYA As Integer

        '一覧の SQL（:p0 は会社。既定はクラス名 mclsXXX の表 XXX のコード）
        Protected Overridable ReadOnly Property pstrIndexSQL As String
            Get
                Return "SELECT CD FROM " & Me.GetType().Name.Substring(4) & " WHERE KAISYA = :p0"
            End Get
        End Property
    End Class

End Namespace
