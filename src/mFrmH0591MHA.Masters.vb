' Loads master lookup tables into shared DataTables, each given a primary key, then checks entered
' codes against them, fills sales rows from product and department masters, and computes tax.
' SubDataTable_set must run before any of the Fnc*_Check lookups, because DataRowCollection.Find
' throws when a table has no primary key. It must also run only once per table, since adding an
' existing column name again throws. Most helpers work through shared global objects (gobjBumon,
' gobjSyohn, gobjKMF, gobjTaxMF, gobj共通TAX): each sets the company and key fields on that object
' first, then calls its method and reads the result back from the same object.
Option Strict Off
Option Explicit On

Partial Public Class mFrmH0591MHA
    Inherits System.Windows.Forms.Form
    ' 端数
#Region "フィールド"

    ''' <summary>
    ''' Rounding type handed to FncTaxSyori as intHasu by FncTAX_Comp, for both the tax-in and
    ''' tax-out directions.
    ''' </summary>
    Private mintHasu As Integer
#End Region

#Region "メソッド"
    '********************************************************************************
    '処理概要:帳票ヘッダー項目定義変換処理
    '
    '引数　　:String配列
    '
    '戻り値　:なし
    '
    '********************************************************************************
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' Fields are copied from strData indexes 1 to 30, and index 0 is never read. strData
        ' therefore needs at least 31 elements or an IndexOutOfRangeException is raised, and intI
        ' must be a valid index of gudt帳票ヘッダー項目Data.
        With gudt帳票ヘッダー項目Data(intI)
            .mstrHeaderNm1 = strData(1)
            .mstrHeaderNm2 = strData(2)
            .mstrHeaderNm3 = strData(3)
            .mstrHeaderNm4 = strData(4)
            .mstrHeaderNm5 = strData(5)
            .mstrHeaderNm6 = strData(6)
            .mstrHeaderNm7 = strData(7)
            .mstrHeaderNm8 = strData(8)
            .mstrHeaderNm9 = strData(9)
            .mstrHeaderNm10 = strData(10)
            .mstrHeaderNm11 = strData(11)
            .mstrHeaderNm12 = strData(12)
            .mstrHeaderNm13 = strData(13)
            .mstrHeaderNm14 = strData(14)
            .mstrHeaderNm15 = strData(15)
            .mstrHeaderNm16 = strData(16)
            .mstrHeaderNm17 = strData(17)
            .mstrHeaderNm18 = strData(18)
            .mstrHeaderNm19 = strData(19)
            .mstrHeaderNm20 = strData(20)
            .mstrHeaderNm21 = strData(21)
            .mstrHeaderNm22 = strData(22)
            .mstrHeaderNm23 = strData(23)
            .mstrHeaderNm24 = strData(24)
            .mstrHeaderNm25 = strData(25)
            .mstrHeaderNm26 = strData(26)
            .mstrHeaderNm27 = strData(27)
            .mstrHeaderNm28 = strData(28)
            .mstrHeaderNm29 = strData(29)
            .mstrHeaderNm30 = strData(30)
        End With

    End Sub

    '********************************************************************************
    '処理概要:テーブル作成処理
    '
    '引数　　:なし
    '
    '戻り値　:なし
    '
    '********************************************************************************
    Private Sub SubDataTable_set()

        '店舗
        Call SubDataTable_Tenpo()

        '部門
        Call SubDataTable_bumon()

        'ﾒｰｶ-
        Call SubDataTable_maker()

        '分類
        Call SubDataTable_Class()

        '仕入先
        Call SubDataTable_Siire()

        '品番
        Call SubDataTable_Hinban()

        '担当者
        Call SubDataTable_Tanto()

        '商品名
        Call SubDataTable_Sname()

        'レジメーカー
        Call SubDataTable_RegMF()

        ''ﾐｯｸｽﾏｽﾀ
        Call SubDataTable_MixMT()

        ''エラーチェック
        Call SubDataTable_Err_Chk()

    End Sub
    '********************************************************************************
    '処理概要:店舗サブテーブル取得・ｵｰﾌﾟﾝ処理
    '
    '引数　　:なし
    '
    '戻り値　:なし
    '
    '********************************************************************************
    Private Sub SubDataTable_Tenpo()

        'キー項目を取得
        Dim key(0) As DataColumn
        ' Columns.Add returns the new column, so the same call both creates the key column and
        ' collects it for PrimaryKey. The key is set before the loader fills the table.
        key(0) = gdtbTenpo.Columns.Add("CD", Type.GetType("System.Int32"))
        gdtbTenpo.PrimaryKey = key

        'データセット
        With gobjTenpo
            ' The company is placed on the shared loader object before the fill call, which is the
            ' only company input the loader gets here.
            .mintKAISYA = gintIni会社
            Call .fncSQL_DataTable_Index_Get(gdtbTenpo)
        End With

    End Sub

    '********************************************************************************
    '処理概要:部門サブテーブル取得・ｵｰﾌﾟﾝ処理
    '
    '引数　　:なし
    '
    '戻り値　:なし
    '
    '********************************************************************************
    Private Sub SubDataTable_bumon()

        'キー項目を取得
        Dim key(0) As DataColumn
        key(0) = gdtbBumon.Columns.Add("CD", Type.GetType("System.Int32"))
        gdtbBumon.PrimaryKey = key

        'データセット
        With gobjBumon
            ' Same keyed-table-then-load sequence as the store table, on the department table.
            .mintKaisya = gintIni会社
            Call .fncSQL_DataTable_Index_Get(gdtbBumon)
        End With

    End Sub

    '********************************************************************************
    '処理概要:ﾒｰｶ-サブテーブル取得・ｵｰﾌﾟﾝ処理
    '
    '引数　　:なし
    '
    '戻り値　:なし
    '
    '********************************************************************************
    Private Sub SubDataTable_maker()

        'キー項目を取得
        Dim key(0) As DataColumn
        ' Same keyed-table-then-load sequence, on the maker table.
        key(0) = gdtbMaker.Columns.Add("CD", Type.GetType("System.Int32"))
        gdtbMaker.PrimaryKey = key

        'データセット
        With gobjMaker
            .mintKaisya = gintIni会社
            Call .fncSQL_DataTable_Index_Get(gdtbMaker)
        End With

    End Sub

    '********************************************************************************
    '処理概要:分類サブテーブル取得・ｵｰﾌﾟﾝ処理
    '
    '引数　　:なし
    '
    '戻り値　:なし
    '
    '********************************************************************************
    Private Sub SubDataTable_Class()

        'キー項目を取得
        Dim key(0) As DataColumn
        ' Same keyed-table-then-load sequence, on the classification table.
        key(0) = gdtbClass.Columns.Add("CD", Type.GetType("System.Int32"))
        gdtbClass.PrimaryKey = key

        'データセット
        With gobjClass
            .mintKaisya = gintIni会社
            Call .fncSQL_DataTable_Index_Get(gdtbClass)
        End With

    End Sub

    '********************************************************************************
    '処理概要:仕入先サブテーブル取得・ｵｰﾌﾟﾝ処理
    '
    '引数　　:なし
    '
    '戻り値　:なし
    '
    '********************************************************************************
    Private Sub SubDataTable_Siire()

        'キー項目を取得
        Dim key(0) As DataColumn
        ' Same keyed-table-then-load sequence, on the supplier table.
        key(0) = gdtbSiire.Columns.Add("CD", Type.GetType("System.Int32"))
        gdtbSiire.PrimaryKey = key

        'データセット
        With gobjSiire
            .mintKAISYA = gintIni会社
            Call .fncSQL_DataTable_Index_Get(gdtbSiire)
        End With

    End Sub

    '********************************************************************************
    '処理概要:品番サブテーブル取得・ｵｰﾌﾟﾝ処理
    '
    '引数　　:なし
    '
    '戻り値　:なし
    '
    '********************************************************************************
    Private Sub SubDataTable_Hinban()

        'キー項目を取得
        Dim key(1) As DataColumn
        ' Composite key of maker and a string code. FncHinban_Check trims the code before Find, so
        ' lookups depend on the stored HINBAN values being comparable to trimmed input.
        key(0) = gdtbHinban.Columns.Add("MAKER", Type.GetType("System.Int32"))
        key(1) = gdtbHinban.Columns.Add("HINBAN", Type.GetType("System.String"))
        gdtbHinban.PrimaryKey = key

        'データセット
        With gobjHinban
            .mintKAISYA = gintIni会社
            Call .fncSQL_DataTable_Index_Get(gdtbHinban)
        End With

    End Sub

    '********************************************************************************
    '処理概要:担当者サブテーブル取得・ｵｰﾌﾟﾝ処理
    '
    '引数　　:なし
    '
    '戻り値　:なし
    '
    '********************************************************************************
    Private Sub SubDataTable_Tanto()

        'キー項目を取得
        Dim key(0) As DataColumn
        ' Int64 rather than Int32, matching the Long value that FncTanto_Check passes to Find.
        key(0) = gdtbTanto.Columns.Add("CD", Type.GetType("System.Int64"))
        gdtbTanto.PrimaryKey = key

        'データセット
        With gobjTanto
            .mintKAISYA = gintIni会社
            Call .fncSQL_DataTable_Index_Get(gdtbTanto)
        End With

    End Sub

    '********************************************************************************
    '処理概要:商品名サブテーブル取得・ｵｰﾌﾟﾝ処理
    '
    '引数　　:なし
    '
    '戻り値　:なし
    '
    '********************************************************************************
    Private Sub SubDataTable_Sname()

        'キー項目を取得
        Dim key(1) As DataColumn

        ' Two-part key (Main, Sub); FncSName_Check must pass both values in this order.
        key(0) = gdtbSname.Columns.Add("Main", Type.GetType("System.Int32"))
        key(1) = gdtbSname.Columns.Add("Sub", Type.GetType("System.Int32"))

        gdtbSname.PrimaryKey = key

        'データセット

        With gobjSname
            .mintKaisya = gintIni会社
            Call .fncSQL_DataTable_Index_Get(gdtbSname)
        End With

    End Sub

    '********************************************************************************
    '処理概要:レジメーカーサブテーブル取得・ｵｰﾌﾟﾝ処理
    '
    '引数　　:なし
    '
    '戻り値　:なし
    '
    '********************************************************************************
    Private Sub SubDataTable_RegMF()

        'キー項目を取得
        Dim key(1) As DataColumn
        ' Keyed by store and register number. Unlike the other tables, it is filled through
        ' FncREGMF_DataTable_Get_2 instead of fncSQL_DataTable_Index_Get.
        key(0) = gdtbRegMF.Columns.Add("TENPO", Type.GetType("System.Int32"))
        key(1) = gdtbRegMF.Columns.Add("REGNO", Type.GetType("System.Int32"))
        gdtbRegMF.PrimaryKey = key
        'データセット

        With gobjRegMF
            .mintKaisya = gintIni会社
            Call .FncREGMF_DataTable_Get_2(gdtbRegMF)
        End With

    End Sub

    '********************************************************************************
    '処理概要:ミックスマスタ名サブテーブル取得・ｵｰﾌﾟﾝ処理
    '
    '引数　　:なし
    '
    '戻り値　:なし
    '
    '********************************************************************************
    Private Sub SubDataTable_MixMT()

        'キー項目を取得
        Dim key(1) As DataColumn

        ' Keyed by store plus code; FncMixMT_Check supplies the values in that order.
        key(0) = gdtbMixMT.Columns.Add("TENPO", Type.GetType("System.Int32"))
        key(1) = gdtbMixMT.Columns.Add("CD", Type.GetType("System.Int32"))

        gdtbMixMT.PrimaryKey = key

        'データセット

        With gobjMIXMT
            .mintKAISYA = gintIni会社
            Call .fncSQL_DataTable_Index_Get(gdtbMixMT)
        End With

    End Sub
    '********************************************************************************
    '処理概要:エラーチェック用サブテーブル取得・ｵｰﾌﾟﾝ処理
    '
    '引数　　:なし
    '
    '戻り値　:なし
    '
    '********************************************************************************
    Private Sub SubDataTable_Err_Chk()

        'キー項目を取得


        '伝票エラー用
        Dim key(4) As DataColumn
        ' Both error tables only receive their key columns here and are not filled. The row table
        ' repeats the five slip key columns and adds GYO, so one slip key can own many row
        ' entries.
        key(0) = gdtbDenpErr.Columns.Add("SDATE", Type.GetType("System.Int32"))
        key(1) = gdtbDenpErr.Columns.Add("TENPO", Type.GetType("System.Int32"))
        key(2) = gdtbDenpErr.Columns.Add("REGNO", Type.GetType("System.Int32"))
        key(3) = gdtbDenpErr.Columns.Add("KUBN", Type.GetType("System.Int32"))
        key(4) = gdtbDenpErr.Columns.Add("DENP", Type.GetType("System.Int32"))

        gdtbDenpErr.PrimaryKey = key

        '行エラー用
        Dim key2(5) As DataColumn
        key2(0) = gdtbGyoErr.Columns.Add("SDATE", Type.GetType("System.Int32"))
        key2(1) = gdtbGyoErr.Columns.Add("TENPO", Type.GetType("System.Int32"))
        key2(2) = gdtbGyoErr.Columns.Add("REGNO", Type.GetType("System.Int32"))
        key2(3) = gdtbGyoErr.Columns.Add("KUBN", Type.GetType("System.Int32"))
        key2(4) = gdtbGyoErr.Columns.Add("DENP", Type.GetType("System.Int32"))
        key2(5) = gdtbGyoErr.Columns.Add("GYO", Type.GetType("System.Int32"))

        gdtbGyoErr.PrimaryKey = key2

    End Sub

    ''' <summary>
    ''' Returns True when intCD is 0, which is treated as no code entered. Otherwise it returns True
    ''' only when a row with that CD exists. Example: 0 gives True; 5 missing from gdtbTenpo gives
    ''' False. The department, maker, class, supplier and staff checks follow the same pattern.
    ''' </summary>
    Private Function FncTenpo_Check(ByVal intCD As Integer) As Boolean

        Dim objFindVals(0) As Object
        Dim Row As DataRow

        FncTenpo_Check = True

        If intCD = 0 Then

        Else
            objFindVals(0) = intCD
            ' Find takes the key values in key-column order and returns Nothing when no row
            ' matches.
            Row = gdtbTenpo.Rows.Find(objFindVals)
            If Row Is Nothing Then
                FncTenpo_Check = False
            End If

        End If

    End Function

    ''' <summary>
    ''' Zero passes unchecked; any other code must exist in gdtbBumon.
    ''' </summary>
    Private Function FncBumon_Check(ByVal intCD As Integer) As Boolean

        Dim objFindVals(0) As Object
        Dim Row As DataRow

        FncBumon_Check = True

        If intCD = 0 Then

        Else
            objFindVals(0) = intCD
            Row = gdtbBumon.Rows.Find(objFindVals)
            If Row Is Nothing Then
                FncBumon_Check = False
            End If

        End If

    End Function

    ''' <summary>
    ''' Zero passes unchecked; any other code must exist in gdtbMaker.
    ''' </summary>
    Private Function FncMaker_Check(ByVal intCD As Integer) As Boolean

        Dim objFindVals(0) As Object
        Dim Row As DataRow

        FncMaker_Check = True

        If intCD = 0 Then

        Else
            objFindVals(0) = intCD
            Row = gdtbMaker.Rows.Find(objFindVals)
            If Row Is Nothing Then
                FncMaker_Check = False
            End If

        End If

    End Function

    ''' <summary>
    ''' Zero passes unchecked; any other code must exist in gdtbClass.
    ''' </summary>
    Private Function FncClass_Check(ByVal intCD As Integer) As Boolean

        Dim objFindVals(0) As Object
        Dim Row As DataRow

        FncClass_Check = True

        If intCD = 0 Then

        Else
            objFindVals(0) = intCD
            Row = gdtbClass.Rows.Find(objFindVals)
            If Row Is Nothing Then
                FncClass_Check = False
            End If

        End If

    End Function

    ''' <summary>
    ''' Zero passes unchecked; any other code must exist in gdtbSiire.
    ''' </summary>
    Private Function FncSiire_Check(ByVal intCD As Integer) As Boolean

        Dim objFindVals(0) As Object
        Dim Row As DataRow

        FncSiire_Check = True

        If intCD = 0 Then

        Else
            objFindVals(0) = intCD
            Row = gdtbSiire.Rows.Find(objFindVals)
            If Row Is Nothing Then
                FncSiire_Check = False
            End If

        End If

    End Function

    Private Function FncHinban_Check(ByVal intMaker As Integer, ByVal strHinban As String) As Boolean

        Dim objFindVals(1) As Object
        Dim Row As DataRow

        FncHinban_Check = True

        ' A blank or all-space code returns True whatever the maker. Otherwise the trimmed code is
        ' looked up with the maker, so " A1 " is searched as "A1" and maker 0 is looked up like
        ' any other maker.
        If Trim(strHinban) = "" Then

        Else
            objFindVals(0) = intMaker
            objFindVals(1) = Trim(strHinban)
            Row = gdtbHinban.Rows.Find(objFindVals)
            If Row Is Nothing Then
                FncHinban_Check = False
            End If

        End If

    End Function

    ''' <summary>
    ''' Zero passes unchecked; any other code is looked up as Long against the Int64 key.
    ''' </summary>
    Private Function FncTanto_Check(ByVal lngCD As Long) As Boolean

        Dim objFindVals(0) As Object
        Dim Row As DataRow

        FncTanto_Check = True

        If lngCD = 0 Then

        Else
            objFindVals(0) = lngCD
            Row = gdtbTanto.Rows.Find(objFindVals)
            If Row Is Nothing Then
                FncTanto_Check = False
            End If

        End If

    End Function

    Private Function FncSName_Check(ByVal intMain As Integer, ByVal intSub As Integer) As Boolean

        Dim objFindVals(1) As Object
        Dim Row As DataRow

        FncSName_Check = True

        ' Only a zero Sub skips the lookup. Main = 0 with a non-zero Sub is still searched and
        ' fails unless such a row exists.
        If intSub = 0 Then

        Else
            objFindVals(0) = intMain
            objFindVals(1) = intSub
            Row = gdtbSname.Rows.Find(objFindVals)
            If Row Is Nothing Then
                FncSName_Check = False
            End If

        End If

    End Function

    ''' <summary>
    ''' Has no zero shortcut, so every pair, including (0, 0), must exist in gdtbRegMF to return
    ''' True.
    ''' </summary>
    Private Function FncRegMF_Check(ByVal intTenpo As Integer, ByVal intRegNo As Integer) As Boolean

        Dim objFindVals(1) As Object
        Dim Row As DataRow

        FncRegMF_Check = True


        objFindVals(0) = intTenpo
        objFindVals(1) = intRegNo
        Row = gdtbRegMF.Rows.Find(objFindVals)

        If Row Is Nothing Then
            FncRegMF_Check = False
        End If


    End Function

    ''' <summary>
    ''' Like FncRegMF_Check, every pair is looked up and none is accepted by default.
    ''' </summary>
    Private Function FncMixMT_Check(ByVal intTenpo As Integer, ByVal intCD As Integer) As Boolean

        Dim objFindVals(1) As Object
        Dim Row As DataRow

        FncMixMT_Check = True


        objFindVals(0) = intTenpo
        objFindVals(1) = intCD
        Row = gdtbMixMT.Rows.Find(objFindVals)

        If Row Is Nothing Then
            FncMixMT_Check = False
        End If


    End Function

    ''' <summary>
    ''' The initial True is always overwritten by fncKmf_Check. Company and code must be set on the
    ''' shared gobjKMF first, because the check reads them from the object.
    ''' </summary>
    Private Function FncKMF_Check(ByVal lngKYAKU As Long) As Boolean
        FncKMF_Check = True

        With gobjKMF
            .mintKaisya = gintIni会社
            .mlngCd = lngKYAKU
            FncKMF_Check = .fncKmf_Check()
        End With
    End Function

    ''' <summary>
    ''' Uses the same gobjKMF object as FncKMF_Check but calls fncKmf_Check2. Each call overwrites
    ''' mlngCd before checking.
    ''' </summary>
    Private Function FncCCD_Check(ByVal lngCCD As Long) As Boolean
        FncCCD_Check = True

        With gobjKMF
            .mintKaisya = gintIni会社
            .mlngCd = lngCCD
            FncCCD_Check = .fncKmf_Check2()
        End With
    End Function

    ''' <summary>
    ''' Loads the department named by the row's mintBUMON. When it is found, the row's tax kind is
    ''' replaced by the department's mintSIRTAX whether it was 9 or not, since both branches assign
    ''' the same value. When it is not found, the row is left unchanged.
    ''' </summary>
    Private Sub subBUMON_Data_GET(ByVal intline As Integer)

        With gobjBumon
            ' Clearing first keeps values from an earlier department lookup from surviving into
            ' this one.
            Call .sub部門_Clear_All()
            .mudtBUMON(0).mintKAISYA = gintIni会社
            .mudtBUMON(0).mintCD = gudtURTZ(intline).mintBUMON

            If .fnc部門_get() = True Then


                If gudtURTZ(intline).mintTAXKUBN = 9 Then

                    gudtURTZ(intline).mintTAXKUBN = .mudtBUMON(0).mintSIRTAX

                Else

                    gudtURTZ(intline).mintTAXKUBN = .mudtBUMON(0).mintSIRTAX

                End If


            End If

        End With

    End Sub


    ''' <summary>
    ''' Looks up the product by company, the row's store and its JAN. If that fails it retries with
    ''' store 0, so a store-specific record wins over the store-0 record. Example: store 12 has no
    ''' entry for the JAN, store 0 has one, so the store-0 data is copied.
    ''' </summary>
    Private Sub subSyohn_Data_GET(ByVal intLine As Integer)

        With gobjSyohn
            Call .sub商品_Clear_All()
            .mudtSYOHN(0).mintKAISYA = gintIni会社
            .mudtSYOHN(0).mintTENPO = gudtURTZ(intLine).mintTENPO
            .mudtSYOHN(0).mlngCD = gudtURTZ(intLine).mlngJAN

            If .fnc商品_get() = False Then

                ' Only the store is changed for the retry; company and JAN stay as set above.
                .mudtSYOHN(0).mintTENPO = 0

                ' If neither lookup succeeds, nothing is copied and the row keeps its current
                ' values.
                If .fnc商品_get() = False Then

                Else
                    Call subSyohn_Data_Set(intLine)
                End If

            Else
                Call subSyohn_Data_Set(intLine)
            End If

        End With

    End Sub


    ''' <summary>
    ''' Copies product master fields into the sales row, but only where the matching gudt項目Data
    ''' entry has intFlag 0; a non-zero flag keeps the row's existing value. It reads
    ''' gobjSyohn.mudtSYOHN(0), so it must follow a successful fnc商品_get.
    ''' </summary>
    Private Sub subSyohn_Data_Set(ByVal intline As Integer)

        With gudtURTZ(intline)

            If gudt項目Data(13).intFlag = 0 Then
                .mlngTANTO = gobjSyohn.mudtSYOHN(0).mlngTANTO
            End If

            If gudt項目Data(14).intFlag = 0 Then
                .mintSIIRE = gobjSyohn.mudtSYOHN(0).mintSIIRE
            End If

            If gudt項目Data(15).intFlag = 0 Then
                .mintMAKER = gobjSyohn.mudtSYOHN(0).mintMAKER
            End If

            If gudt項目Data(16).intFlag = 0 Then
                .mintBUMON = gobjSyohn.mudtSYOHN(0).mintBUMON
            End If

            If gudt項目Data(20).intFlag = 0 Then
                .mintITAK = gobjSyohn.mudtSYOHN(0).mintITAK
            End If

            If gudt項目Data(53).intFlag = 0 Then
                .mstrHINBAN = gobjSyohn.mudtSYOHN(0).mstrHINBAN
            End If

            If gudt項目Data(54).intFlag = 0 Then
                .mintCOLONO = gobjSyohn.mudtSYOHN(0).mintCOLONO
            End If

            If gudt項目Data(55).intFlag = 0 Then
                .mintSIZENO = gobjSyohn.mudtSYOHN(0).mintSIZENO
            End If

            If gudt項目Data(56).intFlag = 0 Then
                .mintKISETU = gobjSyohn.mudtSYOHN(0).mintKISETU
            End If

            If gudt項目Data(57).intFlag = 0 Then
                .mstrCOLOR = gobjSyohn.mudtSYOHN(0).mstrCOLOR
            End If

            If gudt項目Data(58).intFlag = 0 Then
                .mstrSSIZE = gobjSyohn.mudtSYOHN(0).mstrSSIZE
            End If

            ' The row's tax kind comes from the product's mintURITAX, not from the department's
            ' mintSIRTAX that subBUMON_Data_GET uses.
            If gudt項目Data(22).intFlag = 0 Then
                .mintTAXKUBN = gobjSyohn.mudtSYOHN(0).mintURITAX
            End If

        End With


    End Sub

    ''' <summary>
    ''' Treats the integer as digits of a year-month-day value. 0 means no date and returns True.
    ''' Otherwise the pattern inserts slashes and IsDate decides. Example: a value whose middle two
    ''' digits are 13 becomes a string with month 13 and returns False.
    ''' </summary>
    Private Function FncDate_check(ByVal intdate As Integer) As Boolean

        Dim strdate As String

        FncDate_check = True

        If intdate = 0 Then
            Exit Function
        Else
            strdate = Format(intdate, "0000/00/00")
            If IsDate(strdate) Then
            Else
                FncDate_check = False
            End If

        End If

    End Function

    ''' <summary>
    ''' Resolves the tax number and tax kind from the department, then hands the amount to
    ''' FncTaxSyori. If the department is found, its mintTAXNO is used and a tax kind of 9 is
    ''' replaced by mintSIRTAX. If not, tax number 1 and tax kind 0 are used. blnTAX chooses the
    ''' direction.
    ''' </summary>
    Private Function FncTAX_Comp(ByVal decSou As Decimal, ByVal blnTAX As Boolean, ByVal intBUMON As Integer,
                                 ByVal inttaxkubn As Integer, ByVal intDATE As Integer) As Decimal

        FncTAX_Comp = 0
        ' mintInKeta is set on the shared tax object before any computation, so every call through
        ' here uses 2.
        gobj共通TAX.mintInKeta = 2

        Dim intTZEI As Integer

        With gobjBumon
            Call .sub部門_Clear_All()
            .mudtBUMON(0).mintKAISYA = gintIni会社
            .mudtBUMON(0).mintCD = intBUMON

            If .fnc部門_get() = True Then
                intTZEI = .mudtBUMON(0).mintTAXNO

                If inttaxkubn = 9 Then
                    inttaxkubn = .mudtBUMON(0).mintSIRTAX
                End If
            Else
                intTZEI = 1
                inttaxkubn = 0
            End If

        End With

        ' The two branches differ only in the direction flag passed on.
        If blnTAX Then

            FncTAX_Comp = FncTaxSyori(intDATE, intTZEI, inttaxkubn, mintHasu, True, decSou)

        Else

            FncTAX_Comp = FncTaxSyori(intDATE, intTZEI, inttaxkubn, mintHasu, False, decSou)

        End If

    End Function


    ''' <summary>
    ''' Returns decSouData unchanged when intTaxKubn is 2 or when tax master intTaxNo is not found
    ''' for the company; otherwise it returns the converted amount.
    ''' </summary>
    Private Function FncTaxSyori(ByVal intDate As Integer, ByVal intTaxNo As Integer, ByVal intTaxKubn As Integer, ByVal intHasu As Integer, ByVal blnIN As Boolean, ByVal decSouData As Decimal) As Decimal

        FncTaxSyori = decSouData

        If intTaxKubn = 2 Then Exit Function

        Dim decRITU As Decimal

        With gobjTaxMF

            .mintKAISYA = gintIni会社
            .mintCD = intTaxNo

            If .fncTAXMF_Check = True Then

                ' A switch date of 0 or a date later than intDate selects mdecRITU1; from the
                ' switch date on, mdecRITU2 is used. Example: if mintZDATE equals intDate, RITU2
                ' applies.
                If .mintZDATE = 0 Or .mintZDATE > intDate Then
                    decRITU = .mdecRITU1
                Else
                    decRITU = .mdecRITU2
                End If

                ' Tax-in: the amount goes into mdecTAXOutData, subTAXIN runs, and the result is
                ' read from mdecTAXInData. The other branch swaps both fields and calls subTAXOut.
                If blnIN Then

                    With gobj共通TAX
                        .mdecTAXOutData = decSouData
                        .mintInType = intHasu
                        ' CInt rounds to the nearest integer, with halves going to the even value,
                        ' so only a whole-number rate reaches the tax object.
                        .mintTAX = CInt(decRITU)
                        .subTAXIN()
                    End With

                    FncTaxSyori = gobj共通TAX.mdecTAXInData

                Else

                    With gobj共通TAX
                        .mdecTAXInData = decSouData
                        .mintInType = intHasu
                        .mintTAX = CInt(decRITU)
                        .subTAXOut()
                    End With

                    FncTaxSyori = gobj共通TAX.mdecTAXOutData

                End If

            End If

        End With

    End Function

    ''' <summary>
    ''' Selects all text in the clicked box so typing replaces it. sender must be a TextBox or
    ''' DirectCast throws InvalidCastException, and the debug trace line is compiled only in DEBUG
    ''' builds.
    ''' </summary>
    Private Sub subTextBox_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

#If DEBUG Then
        Debug.Print(Now & Space(1) & "subTextBox_MouseClick" & ":" & DirectCast(sender, System.Windows.Forms.TextBox).Name)
#End If

        DirectCast(sender, System.Windows.Forms.TextBox).SelectAll()

    End Sub
#End Region

End Class
