' Assigns slip and line numbers to the rows loaded into gudtURTZ, flags duplicate slips and lines,
' and checks and loads each CSV record field by field. FncFile_Check runs first: it counts the
' input lines and holds the read, OK and NG files open. FncCSV_Data_処理 then splits each line and
' validates every mapped column through FncCSV_Data_Check_Main and its numeric, zero and byte
' checks. SubITEM_SEQ_Set walks the loaded rows, detects slip boundaries by comparing each row's
' five-part key with the previous one, and numbers rows through the Set helpers. It flags
' duplicates with FncDENP_Check and FncGYO_Check, which share the gdtbDenpErr and gdtbGyoErr
' tables for the whole run.
Partial Public Class mFrmH0591MHA
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ITEM_SEQUENCE SET
    ''' </summary>
    Private Sub SubITEM_SEQ_Set()
        Dim intRead_MAX As Integer        '' 読込データ件数
        Dim intEND As Integer             '' ヘッダーレコードの次のシーケンス番号
        Dim blnDenpErr As Boolean         '' 伝票エラーフラグ
        Dim intI As Integer               '' ループカウンター
        Dim intW As Integer               '' エラーシーケンス番号

        ' The row count is read back from the label that FncFile_Check fills, so that check must
        ' have run and loaded the rows before this routine.
        intRead_MAX = CInt(lblRead_Co.Text)
        intEND = 0
        blnDenpErr = False
        intW = 0
        ' A previous-key of all zeros is what the detail branch below treats as "no slip open
        ' yet", so the first detail row always starts a slip.
        gintBack_SDATE = 0
        gintBack_TENPO = 0
        gintBack_REGNO = 0
        gintBack_KUBN = 0
        gintBack_DENP = 0

        intEND = 0                                                              ''初期測
        blnDenpErr = False                                                      ''初期測

        ' Both sequence values are fetched before the loop. Every row's mintPRSEQ is copied from
        ' the 888 value, which this routine fetches only here, so all rows of one run share it.
        Call gobjCommDB.pfcGetUriitzSEQ_999()                                   ''SEQ取得（999）
        Call gobjCommDB.pfcGetUritzSEQ_888()                                    ''SEQ取得（888）

        ''【１】＞＞＞＞　連続No SET
        gdtbDenpErr.Clear()
        gdtbGyoErr.Clear()

        For intI = 1 To intRead_MAX Step 1
            ' Rows already marked with an error of 9 or more are skipped entirely: they neither
            ' change the previous-key nor become the remembered last good row.
            If gudtURTZ(intI).mintERR < 9 Then
                gintData_SDATE = gudtURTZ(intI).mintSDATE
                gintData_TENPO = gudtURTZ(intI).mintTENPO
                gintData_REGNO = gudtURTZ(intI).mintREGNO
                gintData_KUBN = gudtURTZ(intI).mintKUBN
                gintData_DENP = gudtURTZ(intI).mintDENP
                ' A row whose line number is 999 is handled as the header that closes a slip. A
                ' header seen after a slip error inherits the duplicate-slip error.
                If gudtURTZ(intI).mintGYO = 999 Then                            ''ヘッダー行
                    If blnDenpErr = True Then                                   ''伝票ヘッダー
                        gudtURTZ(intI).mstrErr = gudtURTZ(intI).mstrErr & ",(伝票重複エラー)"
                        gudtURTZ(intI).mintERR = 9
                    Else
                        blnDenpErr = False                                      ''初期測
                        ' The header takes the next line number after the details already counted.
                        ' For example, after three detail lines intEND becomes 4 and the header is
                        ' numbered 4.
                        intEND = intEND + 1
                        ''連続No SET（伝票）
                        Call SubUrtz_Denp_Set_999(intI)
                        ' Once the header has taken the current 999 value, a fresh one is fetched.
                        ' The current-key variables are then zeroed, so the previous-key stored at
                        ' the end of this pass is all zeros and the next detail row opens a new
                        ' slip.
                        Call gobjCommDB.pfcGetUriitzSEQ_999()
                        gintData_SDATE = 0
                        gintData_TENPO = 0
                        gintData_REGNO = 0
                        gintData_KUBN = 0
                        gintData_DENP = 0

                        ''連続No SET（行）
                        Call SubUrtz_Gyo_Set(intI, intEND)
                        ' A header row with the same slip key as the detail row before it closes
                        ' that slip, whose first line already stored and checked the key.
                        If (gudtURTZ(intI).mintSDATE = gintBack_SDATE And gudtURTZ(intI).mintTENPO = gintBack_TENPO And _
                            gudtURTZ(intI).mintREGNO = gintBack_REGNO And gudtURTZ(intI).mintKUBN = gintBack_KUBN And _
                            gudtURTZ(intI).mintDENP = gintBack_DENP) OrElse FncDENP_Check(intI) = False Then ''連続No SET（伝票）
                            ' FncGYO_Check returns True on a duplicate line and has already marked
                            ' the row itself, so no further action is needed in either branch.
                            If FncGYO_Check(intI) = False Then
                                ''OK
                                'WRITE
                            Else
                                'NG
                                ' 行重複エラー
                            End If
                        Else
                            ''エラー
                            blnDenpErr = True
                        End If
                        ' The header itself is marked as the end of its slip.
                        gudtURTZ(intI).mintLine = 999
                    End If
                Else                                                            ''明細行のとき
                    ' This branch runs for the first detail row of the run and for the first
                    ' detail row after any header, because both leave the previous-key at zero.
                    If gintBack_SDATE = 0 And _
                        gintBack_TENPO = 0 And _
                        gintBack_REGNO = 0 And _
                        gintBack_KUBN = 0 And _
                        gintBack_DENP = 0 Then                                  ''初回明細行
                        blnDenpErr = False                                      ''初期測
                        ' A new slip always restarts line numbering at 1, and the error flag of
                        ' the previous slip is dropped.
                        intEND = 1
                        ''連続No SET（伝票）
                        Call SubUrtz_Denp_Set(intI)
                        ''連続No SET（行）
                        Call SubUrtz_Gyo_Set(intI, intEND)
                        If FncDENP_Check(intI) = False Then                     ''連続No SET（伝票）
                            If FncGYO_Check(intI) = False Then
                                ''OK
                                'WRITE
                            Else
                                'NG
                                ' 行重複エラー
                            End If
                        Else
                            ''エラー
                            blnDenpErr = True
                        End If
                        ' mintLine 0 marks a row that does not end its slip. The end marker 999 is
                        ' written later onto the last good row, once the slip closes.
                        gudtURTZ(intI).mintLine = 0
                    Else
                        ' This caps a slip's size. intEND counts the lines already placed, so with
                        ' gintURDENGYO of 5, the sixth detail row with the same key starts a new
                        ' slip numbered from 1.
                        If intEND > gintURDENGYO - 1 Then                       ''行> 999行 OVER
                            blnDenpErr = False                                  ''初期測
                            intEND = 1
                            ''連続No SET（伝票）
                            Call SubUrtz_Denp_Set(intI)
                            ''連続No SET（行）
                            Call SubUrtz_Gyo_Set(intI, intEND)
                            If FncDENP_Check(intI) = False Then                 ''連続No SET（伝票）
                                If FncGYO_Check(intI) = False Then
                                    ''OK
                                    'WRITE
                                Else
                                    'NG
                                    ' 行重複エラー
                                End If
                            Else
                                ''エラー
                                blnDenpErr = True
                            End If
                            ' intW still points at the last good row of the slip being closed, so
                            ' that row, not the current one, receives the end-of-slip marker.
                            gudtURTZ(intW).mintLine = 999
                        ElseIf gintData_SDATE <> gintBack_SDATE Or _
                        gintData_TENPO <> gintBack_TENPO Or _
                        gintData_REGNO <> gintBack_REGNO Or _
                        gintData_KUBN <> gintBack_KUBN Or _
                        gintData_DENP <> gintBack_DENP Then                     ''KESS BREAK
                            blnDenpErr = False                                  ''初期測
                            intEND = 1
                            ''連続No SET（伝票）
                            Call SubUrtz_Denp_Set(intI)
                            ''連続No SET（行）
                            Call SubUrtz_Gyo_Set(intI, intEND)
                            If FncDENP_Check(intI) = False Then                 ''連続No SET（伝票）
                                If FncGYO_Check(intI) = False Then
                                    ''OK
                                    'WRITE
                                Else
                                    'NG
                                    ' 行重複エラー
                                End If
                            Else
                                ''エラー
                                blnDenpErr = True
                            End If
                            ' As with the size limit, the last good row of the closed slip is
                            ' marked as its end.
                            gudtURTZ(intW).mintLine = 999
                        Else                                                    ''INCRメント
                            ' Once a slip has failed its duplicate check, each following row with
                            ' the same key is marked with the same slip error and is not
                            ' renumbered.
                            If blnDenpErr = True Then
                                gudtURTZ(intI).mstrErr = gudtURTZ(intI).mstrErr & ",(伝票重複エラー)"
                                gudtURTZ(intI).mintERR = 9
                            Else
                                gudtURTZ(intI).mintLine = 0
                                intEND = intEND + 1
                                ''連続No SET（伝票）
                                Call SubUrtz_Denp_Set_999(intI)
                                ''連続No SET（行）
                                Call SubUrtz_Gyo_Set(intI, intEND)
                                If FncGYO_Check(intI) = True Then
                                    ''エラー
                                End If
                            End If
                        End If
                    End If
                End If
                ' The previous-key is taken from the current-key variables rather than from the
                ' row. After a header, these were zeroed above.
                gintBack_SDATE = gintData_SDATE
                gintBack_TENPO = gintData_TENPO
                gintBack_REGNO = gintData_REGNO
                gintBack_KUBN = gintData_KUBN
                gintBack_DENP = gintData_DENP

                ' Only rows with error 0 are remembered as candidates for the end-of-slip marker.
                ' Rows with errors 1 to 8 are renumbered but never marked.
                If gudtURTZ(intI).mintERR = 0 Then
                    intW = intI
                End If

            Else
            End If

        Next intI
        ' After the loop, the last good row of the final slip is marked as its end, because no
        ' later break occurs to do it.
        gudtURTZ(intW).mintLine = 999
        gintOK_Co = 0
        gintNG_Co = 0
        ' The counters are rebuilt from scratch over all rows: error 0 counts as OK and any other
        ' value, including 1, counts as NG. This differs from FncCSV_Data_処理, which keeps error 1
        ' in gintOKNG_Co.
        For intI = 1 To intRead_MAX Step 1
            If gudtURTZ(intI).mintERR = 0 Then
                gintOK_Co = gintOK_Co + 1
            Else
                gintNG_Co = gintNG_Co + 1
            End If
        Next intI
        lblOK_Co.Text = Format(gintOK_Co, "#,##0")
        lblNG_CO.Text = Format(gintNG_Co, "#,##0")
        lblOK_Co.Refresh()
        lblNG_CO.Refresh()

    End Sub
    ''' <summary>
    ''' 連続SEQ SET（伝票行）
    ''' </summary>
    Private Sub SubUrtz_Denp_Set(ByVal intI As Integer)
        ' Opens a slip. It stamps the 888 value and, when item 10's flag is 0, draws a new 999
        ' value and uses it as the slip number. With flag 1, the slip number read from the file is
        ' kept.
        With gudtURTZ(intI)
            .mintPRSEQ = gobjCommDB.mintUritzSEQ_888                            ''連続SEQ
            If gudt項目Data(10).intFlag = 0 Then
                Call gobjCommDB.pfcGetUriitzSEQ_999()
                .mintDENP = gobjCommDB.mintUritzSEQ_999
            Else

            End If
        End With
    End Sub
    ''' <summary>
    ''' 連続SEQ SET（伝票行）
    ''' </summary>
    Private Sub SubUrtz_Denp_Set_999(ByVal intI As Integer)
        ' Continues a slip. It applies the 999 value already held without drawing a new one, so
        ' later rows get the number the opening row received.
        With gudtURTZ(intI)
            .mintPRSEQ = gobjCommDB.mintUritzSEQ_888                            ''連続SEQ
            If gudt項目Data(10).intFlag = 0 Then
                .mintDENP = gobjCommDB.mintUritzSEQ_999
            Else
            End If
        End With
    End Sub

    ''' <summary>
    ''' When item 11's flag is 0, line numbers are generated from the caller's counter. Otherwise,
    ''' the line number read from the file is left unchanged.
    ''' </summary>
    Private Sub SubUrtz_Gyo_Set(ByVal intI As Integer, ByVal intLine As Integer)
        With gudtURTZ(intI)
            .mintPRSEQ = gobjCommDB.mintUritzSEQ_888                            ''連続SEQ
            If gudt項目Data(11).intFlag = 0 Then
                .mintGYO = intLine
            Else
            End If
        End With
    End Sub

    'キーチェック
    Private Function FncDENP_Check(ByVal intI As Integer) As Boolean
        Dim mblnFLG As Boolean

        mblnFLG = False

        ' Slip duplicates are only checked when item 10's flag is 1, meaning the slip numbers come
        ' from the file. Generated numbers skip the check and the function returns False.
        If gudt項目Data(10).intFlag = 1 Then
            '入力
            If FncIN_DENP_Check(intI) = False Then
                '外部チェック
                If FncOut_DENP_Check(intI) = False Then
                    'OK
                    'WRITE
                Else
                    '外部伝票重複エラー
                    With gudtURTZ(intI)
                        .mstrErr = .mstrErr & ",(外部伝票重複エラー)"
                        .mintERR = 9
                    End With
                    mblnFLG = True
                End If
            Else
                '伝票重複
                With gudtURTZ(intI)
                    .mstrErr = .mstrErr & ",(内部伝票重複エラー)"
                    .mintERR = 9
                End With
                mblnFLG = True
            End If
        End If
        Return mblnFLG

    End Function

    ''' <summary>
    ''' Returns True when the five-part slip key was already registered this run. Otherwise it
    ''' registers the key and returns False, so only the second and later occurrences are reported.
    ''' </summary>
    Private Function FncIN_DENP_Check(ByVal intI As Integer) As Boolean
        Dim objFindVals(4) As Object
        Dim dtrow As DataRow
        Dim mblnFLG As Boolean

        mblnFLG = False

        With gudtURTZ(intI)
            objFindVals(0) = .mintSDATE
            objFindVals(1) = .mintTENPO
            objFindVals(2) = .mintREGNO
            objFindVals(3) = .mintKUBN
            objFindVals(4) = .mintDENP

            ' Rows.Find with an array of values needs gdtbDenpErr to have a primary key over these
            ' five columns in this order. Without one, it throws rather than returning Nothing.
            dtrow = gdtbDenpErr.Rows.Find(objFindVals)

            If dtrow Is Nothing Then
                dtrow = gdtbDenpErr.NewRow
                dtrow("SDATE") = .mintSDATE
                dtrow("TENPO") = .mintTENPO
                dtrow("REGNO") = .mintREGNO
                dtrow("KUBN") = .mintKUBN
                dtrow("DENP") = .mintDENP
                gdtbDenpErr.Rows.Add(dtrow)

                mblnFLG = False         ''OK
            Else

                mblnFLG = True      ''ERR
            End If
        End With
        Return mblnFLG
    End Function

    ''' <summary>
    ''' Queries the stored sales data through gobjURTZ for a slip with exactly this key. Any nonzero
    ''' result from Fnc売上_Data_Chk is reported as a duplicate.
    ''' </summary>
    Private Function FncOut_DENP_Check(ByVal intI As Integer) As Boolean
        Dim mblnFLG As Boolean

        mblnFLG = False

        With gobjURTZ
            .mintKaisya = gintIni会社

            ' Setting each From and To bound to the same value pins the search to one date, store,
            ' register and slip.
            .intInS_Date_F = gudtURTZ(intI).mintSDATE
            .intInS_Date_T = gudtURTZ(intI).mintSDATE
            .intInTENPO_F = gudtURTZ(intI).mintTENPO
            .intInTENPO_T = gudtURTZ(intI).mintTENPO
            .intInREGNO_F = gudtURTZ(intI).mintREGNO
            .intInREGNO_T = gudtURTZ(intI).mintREGNO
            ' The customer and staff ranges are opened from 0 to the widest bound, so these fields
            ' do not narrow the search.
            .lngInKYAKU_F = 0
            .lngInKYAKU_T = 9999999999999
            .intInDENP_F = gudtURTZ(intI).mintDENP
            .intInDENP_T = gudtURTZ(intI).mintDENP
            .lngInTANTO_F = 0
            .lngInTANTO_T = 9999999999999

            If .Fnc売上_Data_Chk() = 0 Then
                mblnFLG = False         ''OK
            Else
                mblnFLG = True
            End If
        End With

        Return mblnFLG
    End Function


    ''' <summary>
    ''' Returns True and marks the row with error 9 when the six-part key of slip plus line number
    ''' was already registered this run.
    ''' </summary>
    Private Function FncGYO_Check(ByVal intI As Integer) As Boolean
        Dim objFindVals(5) As Object
        Dim mblnFLG As Boolean

        Dim dtrow As DataRow

        mblnFLG = False

        ' Generated line numbers (flag 0) are not checked for duplicates and always return False.
        ' Only line numbers taken from the file are checked.
        If gudt項目Data(11).intFlag = 0 Then
            '行
        Else
            With gudtURTZ(intI)

                objFindVals(0) = .mintSDATE
                objFindVals(1) = .mintTENPO
                objFindVals(2) = .mintREGNO
                objFindVals(3) = .mintKUBN
                objFindVals(4) = .mintDENP
                objFindVals(5) = .mintGYO


                ' As with the slip table, Find needs gdtbGyoErr to have a six-column primary key
                ' in this order.
                dtrow = gdtbGyoErr.Rows.Find(objFindVals)
                If dtrow Is Nothing Then
                    dtrow = gdtbGyoErr.NewRow
                    dtrow("SDATE") = .mintSDATE
                    dtrow("TENPO") = .mintTENPO
                    dtrow("REGNO") = .mintREGNO
                    dtrow("KUBN") = .mintKUBN
                    dtrow("DENP") = .mintDENP
                    dtrow("GYO") = .mintGYO
                    gdtbGyoErr.Rows.Add(dtrow)
                    mblnFLG = False         ''OK
                Else
                    .mstrErr = .mstrErr & ",(行重複エラー)"
                    .mintERR = 9
                    mblnFLG = True
                End If
            End With
        End If
        Return mblnFLG

    End Function

    ''' <summary>
    ''' FILE存在チェック
    '''  良品データファイル
    '''  不願品データファイル
    ''' </summary>
    Private Function FncFile_Check() As Boolean
        Dim blnFlg As Boolean
        Dim sr As System.IO.StreamReader
        Dim strDataBuffer As String
        Dim i As Integer

        ' Each stage runs only if the previous ones succeeded, and the first failure is shown or
        ' logged and returned as False. A missing OK or NG file is not an error, since no open is
        ' attempted.
        blnFlg = True

        '読み込みファイルのチェック

        If System.IO.File.Exists(gstrReadFile) Then                             ''読込ファイルの存在チェック
            Try
                ''open
                Fs_READ = System.IO.File.Open(gstrReadFile, IO.FileMode.Open, IO.FileAccess.ReadWrite)
                ' The test handle is closed before counting, so the StreamReader can open the same
                ' file.
                Fs_READ.Close()


                sr = New System.IO.StreamReader(gstrReadFile, System.Text.Encoding.Default)

                i = 0

                '１行ずつ読み込む
                While sr.Peek() <> -1
                    ' The line contents are read only to advance. Only the count is kept.
                    i = i + 1
                    strDataBuffer = sr.ReadLine()
                End While

                '最後の行取り込まない（ EOF)
                If gint1LineFlag > 0 Then
                    i = i - 1
                End If

                If gint2LineFlag > 0 Then
                    i = i - 1
                End If

                sr.Close()

                ' The file is reopened exclusively and left open in Fs_READ, so it stays locked
                ' against other processes while the run continues. gblnRead_File_Lock records that
                ' it is held.
                Fs_READ = System.IO.File.Open(gstrReadFile, IO.FileMode.Open, IO.FileAccess.ReadWrite)
                gblnRead_File_Lock = True
                ' The formatted count in this label is what SubITEM_SEQ_Set later reads back as
                ' its row limit.
                lblRead_Co.Text = Format(i, "#,##0")
                gintRead_Max = i
                lblRead_Co.Refresh()

            Catch ex As Exception
                If gblnAutoRun = False Then
                    MsgBox("読込ファイルは使用中です。")
                    gobjCommDB.psbログ出力("読込ファイルは使用中です。")
                Else
                    gobjCommDB.psbログ出力("読込ファイルは使用中です。")
                End If

                blnFlg = False
            End Try
        Else
            If gblnAutoRun = False Then
                MsgBox("処理対象はありませんでした。")
                gobjCommDB.psbログ出力("処理対象はありませんでした。")
            Else
                gobjCommDB.psbログ出力("処理対象はありませんでした。")
            End If
            blnFlg = False

        End If

        If blnFlg = True Then
            '読み込みファイルOKの場合、正常終了ファイルOPEN
            If System.IO.File.Exists(gstrOKFile) Then                           ''読込ファイルの存在チェック
                Try
                    ' Holding the OK and NG files open exclusively reserves them for this run. The
                    ' lock flags record which handles were obtained.
                    Fs_OK = System.IO.File.Open(gstrOKFile, IO.FileMode.Open, IO.FileAccess.ReadWrite)
                    gblnOK_File_Lock = True
                Catch ex As Exception
                    If gblnAutoRun = False Then
                        MsgBox("正常読込ファイルは使用中です。")
                        gobjCommDB.psbログ出力("正常読込ファイルは使用中です。")
                    Else
                        gobjCommDB.psbログ出力("正常読込ファイルは使用中です。")
                    End If
                    blnFlg = False
                End Try
            Else

            End If
        End If

        If blnFlg = True Then
            '読み込みファイルOKの場合、エラー終了ファイルOPEN
            If System.IO.File.Exists(gstrNGFile) Then                           ''読込ファイルの存在チェック
                Try
                    Fs_NG = System.IO.File.Open(gstrNGFile, IO.FileMode.Open, IO.FileAccess.ReadWrite)
                    gblnNG_File_Lock = True
                Catch ex As Exception
                    If gblnAutoRun = False Then
                        MsgBox("エラーファイルは使用中です。")
                        gobjCommDB.psbログ出力ERR_LOG(gstrPGMID, "エラーファイルは使用中です。", Nothing)
                    Else
                        gobjCommDB.psbログ出力ERR_LOG(gstrPGMID, "エラーファイルは使用中です。", Nothing)
                    End If

                    blnFlg = False
                End Try
            Else

            End If
        End If
        Return blnFlg
    End Function

    ''' <summary>
    ''' CSVデータのチェック 
    ''' </summary>
    ''' <param name="strData">読込データ</param>
    ''' <param name="intLine">行</param>
    Private Function FncCSV_Data_処理(ByVal strData As String, ByVal intLine As Integer) As Boolean
        Dim mblnFlg As Boolean
        Dim mintI As Integer    'add 20120223
        Dim intK As Integer

        Dim strArray() As String
        ' The line is split on every comma. Double quotes are removed from each field afterwards,
        ' when it is passed to the column check.
        strArray = Split(strData, ",")

        mblnFlg = True

        ' A line with fewer fields than the configured column count is rejected as a whole.
        ' FncCSV_Data_Set records 92 as "9" and 91 with the field count, and no field is checked.
        If strArray.Length < gintMax_URTZMcolam Then
            FncCSV_Data_Set(intLine, 92, "9")
            FncCSV_Data_Set(intLine, 91, "全体長(" & strArray.Length & ")")
            mblnFlg = False
        Else
            With gudtURTZ(intLine)

                ' Date, store, register and class get defaults before the columns are processed:
                ' today's date as a yyyyMMdd integer, the configured store, register 909 and class
                ' 1.
                .mintSDATE = CInt(Format(Now, "yyyyMMdd"))
                .mintTENPO = gintIni店舗
                .mintREGNO = 909
                .mintKUBN = 1
                ''規約上

                .mintDDATE = .mintSDATE             ''売上
                .mlngKYAKU = 0

                ' For each field position, every enabled item from 2 to 150 whose configured
                ' column equals the position plus one receives that field. For example, an item
                ' with column 3 gets strArray(2), and several items may share one column.
                For mintI = 0 To (gintMax_URTZMcolam - 1)
                    For intK = 2 To 150
                        If gudt項目Data(intK).intFlag = 1 Then
                            If gudt項目Data(intK).intColam = mintI + 1 Then

                                If FncCSV_Data_Check_Main(intLine, intK, Replace(strArray(mintI), """", "")) = True Then
                                    ' OK Next
                                Else
                                    ' Error
                                    mblnFlg = False
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                    ' The inner Exit For leaves only the item scan, so this second test is what
                    ' stops the scan over columns.
                    If mblnFlg = False Then
                        Exit For
                    End If
                Next
            End With
        End If


        ' The row's outcome is decided by the error code that the column checks recorded, not by
        ' mblnFlg. Code 0 is enriched and counted as OK, code 1 goes to gintOKNG_Co, and anything
        ' else is counted as NG.
        If gudtURTZ(intLine).mintERR = 0 Then

            With gobjSyohn
                ' The product object is cleared first, so values from the previous row cannot
                ' carry over into this row's lookup.
                .sub商品_Clear_All()
                Call subSyohn_Data_GET(intLine)             ''商品マスタ以外も

            End With


            ' 課税区分が"1"(内税)の時
            If gudt項目Data(18).intCheck = 0 Then                              ''消費税区分

                gudtURTZ(intLine).mintTAXKUBN = 1               '' 課税区分

            Else
                ' 課税区分が"1"(内税)以外の時
                If gudtURTZ(intLine).mintTAXKUBN = 9 Then               '' 課税区分

                    ' Department data is fetched only when item 18 has its check enabled and the
                    ' row's tax class is 9.
                    Call subBUMON_Data_GET(intLine)

                End If
            End If

            subDKINUKIN_SYORI(intLine)

            gintOK_Co = gintOK_Co + 1

        ElseIf gudtURTZ(intLine).mintERR = 1 Then
            gintOKNG_Co = gintOKNG_Co + 1
        Else
            gintNG_Co = gintNG_Co + 1
        End If

        Return mblnFlg

    End Function


    ''' <summary>
    ''' Failures are recorded through FncCSV_Data_Set as items 90 and 91, with a suffix naming the
    ''' failed check, rather than through the return value, which stays True. Only a value that
    ''' passes every check is stored under its own item number.
    ''' </summary>
    Private Function FncCSV_Data_Check_Main(ByVal intLine As Integer, ByVal intXml As Integer, ByVal strData As String) As Boolean
        ''intLine 行
        ''intXml XMLNo
        ''strData データ
        Dim mblnFlg As Boolean
        Dim intByte As Integer
        Dim STRITEM_NAME As String
        Dim intNull As Integer
        Dim intNumeric As Integer
        Dim intZero As Integer

        mblnFlg = True

        STRITEM_NAME = Trim(gudt項目Data(intXml).strName)
        intNumeric = gudt項目Data(intXml).intNumeric
        intZero = gudt項目Data(intXml).intZero
        intByte = gudt項目Data(intXml).intByte
        intNull = gudt項目Data(intXml).intNull
        ' In Visual Basic, comparing a string with Nothing also matches an empty string, so an
        ' empty field takes this branch. A field made only of quotes is emptied when they are
        ' removed.
        If strData = Nothing Then
            'Dataがない時NullCHK
            If intNull = 0 Then
                'NULL無し×
                If intNumeric = 0 Then
                    'NonNumeric(文字)
                    strData = " "
                Else
                    'Numeric(数字)
                    strData = "0"
                End If
            Else
                'NULLエラー
                FncCSV_Data_Set(intLine, 90, "1")
                FncCSV_Data_Set(intLine, 91, STRITEM_NAME & "(Nu)")
            End If
        Else
            '数字だけCHKでOK

            If FncNumeric_check(strData, intNumeric) = True Then
                'OK

                If FncZero_check(strData, intZero, intNumeric) = True Then
                    'ZERO Check OK
                    If FncByte_check(strData, intByte, intNumeric) = True Then

                        '数量チェックのみ
                        If FncByte_check2(strData, intByte, intNumeric) = True Then
                            ''点数は１０００点未満
                            FncCSV_Data_Set(intLine, intXml, strData)
                        Else
                            FncCSV_Data_Set(intLine, 90, "1")
                            FncCSV_Data_Set(intLine, 91, STRITEM_NAME & "(B2)")
                        End If
                    Else
                        '桁数エラー
                        FncCSV_Data_Set(intLine, 90, "1")
                        FncCSV_Data_Set(intLine, 91, STRITEM_NAME & "(B)")
                    End If
                Else
                    ' ZEROはダメ
                    FncCSV_Data_Set(intLine, 90, "1")
                    FncCSV_Data_Set(intLine, 91, STRITEM_NAME & "(Z)")
                End If
            Else
                '数値ですエラー
                FncCSV_Data_Set(intLine, 90, "1")
                FncCSV_Data_Set(intLine, 91, STRITEM_NAME & "(N)")
            End If
        End If
        Return mblnFlg
    End Function
    'Numeric
    Private Function FncNumeric_check(ByVal strData As String, ByVal intNumeric As Integer) As Boolean
        Dim mblnFlg As Boolean

        mblnFlg = True

        If intNumeric <> 0 Then
            If IsNumeric(strData) Then
                '数値ですOK

            Else
                '数値ですエラー
                mblnFlg = False
            End If
        End If

        Return mblnFlg
    End Function
    'ZeroCHK
    Private Function FncZero_check(ByVal strData As String, ByVal intZero As Integer, ByVal intNumeric As Integer) As Boolean
        Dim mblnFlg As Boolean

        mblnFlg = True

        If intNumeric = 1 Then
            If intZero = 1 Then
                If CLng(strData) = 0 Then
                    ' ZEROはダメ
                    mblnFlg = False
                Else
                    ' ZEROは可      
                End If
            End If
        End If

        Return mblnFlg

    End Function

    'BYTE_Check
    Private Function FncByte_check(ByVal strData As String, ByVal intByte As Integer, ByVal intnumeric As Integer) As Boolean
        Dim mblnFlg As Boolean      'OK ="True" NG="FALSE"
        Dim intW As Integer
        Dim lngW As Long

        mblnFlg = True

        If intnumeric = 0 Then
            ' Text length is measured in Shift_JIS bytes, where a full-width character counts as
            ' 2. Three full-width characters are 6 bytes and fail an intByte of 5.
            intW = Shift_JIS.GetByteCount(strData)
            If intW > intByte Then
                mblnFlg = False
            End If
        Else

            ' For numeric items, intByte acts as a digit count: an intByte of 3 allows values up
            ' to 999, so "1000" fails. After CLng rounding, "999.4" passes, and negative values
            ' never exceed this bound.
            lngW = (10 ^ intByte) - 1
            If CLng(strData) > lngW Then
                mblnFlg = False
            End If
        End If

        Return mblnFlg

    End Function
    'BYTE_Check2     ''数量(2)関連チェック
    Private Function FncByte_check2(ByVal strData As String, ByVal intByte As Integer, ByVal intnumeric As Integer) As Boolean
        Dim mblnFlg As Boolean      'OK ="True" NG="FALSE"

        mblnFlg = True
        ' Only items with intNumeric 2 are limited, and the decimal value must not exceed 100.
        ' "100" passes and "100.5" fails with the B2 suffix.
        If intnumeric = 2 Then
            ''前方からのチェック（項番２）

            If CDec(strData) > 100 Then
                mblnFlg = False
            End If


        End If

        Return mblnFlg
    End Function

End Class
