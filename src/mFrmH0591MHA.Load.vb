' Prepares the form's shared environment when it loads. It runs common startup, then opens or
' reuses a database connection and hands that connection and the common-DB object to every
' master-data helper. It copies the XML initial settings into globals, then reads the system table
' and three "other name" rows to set the lock dates, rounding and flags. The order matters:
' helpers must hold the connection before any read below, and each read is keyed on gintIni会社, so
' the settings must be copied first. A failed startup or connection shows a message, and End stops
' the whole process at once.
Imports System.Text
Imports Oracle.DataAccess.Client

Partial Public Class mFrmH0591MHA
    Inherits System.Windows.Forms.Form


    Private Sub mFrmH0591MHA_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        gstrVER = "Ver " & ProductVersion
        gstrAPL_PATH = Application.StartupPath
        gobjCommDB.mstrPATH = gstrAPL_PATH

        Dim blnRet As Boolean

        ' Common startup must succeed before anything else runs, because the connection and the
        ' XML settings used below both come from gobjCommDB.
        blnRet = gobjCommDB.pfc共通開始()
        If blnRet = False Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If

        ' A closed connection makes this form open its own and set mblnDBOpen True. An already
        ' open connection is passed into gobjCommDB and reused, and mblnDBOpen False records that
        ' this form does not own it.
        If mcnnMate.State = ConnectionState.Closed Then
            'メインメニューから起動されたのか確認
            blnRet = gobjCommDB.pfcDBOpen()

            If blnRet = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            End If
            mcnnMate = gobjCommDB.mcnnMate

            mblnDBOpen = True
        Else
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If
        ' Placed after the branch so that every helper gets the same final connection object,
        ' whichever way it was obtained.
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate
        gobjSiire.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate
        gobjMaker.mcnnMate = gobjCommDB.mcnnMate
        gobjClass.mcnnMate = gobjCommDB.mcnnMate
        gobjHinban.mcnnMate = gobjCommDB.mcnnMate
        gobjSname.mcnnMate = gobjCommDB.mcnnMate
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate
        gobjTaxMF.mcnnMate = gobjCommDB.mcnnMate
        gobjRegMF.mcnnMate = gobjCommDB.mcnnMate
        gobjKMF.mcnnMate = gobjCommDB.mcnnMate
        gobjMIXMT.mcnnMate = gobjCommDB.mcnnMate
        gFrm店舗選択.mcnnMate = gobjCommDB.mcnnMate

        gobjURTZ.mcnnMate = gobjCommDB.mcnnMate
        gobjURTZ配列.mcnnMate = gobjCommDB.mcnnMate


        ' Each helper also shares the one gobjCommDB instance; on the store selection form the
        ' field is named gobjcommDB.
        gobjTenpo.mobjcommDB = gobjCommDB
        gobjBumon.mobjcommDB = gobjCommDB
        gobjTanto.mobjcommDB = gobjCommDB
        gobjSiire.mobjcommDB = gobjCommDB
        gobjSystm.mobjcommDB = gobjCommDB
        gobjMaker.mobjcommDB = gobjCommDB
        gobjClass.mobjcommDB = gobjCommDB
        gobjHinban.mobjcommDB = gobjCommDB
        gobjSname.mobjcommDB = gobjCommDB
        gobjSyohn.mobjcommDB = gobjCommDB
        gobjTaxMF.mobjcommDB = gobjCommDB
        gobjRegMF.mobjcommDB = gobjCommDB
        gobjKMF.mobjcommDB = gobjCommDB
        gobjMIXMT.mobjcommDB = gobjCommDB
        gFrm店舗選択.gobjcommDB = gobjCommDB

        gobjURTZ.mobjcommDB = gobjCommDB
        gobjURTZ配列.mobjcommDB = gobjCommDB

        ' Server date and time are fetched once here, so the session start stamp stays fixed for
        ' the rest of the run.
        Call gobjCommDB.pfcGetSysdate()

        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        ' Later reads in this handler use gintIni会社 as their company key, so these copies must
        ' come before them.
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        gintInt複数起動 = gobjCommDB.Xml初期設定.Xml複数起動
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level
        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level
        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode
        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック
        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord
        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo
        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索
        gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日
        gintIni下代表示 = gobjCommDB.Xml初期設定.Xml下代表示
        gintIniTotalPage = gobjCommDB.Xml初期設定.XmlTotalPage
        gintIni履歴実行 = gobjCommDB.Xml初期設定.Xml履歴実行


        ' Stays 0 if the system table read fails.
        mintHasu = 0

        ' Row 0 is cleared and given the company before the read, so no values from an earlier
        ' read are left in it.
        Call gobjSystm.subシステム_Clear_All()

        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社

        'システムテーブル読込
        blnRet = gobjSystm.fncシステム_get()

        If blnRet = True Then
            '2013/12/4 ロック日付取得
            gintLockDate = gobjSystm.mudtSYSTM(0).mintURILOCK '売上ロック

            ' The lock date is taken as yyyyMMdd digits. 0 or fewer than eight characters means
            ' no lock is set: gintLockDate becomes 0 and no month end is worked out.
            Dim strLockDate As String = gintLockDate
            If strLockDate.Length < 8 Then
                gintLockDate = 0
            Else
                Dim dtLockDate As DateTime
                ' Rebuilds the digits as a slash date; for example, 20240131 becomes 2024/01/31.
                dtLockDate = DateTime.Parse(strLockDate.Substring(0, 4) + "/" + strLockDate.Substring(4, 2) + "/" + strLockDate.Substring(6, 2))


                Dim dtNextDate As Date
                Dim dtFirstDate As DateTime
                ' The month end is taken from the day after the lock. Lock 20240131 gives next
                ' 2024-02-01 and end 20240229; lock 20240115 gives next 2024-01-16 and end
                ' 20240131.
                dtNextDate = dtLockDate.AddDays(1)
                dtFirstDate = New Date(dtNextDate.Year, dtNextDate.Month, 1)     '初日取得

                Dim dtLastDate As Date
                dtLastDate = dtFirstDate.AddMonths(1).AddDays(-1)     '末日取得
                gintLockDateEnd = Format(dtLastDate, "yyyyMMdd")
            End If

            mintHasu = gobjSystm.mudtSYSTM(0).mintHASU
            gintURDENGYO = gobjSystm.mudtSYSTM(0).mintURDENGYO
            ' A stored 0 becomes 98; any other value is reduced by 2, so 20 becomes 18.
            If gintURDENGYO = 0 Then
                gintURDENGYO = 98
            Else
                gintURDENGYO = gintURDENGYO - 2
            End If
        End If

        '改善No.643
        gobjSyohn.mintSyohnTenpoLock = 0
        ' Other-name row 999/40 holds the store lock for products; if it is not found, the value
        ' stays 0.
        gobjSname.mudtSNAME(0).mintKAISYA = gintIni会社
        gobjSname.mudtSNAME(0).mintMAIN = 999
        gobjSname.mudtSNAME(0).mlngSUB = 40
        '中間テーブル読込
        blnRet = gobjSname.fncその他名_get()
        If blnRet = True Then
            gobjSyohn.mintSyohnTenpoLock = System.Convert.ToInt32(gobjSname.mudtSNAME(0).mdecVALUE1) 'その他名1
        End If

        '改善No.656
        With gobjSname.mudtSNAME(0)
            .mintKAISYA = gintIni会社
            .mintMAIN = 999
            .mlngSUB = 179
        End With
        ' Both flags start True and are replaced only when row 999/179 is found. Convert.ToBoolean
        ' turns a nonzero decimal into True and zero into False.
        gblnEnableLockDate_SDate = True 'テーブルがない場合はtrue
        gblnEnableLockDate_DDate = True 'テーブルがない場合はtrue
        '中間テーブル読込
        blnRet = gobjSname.fncその他名_get()
        If blnRet = True Then
            gblnEnableLockDate_SDate = System.Convert.ToBoolean(gobjSname.mudtSNAME(0).mdecVALUE1) 'その他名1
            gblnEnableLockDate_DDate = System.Convert.ToBoolean(gobjSname.mudtSNAME(0).mdecVALUE2) 'その他名2
        End If


        '歩積_原価端数区分
        gintRound歩積_原価 = 0
        ' Row 999/393 supplies the cost rounding class; if it is not found, the value stays 0.
        With gobjSname.mudtSNAME(0)
            .mintKAISYA = gintIni会社
            .mintMAIN = 999
            .mlngSUB = 393
        End With
        '中間テーブル読込
        blnRet = gobjSname.fncその他名_get()
        If blnRet = True Then
            gintRound歩積_原価 = System.Convert.ToInt32(gobjSname.mudtSNAME(0).mdecVALUE1)
        End If


    End Sub


End Class
