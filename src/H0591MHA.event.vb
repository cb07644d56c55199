' Drives the main screen of a CSV import. When first shown, it loads the screen definition, builds
' the read, OK and error file paths, sets up the header and function-key panels, and confirms a
' staff code before any work starts. Function-key numbers reach CntFP_cntFkey_Down from the panel
' and pick reading, executing, error output, printing or definition editing. The Fkey array holds
' the saved enable state of keys 1 to 24: handlers edit it, and subFkey_Function pushes it back to
' the panel. Staff entry runs through subTANTO_Get and subHome_Key_Down, which call each other
' until a code is accepted or the picker is cancelled. Auto-run mode performs read and execute
' unattended and then closes the form, and closing saves settings and releases the shared objects.
Partial Public Class mFrmH0591MHA
    Inherits System.Windows.Forms.Form

    '１．システム変数定義
    '２．イベントプロシージャー
    '３．アクションプロシージャー
    '**************************************************
    '　変数定義
    '**************************************************

    '   DataError フラグ

    '**************************************************
    '　　処理概要：プロージャー
    '**************************************************


    Private Sub mFrmH0591MHA_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        ' Startup runs in a fixed order: reset options, load the definition, build paths, build
        ' the panels, copy the key states into Fkey, confirm a staff code, and only then load data
        ' or auto-run.
        Dim intI As Integer
        '   オプション項目
        For intI = 0 To 80
            ' The loop bounds 0 To 80 are inclusive, so all 81 option flags are cleared before
            ' anything else runs.
            gobjSyohn.mbln有効(intI) = False
        Next

        ' Command() returns the command-line arguments as a single string, which is kept in
        ' mstrCommand.
        mstrCommand = Command()

        subXml_画面定義_Read()

        ' The paths are built only after subXml_画面定義_Read has run, from entries 201, 202 and 203
        ' of gudt項目Data, each as folder (strDummy) plus "\" plus name. No extension is added to
        ' the read path.
        gstrReadFile = gudt項目Data(201).strDummy + "\" + gudt項目Data(201).strName
        ' The OK file name gets an underscore, today's date as eight digits (yyyyMMdd) and ".csv",
        ' so each day writes to a separately named file. The error file gets only ".csv".
        gstrOKFile = gudt項目Data(202).strDummy + "\" + gudt項目Data(202).strName + "_" + Format(Now, "yyyyMMdd") + ".csv"
        gstrNGFile = gudt項目Data(203).strDummy + "\" + gudt項目Data(203).strName + ".csv"


        '   ２．初期処理
        '   ハーダー
        CntHP.mcntHP_Init()

        '   ファンクション
        CntFP.mcntFP_Init()

        ' The window caption is set to a single space because the header panel shows the title.
        Me.Text = " "

        '   ハーダー
        CntHP.mcntHP_NAME(0) = gHeaderTitle
        ' Header slots 0 to 8 hold title, program id, version, then label/value pairs for store,
        ' terminal and staff. Slot 9 is filled later with the staff name or a not-registered
        ' notice.
        CntHP.mcntHP_NAME(1) = gstrPGMID
        CntHP.mcntHP_NAME(2) = gstrVER
        CntHP.mcntHP_NAME(3) = "店舗番号:"
        ' The "####0" format drops leading zeros but always shows at least one digit, so 7 becomes
        ' "7" and 0 becomes "0".
        CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
        CntHP.mcntHP_NAME(5) = "端末番号:"
        CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
        CntHP.mcntHP_NAME(7) = "担当者:"
        CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")
        CntHP.mcntHP_Disp()

        '   ファンクション
        CntFP.mcntFPintF_FUNC(0) = True
        ' Each key slot sets enabled flag, key label, button caption, back colour and fore colour.
        ' Slot 0 is only switched on.
        CntFP.mcntFPintF_FUNC(1) = True : CntFP.mcntFPstrL_NAME(1) = "F1" : CntFP.mcntFPstrB_NAME(1) = "終了" : CntFP.mcntFPcolBColor(1) = Color.LightCoral : CntFP.mcntFPcolFColor(1) = Color.Black
        CntFP.mcntFPintF_FUNC(3) = True : CntFP.mcntFPstrL_NAME(3) = "F3" : CntFP.mcntFPstrB_NAME(3) = "中止" : CntFP.mcntFPcolBColor(3) = Color.LightPink : CntFP.mcntFPcolFColor(3) = Color.Red
        CntFP.mcntFPintF_FUNC(5) = True : CntFP.mcntFPstrL_NAME(5) = "F5" : CntFP.mcntFPstrB_NAME(5) = "ｴﾗｰ表示" : CntFP.mcntFPcolBColor(5) = gcolBフリー : CntFP.mcntFPcolFColor(5) = gcolFフリー
        CntFP.mcntFPintF_FUNC(6) = True : CntFP.mcntFPstrL_NAME(6) = "F6" : CntFP.mcntFPstrB_NAME(6) = "ｴﾗｰ印字" : CntFP.mcntFPcolBColor(6) = gcolB新規 : CntFP.mcntFPcolFColor(6) = gcolF新規
        CntFP.mcntFPintF_FUNC(7) = True : CntFP.mcntFPstrL_NAME(7) = "F7" : CntFP.mcntFPstrB_NAME(7) = "ｴﾗｰＰＤＦ" : CntFP.mcntFPcolBColor(7) = gcolB変更 : CntFP.mcntFPcolFColor(7) = gcolF変更
        CntFP.mcntFPintF_FUNC(8) = True : CntFP.mcntFPstrL_NAME(8) = "F8" : CntFP.mcntFPstrB_NAME(8) = "ｴﾗｰCSV" : CntFP.mcntFPcolBColor(8) = gcolB削除 : CntFP.mcntFPcolFColor(8) = gcolF削除
        CntFP.mcntFPintF_FUNC(9) = True : CntFP.mcntFPstrL_NAME(9) = "F9" : CntFP.mcntFPstrB_NAME(9) = "定義確認" : CntFP.mcntFPcolBColor(9) = gcolB印字 : CntFP.mcntFPcolFColor(9) = gcolF印字
        CntFP.mcntFPintF_FUNC(10) = True : CntFP.mcntFPstrL_NAME(10) = "F10" : CntFP.mcntFPstrB_NAME(10) = "読込" : CntFP.mcntFPcolBColor(10) = Color.LightGray : CntFP.mcntFPcolFColor(10) = Color.Black
        ' Slot 11 (search) starts disabled, even though it has a caption and colours.
        CntFP.mcntFPintF_FUNC(11) = False : CntFP.mcntFPstrL_NAME(11) = "F11" : CntFP.mcntFPstrB_NAME(11) = "検索" : CntFP.mcntFPcolBColor(11) = Color.LightGray : CntFP.mcntFPcolFColor(11) = Color.Black
        CntFP.mcntFPintF_FUNC(12) = True : CntFP.mcntFPstrL_NAME(12) = "F12" : CntFP.mcntFPstrB_NAME(12) = "実行" : CntFP.mcntFPcolBColor(12) = Color.WhiteSmoke : CntFP.mcntFPcolFColor(12) = Color.DarkGreen
        CntFP.mcntFPintF_FUNC(13) = True : CntFP.mcntFPstrL_NAME(13) = "F1 " : CntFP.mcntFPstrB_NAME(13) = "担当者" : CntFP.mcntFPcolBColor(13) = Color.LightGray : CntFP.mcntFPcolFColor(13) = Color.Black

        ' Slots above 12 carry the key labels again with a trailing space: 21 = 12 + 9 shows "F9
        ' ", 17 = 12 + 5 shows "F5 ", 13 = 12 + 1 shows "F1 ".
        CntFP.mcntFPintF_FUNC(21) = True : CntFP.mcntFPstrL_NAME(21) = "F9 " : CntFP.mcntFPstrB_NAME(21) = "定義変更" : CntFP.mcntFPcolBColor(21) = Color.LightPink : CntFP.mcntFPcolFColor(21) = Color.Red
        CntFP.mcntFPintF_FUNC(17) = True : CntFP.mcntFPstrL_NAME(17) = "F5 " : CntFP.mcntFPstrB_NAME(17) = "設定" : CntFP.mcntFPcolBColor(17) = Color.LightGray : CntFP.mcntFPcolFColor(17) = Color.Black
        '********************************************
        'イベントON、OFF設定（手動、自動）

        For intI = 1 To 24
            ' The enable state is copied into Fkey here. From now on Fkey is the copy the handlers
            ' change, and subFkey_Function writes it back to the panel.
            Fkey(intI) = CntFP.mcntFPintF_FUNC(intI)
        Next

        ' Display mode 1 is the normal key page. Mode 2 is shown while Shift is held, and mode 5
        ' is used after a message is put into mcntFPstrMsg.
        CntFP.cntsubFP_Disp(1)
        Call sub画面初期化()

        '   ３．データセット
        SubOK_FIle_Delete()

        ' The cancel flag must be False, or subTANTO_Get skips the staff check entirely.
        mblnChk_Cancel = False
        Call subTANTO_Get(False)

        '   手動　2009.09.11
        CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")
        ' The staff slot is reread as a number. While it is 0 or less, the check is repeated, so
        ' startup cannot continue without a positive staff code.
        Do While CLng(CntHP.mcntHP_NAME(8)) <= 0
            Call subTANTO_Get(False)
        Loop
        CntHP.mcntHP_Disp()
        SubDataTable_set()
        '   自動実行
        If gblnAutoRun Then

            ' Auto-run runs execute only when read succeeds. Each failure is logged with the
            ' program id, and the form closes either way, so the FormClosed save also happens
            ' after auto-run.
            gobjCommDB.psbログ出力("自動実行開始しました。")
            If FncCSV読込処理() Then
                If Fnc実行処理() Then
                Else
                    gobjCommDB.psbログ出力ERR_LOG(gstrPGMID, "実行処理失敗しました。", Nothing)
                End If
            Else
                gobjCommDB.psbログ出力ERR_LOG(gstrPGMID, "読込処理失敗しました。", Nothing)
            End If

            gobjCommDB.psbログ出力("自動実行終了しました。")

            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Copies slots 1 to 24 of Fkey back to the panel and redraws the normal page. Handlers call it
    ''' after changing Fkey, because panel flags changed directly are not remembered in Fkey.
    ''' </summary>
    Private Sub subFkey_Function()
        Dim intI As Integer
        For intI = 1 To 24
            CntFP.mcntFPintF_FUNC(intI) = Fkey(intI)
        Next

        CntFP.cntsubFP_Disp(1)
    End Sub
    Private Sub subTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Stores whichever control is active when the handler runs in mconCONTROL.
        mconCONTROL = Me.ActiveControl

    End Sub


    ''' <summary>
    ''' F1 to F24 are turned into 1 to 24 by offset from Keys.F1, so F12 gives 12 - 1 + 1... that
    ''' is, F12 gives 12. Shift switches the panel to page 2, and KeyUp switches it back.
    ''' </summary>
    Private Sub mFrmH0591MHA_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.ShiftKey Then
            CntFP.cntsubFP_Disp(2)

        ElseIf e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F24 Then
            CntFP.cntFkey_Down_Chk(e.KeyCode - Keys.F1 + 1)

        ElseIf e.KeyCode = Keys.Home Then

        End If

    End Sub


    Private Sub subForcus実行(ByVal intTabIndex As Integer)

    End Sub

    Private Sub mFrmH0591MHA_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp

        If e.KeyCode = Keys.ShiftKey Then
            CntFP.cntsubFP_Disp(1)
        End If
        ' Every key-up is marked handled, not just Shift.
        e.Handled = True

    End Sub

    Private Sub CntFP_cntFkey_Mouse(ByVal e As Boolean, ByVal intI As Integer) Handles CntFP.cntFkey_Mouse

    End Sub

    ''' <summary>
    ''' e is the function number from the panel. Numbers with no Case, such as 2 or 4, fall through
    ''' with no action.
    ''' </summary>
    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
        Dim intRtn As Integer

        Select Case e
            Case 1
                '終了
                Me.Close()

            Case 3
                Call sub画面初期化()

            Case 5
                Dim frmPrint As mFrmRptPrint

                frmPrint = New mFrmRptPrint
                ' gintPrintType tells the report form what to produce: 1 for the screen view, 2
                ' for printing, 3 for the PDF preview.
                gintPrintType = 1
                frmPrint.ShowDialog()
                frmPrint = Nothing

            Case 6

                Dim frmPrint As mFrmRptPrint
                frmPrint = New mFrmRptPrint
                gintPrintType = 2
                With gobjCommDB
                    If .FncGET_MSG(24, 24) Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                CntFP.cntsubFP_Disp(5)
                ' Refresh repaints the panel at once, so message 24 is visible before the modal
                ' report dialog blocks the thread. Message 25 is shown after the dialog returns.
                CntFP.Refresh()
                frmPrint.ShowDialog()
                frmPrint = Nothing

                With gobjCommDB
                    If .FncGET_MSG(25, 25) Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                CntFP.cntsubFP_Disp(5)


            Case 7
                Dim frmPrint As mFrmRptPrint
                frmPrint = New mFrmRptPrint

                With gobjCommDB
                    If .FncGET_MSG(28, 28) Then
                        ' Message 28 is displayed before FncPDFFile_Out runs. The report form is
                        ' created here even when the preview is not opened.
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                CntFP.cntsubFP_Disp(5)
                intRtn = FncPDFFile_Out()

                ' The PDF preview opens only when FncPDFFile_Out returns 0.
                If intRtn = 0 Then
                    gintPrintType = 3
                    frmPrint.ShowDialog()
                    frmPrint = Nothing
                End If

            Case 8

                subＣＳＶ書出処理()


            Case 9
                Dim frmInput As FrmH0591MHA_変更

                frmInput = New FrmH0591MHA_変更

                ' F9 opens the definition editor read-only. Editing goes through slot 21, which
                ' copies the whole definition first.
                frmInput.gblnRead_only = True
                frmInput.ShowDialog()
                frmInput = Nothing
                CntFP.cntsubFP_Disp(1)


            Case 11
                If Not FncCSV検索処理() Then
                    Call sub画面初期化()
                Else
                    ' A successful search replaces the read path built from definition entry 201
                    ' with the chosen file, both on screen and in gstrReadFile.
                    txtRead_File.Text = gstrCSV_File_Name
                    gstrReadFile = gstrCSV_File_Name
                End If

            Case 10

                '読込
                If Not FncCSV読込処理() Then
                    ' A failed read resets the screen through sub画面初期化. Fkey is left untouched
                    ' here.
                    Call sub画面初期化()
                Else

                    Me.lblOK_Co.Text = Format(gintOK_Co, "#0")
                    Me.lblOKNG_Co.Text = Format(gintOKNG_Co, "#0")
                    Me.lblNG_CO.Text = Format(gintNG_Co, "#0")
                    Fkey(1) = True
                    Fkey(3) = True
                    ' The error keys F5 to F8 are enabled only when there are OK-with-error or
                    ' error rows. For example, 3 OK, 0 OK-with-error and 0 error rows gives 0 and
                    ' disables them.
                    If gintOKNG_Co + gintNG_Co = 0 Then
                        Fkey(5) = False
                        Fkey(6) = False
                        Fkey(7) = False
                        Fkey(8) = False
                    Else
                        Fkey(5) = True
                        Fkey(6) = True
                        Fkey(7) = True
                        Fkey(8) = True

                    End If
                    ' After a read, loading, search, definition view and edit, settings and staff
                    ' change are all locked. Only exit, cancel, the error outputs and execute can
                    ' remain active.
                    Fkey(10) = False
                    Fkey(9) = False
                    Fkey(11) = False

                    ' Execute (F12) is enabled only when some rows can be posted, counting OK plus
                    ' OK-with-error rows. With 0 OK and 2 OK-with-error rows it stays on.
                    If gintOK_Co + gintOKNG_Co = 0 Then
                        Fkey(12) = False


                    Else
                        Fkey(12) = True
                    End If
                    Fkey(13) = False
                    Fkey(21) = False
                    Fkey(17) = False

                    subFkey_Function()

                    ' Focus moves to the execute key so Enter can act on it next.
                    Call CntFP.cntsubFP_Focus(12)

                End If

            Case 12
                Call Fnc実行処理()

            Case 13
                ' Setting the cancel flag before the picker opens stops subTANTO_Get from checking
                ' a code while the dialog is in use. The picker clears the flag again when a staff
                ' code is chosen.
                mblnChk_Cancel = True
                Call subHome_Key_Down(0)
            Case 17
                Dim frmInput As FrmH0591MHA_設定

                frmInput = New FrmH0591MHA_設定
                frmInput.ShowDialog()
                frmInput = Nothing
                CntFP.cntsubFP_Disp(1)

            Case 21
                Dim frmInput As FrmH0591MHA_変更

                frmInput = New FrmH0591MHA_変更
                ' Every definition field is copied one by one into the editor. A field added to
                ' mXml画面定義 must also be copied here, or the editor will not receive its value.
                frmInput.mXml画面定義.Xml名称 = mXml画面定義.Xml名称
                frmInput.mXml画面定義.Xmlタイトル = mXml画面定義.Xmlタイトル
                frmInput.mXml画面定義.Xml種別 = mXml画面定義.Xml種別
                frmInput.mXml画面定義.Xmlヘダー = mXml画面定義.Xmlヘダー
                frmInput.mXml画面定義.Xml処理日付 = mXml画面定義.Xml処理日付
                frmInput.mXml画面定義.Xml店舗 = mXml画面定義.Xml店舗
                frmInput.mXml画面定義.Xmlレジ = mXml画面定義.Xmlレジ
                frmInput.mXml画面定義.Xml区分 = mXml画面定義.Xml区分
                frmInput.mXml画面定義.Xml履歴 = mXml画面定義.Xml履歴
                frmInput.mXml画面定義.Xmlカード = mXml画面定義.Xmlカード
                frmInput.mXml画面定義.Xml伝票日付 = mXml画面定義.Xml伝票日付
                frmInput.mXml画面定義.Xml伝票番号 = mXml画面定義.Xml伝票番号
                frmInput.mXml画面定義.Xml行番号 = mXml画面定義.Xml行番号
                frmInput.mXml画面定義.Xml担当者 = mXml画面定義.Xml担当者
                frmInput.mXml画面定義.Xml仕入先 = mXml画面定義.Xml仕入先
                frmInput.mXml画面定義.Xmlメーカー = mXml画面定義.Xmlメーカー
                frmInput.mXml画面定義.Xml部門 = mXml画面定義.Xml部門
                frmInput.mXml画面定義.Xml部門客数 = mXml画面定義.Xml部門客数
                frmInput.mXml画面定義.Xml商品 = mXml画面定義.Xml商品
                frmInput.mXml画面定義.Xmlミックス = mXml画面定義.Xmlミックス
                frmInput.mXml画面定義.Xml委託 = mXml画面定義.Xml委託
                frmInput.mXml画面定義.Xml特売 = mXml画面定義.Xml特売
                frmInput.mXml画面定義.Xml税区分 = mXml画面定義.Xml税区分
                frmInput.mXml画面定義.Xml数量 = mXml画面定義.Xml数量
                frmInput.mXml画面定義.Xml原価 = mXml画面定義.Xml原価
                frmInput.mXml画面定義.Xml原価S = mXml画面定義.Xml原価S
                frmInput.mXml画面定義.Xml売価 = mXml画面定義.Xml売価
                frmInput.mXml画面定義.Xml売価S = mXml画面定義.Xml売価S
                frmInput.mXml画面定義.Xml売上売価 = mXml画面定義.Xml売上売価
                frmInput.mXml画面定義.Xml売上売価S = mXml画面定義.Xml売上売価S
                frmInput.mXml画面定義.Xml原価合計 = mXml画面定義.Xml原価合計
                frmInput.mXml画面定義.Xml原価合計S = mXml画面定義.Xml原価合計S
                frmInput.mXml画面定義.Xml売価合計 = mXml画面定義.Xml売価合計
                frmInput.mXml画面定義.Xml売価合計S = mXml画面定義.Xml売価合計S
                frmInput.mXml画面定義.Xml売上売価合計 = mXml画面定義.Xml売上売価合計
                frmInput.mXml画面定義.Xml売上売価合計S = mXml画面定義.Xml売上売価合計S
                frmInput.mXml画面定義.Xml値引区分 = mXml画面定義.Xml値引区分
                frmInput.mXml画面定義.Xml値引 = mXml画面定義.Xml値引
                frmInput.mXml画面定義.Xml値引S = mXml画面定義.Xml値引S
                frmInput.mXml画面定義.Xml小計按分 = mXml画面定義.Xml小計按分
                frmInput.mXml画面定義.Xmlミックス按分 = mXml画面定義.Xmlミックス按分
                frmInput.mXml画面定義.Xml税金按分 = mXml画面定義.Xml税金按分
                frmInput.mXml画面定義.Xml客層 = mXml画面定義.Xml客層
                frmInput.mXml画面定義.Xml客層1 = mXml画面定義.Xml客層1
                frmInput.mXml画面定義.Xml売上時刻 = mXml画面定義.Xml売上時刻
                frmInput.mXml画面定義.Xml在庫更新 = mXml画面定義.Xml在庫更新
                frmInput.mXml画面定義.Xml品番 = mXml画面定義.Xml品番
                frmInput.mXml画面定義.Xmlカラー = mXml画面定義.Xmlカラー
                frmInput.mXml画面定義.Xmlサイズ = mXml画面定義.Xmlサイズ
                frmInput.mXml画面定義.Xml季節 = mXml画面定義.Xml季節
                frmInput.mXml画面定義.Xmlカラー名称 = mXml画面定義.Xmlカラー名称
                frmInput.mXml画面定義.Xmlサイズ名称 = mXml画面定義.Xmlサイズ名称
                frmInput.mXml画面定義.XmlDummy = mXml画面定義.XmlDummy
                frmInput.mXml画面定義.Xml計1 = mXml画面定義.Xml計1
                frmInput.mXml画面定義.Xml計2 = mXml画面定義.Xml計2
                frmInput.mXml画面定義.Xml計3 = mXml画面定義.Xml計3
                frmInput.mXml画面定義.Xml計4 = mXml画面定義.Xml計4
                frmInput.mXml画面定義.Xml計5 = mXml画面定義.Xml計5
                frmInput.mXml画面定義.Xml計6 = mXml画面定義.Xml計6
                frmInput.mXml画面定義.Xml計7 = mXml画面定義.Xml計7
                frmInput.mXml画面定義.Xml計8 = mXml画面定義.Xml計8
                frmInput.mXml画面定義.Xml計9 = mXml画面定義.Xml計9
                frmInput.mXml画面定義.Xml計10 = mXml画面定義.Xml計10
                frmInput.mXml画面定義.Xml読込ファイル = mXml画面定義.Xml読込ファイル
                frmInput.mXml画面定義.Xml正常ファイル = mXml画面定義.Xml正常ファイル
                frmInput.mXml画面定義.Xmlエラーファイル = mXml画面定義.Xmlエラーファイル
                frmInput.mXml画面定義.Xml帳票ヘッダーA = mXml画面定義.Xml帳票ヘッダーA
                frmInput.mXml画面定義.Xmlプリンター = mXml画面定義.Xmlプリンター

                '②歩積プラス
                frmInput.mXml画面定義.Xml歩積P = mXml画面定義.Xml歩積P
                frmInput.mXml画面定義.Xml歩積金額P = mXml画面定義.Xml歩積金額P
                frmInput.mXml画面定義.Xml歩積金額 = mXml画面定義.Xml歩積金額
                frmInput.mXml画面定義.Xml素原価 = mXml画面定義.Xml素原価
                frmInput.mXml画面定義.Xml素原価S = mXml画面定義.Xml素原価S
                frmInput.mXml画面定義.Xml素原価合計 = mXml画面定義.Xml素原価合計
                frmInput.mXml画面定義.Xml素原価合計S = mXml画面定義.Xml素原価合計S
                frmInput.mXml画面定義.Xml歩積金額合計P = mXml画面定義.Xml歩積金額合計P
                frmInput.mXml画面定義.Xml歩積金額合計 = mXml画面定義.Xml歩積金額合計
                '②歩積プラス

                frmInput.gblnRead_only = False
                frmInput.ShowDialog()

                ' gblnSetFlag set by the editor causes the screen to be reset so it uses the
                ' changed definition.
                If frmInput.gblnSetFlag = True Then
                    Call sub画面初期化()
                End If

                frmInput = Nothing
                CntFP.cntsubFP_Disp(1)

        End Select

        e = 0

    End Sub

    Private Sub sub処理区分画面設定()

    End Sub
    Private Sub subHome_Key_Down(ByVal intTag As Integer)
        ' intTag selects a gudt項目Data entry, and its intColam becomes the master number for the
        ' picker. Tag 0 is used for staff selection.
        Dim intCol As Integer = gudt項目Data(intTag).intColam
        Dim frmMASTER_GET As New frmMASTER_GET.mfrmMASTER_GET

        With frmMASTER_GET
            .mobjCmn = gobjCommDB
            .mcnnMate = gobjCommDB.mcnnMate

            ' Both extra conditions are off with empty names and 0 to 0 ranges, so the picker is
            ' opened with no filtering.
            .mblnInCond1_Flag = False   '抽出条件 ON,False
            .mstrInCond1_Name = ""     '抽出条件名称
            .mlngInCond1_From = 0      '抽出条件 From
            .mlngInCond1_To = 0        '抽出条件 To
            .mblnInCond2_Flag = False   '抽出条件 ON,False
            .mstrInCond2_Name = ""     '抽出条件名称
            .mlngInCond2_From = 0      '抽出条件 From
            .mlngInCond2_To = 0        '抽出条件 To

            .mintInMaster = intCol
            .mintInKaisya = gintIni会社

            mblnChk_Cancel = True

            Select Case .mintInMaster
                Case Else
                    ' The picker grows to 500 pixels with one condition on and 525 with both. With
                    ' both flags False it keeps its own height.
                    If .mblnInCond1_Flag Then
                        .Height = 500
                        If .mblnInCond2_Flag Then
                            .Height = 525
                        End If
                    End If
            End Select

            .ShowDialog()

            If .mblnOutFlag Then
                Select Case .mintInMaster
                    Case 14
                        ' Master 14 returns a staff code. It is written as four digits, then
                        ' checked with blnCheck True, so a password is asked for if one is set. On
                        ' success it is rewritten as five digits.
                        CntHP.mcntHP_NAME(8) = Format(.mlngOutCD, "0000")
                        mblnChk_Cancel = False
                        Call subTANTO_Get(True)                                                                         '担当者チェック

                        Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                        subFkey_Function()

                    Case 25

                End Select
            Else
                ' A cancelled picker restores the saved key states only for tag 0.
                If intTag = 0 Then
                    subFkey_Function()
                End If
            End If

        End With

        frmMASTER_GET = Nothing

    End Sub
    ''' <summary>
    ''' Checks the staff code in header slot 8 against the master for the current company. blnCheck
    ''' False accepts a found code without a password, as at startup. blnCheck True requires the
    ''' password when one is set.
    ''' </summary>
    Private Sub subTANTO_Get(ByVal blnCheck As Boolean)

        ' mblnERR_On is set True at the start and is cleared only by subTANTO_OK, so any path that
        ' does not accept a code leaves it True.
        mblnERR_On = True

        If mblnChk_Cancel = False Then

            Dim blnFound As Boolean
            Dim lngTANTO As Long


            ' The header text is converted with CLng, so the slot must hold digits at this point.
            lngTANTO = CLng(CntHP.mcntHP_NAME(8))

            gobjTanto.mintKAISYA = gintIni会社
            gobjTanto.mlngCD = lngTANTO
            blnFound = gobjTanto.fncTANTO_Check()

            If blnFound = True Then
                If blnCheck = False Then
                    Call subTANTO_OK(lngTANTO)
                Else
                    ' A stored password of 0 means none is required. Otherwise the entered value
                    ' must equal the stored one, or the message is shown and the picker reopens.
                    If gobjTanto.mintPassWord = 0 Then
                        Call subTANTO_OK(lngTANTO)
                    Else

                        gobjPassWord.ShowDialog()

                        If gobjTanto.mintPassWord = gobjPassWord.mintPassWord Then
                            Call subTANTO_OK(lngTANTO)
                        Else
                            Call MsgBox("パスワードが違います。担当者入力できません")

                            mblnERR_On = True
                            Call subHome_Key_Down(0)
                        End If
                    End If
                End If
            Else
                ' An unknown code shows the notice in the staff-name slot and reopens the picker,
                ' which in turn calls back into this method when a choice is made.
                CntHP.mcntHP_NAME(9) = "担当者未登録"

                mblnERR_On = True
                Call subHome_Key_Down(0)

            End If

        End If

        CntHP.mcntHP_Disp()
        ' The cancel flag is always cleared on exit, so a skipped check affects only the single
        ' call it was set for.
        mblnChk_Cancel = False

    End Sub
    Private Sub subTANTO_OK(ByVal lngTANTO As Long)

        ' The accepted code is shown with five digits (7 becomes "00007") and becomes the global
        ' staff code and level used elsewhere and saved on close.
        CntHP.mcntHP_NAME(8) = Format(lngTANTO, "00000")
        CntHP.mcntHP_NAME(9) = gobjTanto.mstrTANTO_Name

        glngIni担当者 = lngTANTO
        gintIni担当Level = gobjTanto.mintLevel

        mblnERR_On = False

    End Sub
    Private Sub mFrmH0591MHA_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        '   Xmlの保存

        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        ' Staff code, level and last CSV folders are written into the settings object before
        ' psb共通終了 runs.
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")

        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast
        gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast = gstrIniCSV_READ_PATHLast

        gobjCommDB.psb共通終了()

        ' The shared connection is closed only when mblnDBOpen is True.
        If mblnDBOpen = True Then
            gobjCommDB.mcnnMate.Close()
        End If

        ' All shared global objects are released after the common shutdown has run.
        gobjCommDB = Nothing

        gobjTenpo = Nothing
        gobjBumon = Nothing
        gobjTanto = Nothing
        gobjSiire = Nothing
        gobjSystm = Nothing
        gobjMaker = Nothing
        gobjClass = Nothing
        gobjHinban = Nothing
        gobjSname = Nothing

        gobjSyohn = Nothing

        gobjTaxMF = Nothing
        gobjRegMF = Nothing
        gobjKMF = Nothing

        gobjMIXMT = Nothing

        gobjPassWord = Nothing

        gobjJan = Nothing


        gFrm店舗選択 = Nothing
        gobjURTZ = Nothing
    End Sub

    Private Function FncCSV検索処理() As Boolean
        Dim blnRtn As Boolean = True

        With gobjCommDB
            ' The title assigned here is replaced further down, so the dialog receives the
            ' program-id title, with full-width and half-width spaces removed from the header
            ' title. A header "売上 取込" gives "売上取込_" plus the program id plus ".csv".
            .mstrCSV_Read_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") + "ＣＳＶ書出し"

            ' A setting of 1 starts the dialog in the last-used read folder; any other value
            ' starts in the default folder.
            If gintIniCSV_READ_Last = 1 Then
                .mstrCSV_Read_Path = gstrIniCSV_READ_PATHLast
            Else
                .mstrCSV_Read_Path = gstrIniCSV_READ_PATH
            End If
            ' mstrCSV_Read_File_Name goes in as the filter "*.CSV" and, on status 0, comes back
            ' holding the chosen file.
            .mstrCSV_Read_File_Name = "*.CSV"
            .mstrCSV_Raed_Name = "*.CSV"
            .mstrCSV_Read_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") + "_" + gstrPGMID + ".csv"
            .pfcCSV_READ_Main()

            ' Status 0 returns True with the chosen file stored. Statuses 1 and 2 show messages 21
            ' and 22 and return False. Status 3 returns False with no message.
            Select Case .mintCSV_Read_Status
                Case 0
                    blnRtn = True
                    gstrCSV_File_Name = .mstrCSV_Read_File_Name
                Case 1
                    With gobjCommDB
                        If .FncGET_MSG(21, 21) Then
                            CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If
                        CntFP.cntsubFP_Disp(5)
                    End With
                    blnRtn = False
                Case 2
                    With gobjCommDB
                        If .FncGET_MSG(22, 22) Then
                            CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If
                        CntFP.cntsubFP_Disp(5)
                    End With
                    blnRtn = False
                Case 3
                    blnRtn = False
            End Select
        End With

        Return blnRtn
    End Function

End Class
