' Builds a built-in import definition and turns a stored definition into the global item table
' used by the form. subXML_NoFile fills mXml画面定義 with comma-separated rows (dummy, name, Flag,
' col, Check, Num, Zero, Byte, NULL) and serializes the object to mstrXml画面定義_File.
' subXml_to_項目Data splits each row and hands it to sub各項目定義変換処理, which stores it at a fixed index
' of gudt項目Data and raises the running maximum-column counters. The same method also reads titles,
' line flags, the printer name and the command parameters, so mXml画面定義 and mstrCommand must
' already hold their values when it runs.
Partial Public Class mFrmH0591MHA
    Inherits System.Windows.Forms.Form

#Region "Xmlデータ読み込み"
    ''' <summary>
    ''' Fills every definition row with built-in values and writes the whole object to the
    ''' definition file; each row keeps the nine-field layout named in Xml名称, and the trailing comma
    ''' yields a tenth, empty element when the row is split.
    ''' </summary>
    Private Sub subXML_NoFile()
        ' Xml名称 doubles as the column legend for the other rows; only its second field, trimmed,
        ' is read back, as gstrH0591MHATitle.
        mXml画面定義.Xml名称 = "Dummy,         売上ＣＳＶ取込処理,Flag,col,Check,Num,Zero,Byte,NULL,"
        mXml画面定義.Xmlタイトル = "Dummy,     売上ＣＳＶ取込処理,0000,014,00000,000,0000,0000,0,"
        mXml画面定義.Xml種別 = "Dummy,                 売上データ,0000,000,00000,000,0000,0000,0,"

        mXml画面定義.Xmlヘダー = "Dummy,                         ,0001,000,00000,000,0000,0000,0,"

        ' Flag 0001 with col 002 lets this row count toward gintMax_URTZMcolam; after conversion
        ' gudt項目Data(2) holds intFlag 1, intColam 2, intCheck 1, intNumeric 1, intZero 1, intByte
        ' 8 and intNull 1.
        mXml画面定義.Xml処理日付 = "Dummy,            　 処理日付,0001,002,00001,001,0001,0008,1,"
        mXml画面定義.Xml店舗 = "Dummy,              　　　　 店舗,0001,001,00001,001,0001,0005,1,"
        mXml画面定義.Xmlレジ = "Dummy,              　       レジ,0001,006,00001,001,0001,0004,1,"
        mXml画面定義.Xml区分 = "Dummy,              　　　　 区分,0001,007,00000,001,0000,0001,1,"
        mXml画面定義.Xml履歴 = "Dummy,              　　　　 履歴,0000,000,00000,001,0000,0013,0,"
        mXml画面定義.Xmlカード = "Dummy,              　　 カード,0001,016,00000,001,0000,0013,0,"
        mXml画面定義.Xml伝票日付 = "Dummy,            　 伝票日付,0000,000,00001,001,0001,0008,1,"
        mXml画面定義.Xml伝票番号 = "Dummy,               伝票番号,0001,004,00000,001,0000,0008,0,"
        mXml画面定義.Xml行番号 = "Dummy,              　　 行番号,0001,005,00000,001,0000,0003,0,"
        mXml画面定義.Xml担当者 = "Dummy,              　　 担当者,0001,015,00000,001,0001,0013,1,"
        mXml画面定義.Xml仕入先 = "Dummy,                   仕入先,0000,000,00000,001,0001,0006,1,"
        mXml画面定義.Xmlメーカー = "Dummy,               メーカー,0000,000,00000,001,0001,0009,1,"
        mXml画面定義.Xml部門 = "Dummy,              　　　　 部門,0001,010,00001,001,0001,0004,1,"
        mXml画面定義.Xml部門客数 = "Dummy,               部門客数,0000,000,00001,001,0001,0006,0,"
        mXml画面定義.Xml商品 = "Dummy,              　　　　 商品,0001,008,00001,001,0000,0013,0,"
        mXml画面定義.Xmlミックス = "Dummy,               ミックス,0000,000,00001,001,0000,0013,0,"
        mXml画面定義.Xml委託 = "Dummy,              　　　　 委託,0000,000,00000,001,0000,0001,0,"
        mXml画面定義.Xml特売 = "Dummy,              　　　　 特売,0000,000,00000,001,0000,0001,0,"
        mXml画面定義.Xml税区分 = "Dummy,          　　　　 税区分,0000,000,00000,001,0000,0010,0,"
        mXml画面定義.Xml数量 = "Dummy,              　　　　 数量,0001,011,00000,001,0001,0010,1,"
        mXml画面定義.Xml原価 = "Dummy,              　　 原価税抜,0000,000,00000,001,0000,0010,0,"
        mXml画面定義.Xml原価S = "Dummy,              　  原価税込,0001,013,00000,001,0000,0010,0,"
        mXml画面定義.Xml売価 = "Dummy,              　　 売価税抜,0000,000,00000,001,0000,0010,0,"
        mXml画面定義.Xml売価S = "Dummy,              　  売価税込,0000,000,00000,001,0000,0010,0,"
        mXml画面定義.Xml売上売価 = "Dummy,           売上売価税抜,0000,000,00000,001,0000,0010,0,"
        mXml画面定義.Xml売上売価S = "Dummy,          売上売価税込,0001,012,00000,001,0000,0010,0,"
        mXml画面定義.Xml原価合計 = "Dummy,           原価合計税抜,0000,000,00001,001,0000,0009,0,"
        mXml画面定義.Xml原価合計S = "Dummy,          原価合計税込,0000,000,00001,001,0000,0009,0,"
        mXml画面定義.Xml売価合計 = "Dummy,           売価合計税抜,0000,000,00001,001,0000,0009,0,"
        mXml画面定義.Xml売価合計S = "Dummy,          売価合計税込,0000,000,00001,001,0000,0009,0,"
        mXml画面定義.Xml売上売価合計 = "Dummy,   売上売価合計税抜,0000,000,00001,001,0000,0009,0,"
        mXml画面定義.Xml売上売価合計S = "Dummy,  売上売価合計税込,0001,014,00001,001,0000,0009,0,"
        mXml画面定義.Xml値引区分 = "Dummy,               値引区分,0000,000,00000,001,0000,0002,0,"
        mXml画面定義.Xml値引 = "Dummy,              　　 値引税抜,0000,000,00000,001,0000,0009,0,"
        mXml画面定義.Xml値引S = "Dummy,             　　 値引税込,0000,000,00000,001,0000,0009,0,"

        mXml画面定義.Xml小計按分 = "Dummy,               小計按分,0000,000,00000,001,0000,0009,0,"
        mXml画面定義.Xmlミックス按分 = "Dummy,       ミックス按分,0000,000,00000,001,0000,0009,0,"
        mXml画面定義.Xml税金按分 = "Dummy,               税金按分,0000,000,00000,001,0000,0009,0,"
        mXml画面定義.Xml客層 = "Dummy,                       客層,0000,000,00000,001,0000,0003,0,"
        mXml画面定義.Xml客層1 = "Dummy,                    客層１,0000,000,00000,001,0000,0003,0,"
        mXml画面定義.Xml売上時刻 = "Dummy,               売上時刻,0001,003,00000,001,0000,0006,0,"
        mXml画面定義.Xml在庫更新 = "Dummy,               在庫更新,0000,000,00000,001,0000,0001,0,"
        mXml画面定義.Xml品番 = "Dummy,              　　　　 品番,0000,000,00000,000,0000,0015,0,"
        mXml画面定義.Xmlカラー = "Dummy,              　　 カラー,0000,000,00000,001,0001,0004,1,"
        mXml画面定義.Xmlサイズ = "Dummy,               　　サイズ,0000,000,00000,001,0001,0004,1,"
        mXml画面定義.Xml季節 = "Dummy,              　　　　 季節,0000,000,00000,001,0001,0004,1,"
        mXml画面定義.Xmlカラー名称 = "Dummy,           カラー名称,0000,000,00000,000,0000,0010,0,"
        mXml画面定義.Xmlサイズ名称 = "Dummy,           サイズ名称,0000,000,00000,000,0000,0010,0,"

        mXml画面定義.XmlDummy = "Dummy,                     Dummy,0000,000,00000,000,0000,0010,0,"
        ' The ten total rows carry columns 017 to 026 but Flag 0000, so sub各項目定義変換処理 never lets
        ' them raise either maximum-column counter.
        mXml画面定義.Xml計1 = "Dummy,              　　 　　 計１,0000,017,00000,001,0000,0010,1,"
        mXml画面定義.Xml計2 = "Dummy,              　　 　　 計２,0000,018,00000,001,0000,0010,1,"
        mXml画面定義.Xml計3 = "Dummy,              　　 　　 計３,0000,019,00000,001,0000,0010,1,"
        mXml画面定義.Xml計4 = "Dummy,              　　 　　 計４,0000,020,00000,001,0000,0010,1,"
        mXml画面定義.Xml計5 = "Dummy,              　　 　　 計５,0000,021,00000,001,0000,0010,1,"
        mXml画面定義.Xml計6 = "Dummy,              　　 　　 計６,0000,022,00000,001,0000,0010,1,"
        mXml画面定義.Xml計7 = "Dummy,              　　 　　 計７,0000,023,00000,001,0000,0010,1,"
        mXml画面定義.Xml計8 = "Dummy,              　　 　　 計８,0000,024,00000,001,0000,0010,1,"
        mXml画面定義.Xml計9 = "Dummy,              　　 　　 計９,0000,025,00000,001,0000,0010,1,"
        mXml画面定義.Xml計10 = "Dummy,            　　　   計１０,0000,026,00000,001,0000,0010,1,"

        ' The text before the first comma lands in strDummy and the file name after it in strName,
        ' so gudt項目Data(201) gets strDummy c:\Mate\READ_FILE and strName URIAGE.CSV.
        mXml画面定義.Xml読込ファイル = "c:\" & "Mate\READ_FILE,URIAGE.CSV,0000,000,00000,000,0000,0000,0000,"

        ' Flag 0030 converts to 30, but with col 000 this row cannot raise a counter, since 0 is
        ' never greater than the counter's starting value of 0.
        mXml画面定義.Xml正常ファイル = "c:\" & "Mate\READ_OK_FILE,OK_売上File,0030,000,00000,000,0000,0000,0000,"
        mXml画面定義.Xmlエラーファイル = "c:\" & "Mate\READ_NG_FILE,NG_売上File,0000,000,00000,000,0000,0000,0000,"

        ' Unlike the item rows, this header is split into labels followed by empty fields from the
        ' run of commas, and is passed to sub帳票ヘッダー項目定義変換処理 instead of the item table; ChrW(9633)
        ' puts two white-square characters into the legend text.
        mXml画面定義.Xml帳票ヘッダーA = "Dummy,ライン,処理日,店舗,レジ番号,伝票番号,行,商品,エラータイプ,エラー内容 (Nu)=NULL(N)=Numeric(Z)=Zero(B)=Byte(" & ChrW(9633) & ChrW(9633) & ")=MFCheck,,,,,,,,,,,,,,,,,,,,,,,,,,"


        mXml画面定義.Xmlプリンター = ""

        mXml画面定義.Xml素原価 = "Dummy,                素原価税抜,0000,000,00000,001,0000,0010,0,"
        mXml画面定義.Xml素原価S = "Dummy,               素原価税込,0000,000,00000,001,0000,0010,0,"
        mXml画面定義.Xml素原価合計 = "Dummy,        素原価合計税抜,0000,000,00000,001,0000,0010,0,"
        mXml画面定義.Xml素原価合計S = "Dummy,       素原価合計税込,0000,000,00000,001,0000,0010,0,"
        mXml画面定義.Xml歩積P = "Dummy,                     ％歩積,0000,000,00000,001,0000,0010,0,"
        mXml画面定義.Xml歩積金額 = "Dummy,            歩積金額税抜,0000,000,00000,001,0000,0010,0,"
        mXml画面定義.Xml歩積金額P = "Dummy,         ％歩積金額税抜,0000,000,00000,001,0000,0010,0,"
        ' The dummy field here keeps its trailing space, because sub各項目定義変換処理 copies fields
        ' without trimming.
        mXml画面定義.Xml歩積金額合計 = "Dummy ,   歩積金額合計税抜,0000,000,00000,001,0000,0010,0,"
        mXml画面定義.Xml歩積金額合計P = "Dummy, ％歩積金額合計税抜,0000,000,00000,001,0000,0010,0,"


        ' Append is False, so an existing definition file is replaced rather than extended; the
        ' text is written with the Shift_JIS encoding value.
        Dim writer As New System.IO.StreamWriter(mstrXml画面定義_File, False, Shift_JIS)

        'シリアル化し、XMLファイルに保存する
        serializer.Serialize(writer, mXml画面定義)
        'ファイルを閉じる
        writer.Close()



    End Sub
    ''' <summary>
    ''' Converts the loaded definition rows into gudt項目Data entries and globals at fixed indices: 0
    ''' for the title, 2 to 45 for sales fields, 53 to 69 for product and extra amount fields, 101
    ''' to 110 for totals and 201 to 203 for files. The index band decides which maximum-column
    ''' counter a row may raise.
    ''' </summary>
    Sub subXml_to_項目Data()

        '============================================================
        '     機能：ＸＭＬ項目定義ファイル
        ' 
        '   備　考：項目Dataクラス
        '              Public mstrName As String      '項目名
        '              Public mintFlag As Integer     '項目フラグ
        '              Public mintColam As Integer    '項目に対する値をセットした列
        '              Public mintCheck As Integer    '項目Check
        '              mintCheck の設定値 
        '                  （先頭ビット）    0 --> ﾁｪｯｸコードなし 
        '                  （先頭ビット）    1 --> ﾁｪｯｸコードあり
        '                                               （２〜５ビット）　(Bコード.Pコード）                                     
        '                 （２ビット） 整数(コード1)
        '                 （３ビット） 小数点(コード2)
        '                 （４ビット） 計算済み 
        '                 （５ビット） 未計算
        '                  （６〜８ビット）(0.1.2コード）
        '                  （６ビット） ０（１）（２）コード
        '                   （７ビット） ０コード
        '                  （８ビット） ０（２）コード
        '              Public mintNumeric As Integer  'Numeric属性(数字)
        '              Public mintZero     As Integer 'Zero等価属性(入力なしはｾﾞﾛ)
        '              Public mintByte     As Integer '桁数属性

        '============================================================
        Dim strData() As String

        ' Pre-sets column 14 for entry 0. The call at 151 then overwrites the whole entry from the
        ' title row, whose col field is also 014.
        gudt項目Data(0).intColam = 14
        strData = Split(mXml画面定義.Xml名称, ",")
        ' Trim strips the padding spaces here; other rows keep their padded names, because
        ' sub各項目定義変換処理 copies strData(1) as it stands.
        gstrH0591MHATitle = Trim(strData(1))

        strData = Split(mXml画面定義.Xmlタイトル, ",")
        gHeaderTitle = Trim(strData(1))

        strData = Split(mXml画面定義.Xml種別, ",")
        ' The Flag text is converted implicitly to a number, so "0000" gives 0; a flag that is not
        ' numeric raises a conversion error at this line.
        gint1LineFlag = strData(2)
        gstr種別 = Trim(strData(1))

        strData = Split(mXml画面定義.Xmlヘダー, ",")
        ' With the header row from subXML_NoFile, "0001" becomes 1.
        gint2LineFlag = strData(2)


        strData = Split(mXml画面定義.Xmlタイトル, ",")
        Call sub各項目定義変換処理(strData, 0)

        ' The counter is reset after the title row, so only the rows from index 2 onward count.
        ' With the built-in rows the largest flagged column is カード's 016, so the counter ends at
        ' 16. gintMax_URTZTcolam gets no reset here, so it can only rise across repeated calls.
        gintMax_URTZMcolam = 0
        strData = Split(mXml画面定義.Xml処理日付, ",")
        Call sub各項目定義変換処理(strData, 2)
        strData = Split(mXml画面定義.Xml店舗, ",")
        Call sub各項目定義変換処理(strData, 3)
        strData = Split(mXml画面定義.Xmlレジ, ",")
        Call sub各項目定義変換処理(strData, 4)
        strData = Split(mXml画面定義.Xml区分, ",")
        Call sub各項目定義変換処理(strData, 5)
        strData = Split(mXml画面定義.Xml履歴, ",")
        Call sub各項目定義変換処理(strData, 7)
        strData = Split(mXml画面定義.Xmlカード, ",")
        Call sub各項目定義変換処理(strData, 8)
        strData = Split(mXml画面定義.Xml伝票日付, ",")
        Call sub各項目定義変換処理(strData, 9)
        strData = Split(mXml画面定義.Xml伝票番号, ",")
        Call sub各項目定義変換処理(strData, 10)
        strData = Split(mXml画面定義.Xml行番号, ",")
        Call sub各項目定義変換処理(strData, 11)
        strData = Split(mXml画面定義.Xml担当者, ",")
        Call sub各項目定義変換処理(strData, 13)
        strData = Split(mXml画面定義.Xml仕入先, ",")
        Call sub各項目定義変換処理(strData, 14)
        strData = Split(mXml画面定義.Xmlメーカー, ",")
        Call sub各項目定義変換処理(strData, 15)
        strData = Split(mXml画面定義.Xml部門, ",")
        Call sub各項目定義変換処理(strData, 16)
        strData = Split(mXml画面定義.Xml部門客数, ",")
        Call sub各項目定義変換処理(strData, 17)
        strData = Split(mXml画面定義.Xml商品, ",")
        Call sub各項目定義変換処理(strData, 18)
        strData = Split(mXml画面定義.Xmlミックス, ",")
        Call sub各項目定義変換処理(strData, 19)
        strData = Split(mXml画面定義.Xml委託, ",")
        Call sub各項目定義変換処理(strData, 20)
        strData = Split(mXml画面定義.Xml特売, ",")
        Call sub各項目定義変換処理(strData, 21)
        strData = Split(mXml画面定義.Xml税区分, ",")
        Call sub各項目定義変換処理(strData, 22)
        strData = Split(mXml画面定義.Xml数量, ",")
        Call sub各項目定義変換処理(strData, 23)
        strData = Split(mXml画面定義.Xml原価, ",")
        Call sub各項目定義変換処理(strData, 24)
        strData = Split(mXml画面定義.Xml原価S, ",")
        Call sub各項目定義変換処理(strData, 25)
        strData = Split(mXml画面定義.Xml売価, ",")
        Call sub各項目定義変換処理(strData, 26)
        strData = Split(mXml画面定義.Xml売価S, ",")
        Call sub各項目定義変換処理(strData, 27)
        strData = Split(mXml画面定義.Xml売上売価, ",")
        Call sub各項目定義変換処理(strData, 28)
        strData = Split(mXml画面定義.Xml売上売価S, ",")
        Call sub各項目定義変換処理(strData, 29)
        strData = Split(mXml画面定義.Xml原価合計, ",")
        Call sub各項目定義変換処理(strData, 30)
        strData = Split(mXml画面定義.Xml原価合計S, ",")
        Call sub各項目定義変換処理(strData, 31)
        strData = Split(mXml画面定義.Xml売価合計, ",")
        Call sub各項目定義変換処理(strData, 32)
        strData = Split(mXml画面定義.Xml売価合計S, ",")
        Call sub各項目定義変換処理(strData, 33)
        strData = Split(mXml画面定義.Xml売上売価合計, ",")
        Call sub各項目定義変換処理(strData, 34)
        strData = Split(mXml画面定義.Xml売上売価合計S, ",")
        Call sub各項目定義変換処理(strData, 35)
        strData = Split(mXml画面定義.Xml値引区分, ",")
        Call sub各項目定義変換処理(strData, 36)
        strData = Split(mXml画面定義.Xml値引, ",")
        Call sub各項目定義変換処理(strData, 37)
        strData = Split(mXml画面定義.Xml値引S, ",")
        Call sub各項目定義変換処理(strData, 38)

        strData = Split(mXml画面定義.Xml小計按分, ",")
        Call sub各項目定義変換処理(strData, 39)
        strData = Split(mXml画面定義.Xmlミックス按分, ",")
        Call sub各項目定義変換処理(strData, 40)
        strData = Split(mXml画面定義.Xml税金按分, ",")
        Call sub各項目定義変換処理(strData, 41)
        strData = Split(mXml画面定義.Xml客層, ",")
        Call sub各項目定義変換処理(strData, 42)
        strData = Split(mXml画面定義.Xml客層1, ",")
        Call sub各項目定義変換処理(strData, 43)
        strData = Split(mXml画面定義.Xml売上時刻, ",")
        Call sub各項目定義変換処理(strData, 44)
        strData = Split(mXml画面定義.Xml在庫更新, ",")
        Call sub各項目定義変換処理(strData, 45)
        strData = Split(mXml画面定義.Xml品番, ",")
        Call sub各項目定義変換処理(strData, 53)
        strData = Split(mXml画面定義.Xmlカラー, ",")
        Call sub各項目定義変換処理(strData, 54)
        strData = Split(mXml画面定義.Xmlサイズ, ",")
        Call sub各項目定義変換処理(strData, 55)
        strData = Split(mXml画面定義.Xml季節, ",")
        Call sub各項目定義変換処理(strData, 56)
        strData = Split(mXml画面定義.Xmlカラー名称, ",")
        Call sub各項目定義変換処理(strData, 57)
        strData = Split(mXml画面定義.Xmlサイズ名称, ",")
        Call sub各項目定義変換処理(strData, 58)

        ' XmlDummy is loaded twice, into 59 and 69; with Flag 0000 neither copy affects the
        ' counters.
        strData = Split(mXml画面定義.XmlDummy, ",")
        Call sub各項目定義変換処理(strData, 59)
        ' Entries 60 to 64 are filled in the order ％歩積, ％歩積金額, ％歩積金額合計, 歩積金額, 歩積金額合計, which
        ' differs from the order in subXML_NoFile; the index passed here, not the property order,
        ' decides where each row lands.
        strData = Split(mXml画面定義.Xml歩積P, ",")
        Call sub各項目定義変換処理(strData, 60)
        strData = Split(mXml画面定義.Xml歩積金額P, ",")
        Call sub各項目定義変換処理(strData, 61)
        strData = Split(mXml画面定義.Xml歩積金額合計P, ",")
        Call sub各項目定義変換処理(strData, 62)
        strData = Split(mXml画面定義.Xml歩積金額, ",")
        Call sub各項目定義変換処理(strData, 63)
        strData = Split(mXml画面定義.Xml歩積金額合計, ",")
        Call sub各項目定義変換処理(strData, 64)

        strData = Split(mXml画面定義.Xml素原価, ",")
        Call sub各項目定義変換処理(strData, 65)
        strData = Split(mXml画面定義.Xml素原価S, ",")
        Call sub各項目定義変換処理(strData, 66)
        strData = Split(mXml画面定義.Xml素原価合計, ",")
        Call sub各項目定義変換処理(strData, 67)
        strData = Split(mXml画面定義.Xml素原価合計S, ",")
        Call sub各項目定義変換処理(strData, 68)

        strData = Split(mXml画面定義.XmlDummy, ",")
        Call sub各項目定義変換処理(strData, 69)

        ' Indices 101 to 110 fall in the 100 to 199 band of sub各項目定義変換処理, the only band that can
        ' raise gintMax_URTZTcolam.
        strData = Split(mXml画面定義.Xml計1, ",")
        Call sub各項目定義変換処理(strData, 101)
        strData = Split(mXml画面定義.Xml計2, ",")
        Call sub各項目定義変換処理(strData, 102)

        strData = Split(mXml画面定義.Xml計3, ",")
        Call sub各項目定義変換処理(strData, 103)
        strData = Split(mXml画面定義.Xml計4, ",")
        Call sub各項目定義変換処理(strData, 104)

        strData = Split(mXml画面定義.Xml計5, ",")
        Call sub各項目定義変換処理(strData, 105)
        strData = Split(mXml画面定義.Xml計6, ",")
        Call sub各項目定義変換処理(strData, 106)
        strData = Split(mXml画面定義.Xml計7, ",")
        Call sub各項目定義変換処理(strData, 107)
        strData = Split(mXml画面定義.Xml計8, ",")
        Call sub各項目定義変換処理(strData, 108)
        strData = Split(mXml画面定義.Xml計9, ",")
        Call sub各項目定義変換処理(strData, 109)
        strData = Split(mXml画面定義.Xml計10, ",")
        Call sub各項目定義変換処理(strData, 110)

        ' Indices of 200 and above skip both banded checks and can reach gintMax_URTZMcolam only
        ' through the final check that applies to every index.
        strData = Split(mXml画面定義.Xml読込ファイル, ",")
        Call sub各項目定義変換処理(strData, 201)

        strData = Split(mXml画面定義.Xml正常ファイル, ",")
        Call sub各項目定義変換処理(strData, 202)
        strData = Split(mXml画面定義.Xmlエラーファイル, ",")
        Call sub各項目定義変換処理(strData, 203)

        strData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")

        Call sub帳票ヘッダー項目定義変換処理(strData, 0)


        ' The printer name is taken as a single value, not split like the other rows.
        gstrPrinterNm = mXml画面定義.Xmlプリンター

        ' mstrCommand is split on commas into command parameters. Only the first one decides
        ' auto-run, and this method only ever sets gblnAutoRun to True; it never clears it.
        strData = Split(mstrCommand, ",")
        Call subＣｏｍｍａｎｄ項目定義変換処理(strData)
        If gudtCommandData(1).mstrConnand = "1" Then
            gblnAutoRun = True
        End If
    End Sub
    ''' <summary>
    ''' Copies one split row into gudt項目Data(intI) and updates the maximum-column globals. strData
    ''' needs at least nine elements or the indexing fails. The numeric fields rely on implicit
    ''' conversion, so "0016" becomes 16 and non-numeric text raises an error.
    ''' </summary>
    Private Sub sub各項目定義変換処理(
                                  ByVal strData() As String _
                                  , ByVal intI As Integer _
                                  )

        '============================================================
        '     機能：ＸＭＬ項目定義ファイル
        ' 
        '   備　考：項目Dataクラス
        '              Public mstrName As String      '項目名
        '              Public mintFlag As Integer     '項目フラグ
        '              Public mintColam As Integer    '項目に対する値をセットした列
        '              Public mintCheck As Integer    '項目Check
        '              mintCheck の設定値 
        '                  （先頭ビット）    0 --> ﾁｪｯｸコードなし 
        '                  （先頭ビット）    1 --> ﾁｪｯｸコードあり
        '                                               （２〜５ビット）　(Bコード.Pコード）                                     
        '                 （２ビット） 整数(コード1)
        '                 （３ビット） 小数点(コード2)
        '                 （４ビット） 計算済み 
        '                 （５ビット） 未計算
        '                  （６〜８ビット）(0.1.2コード）
        '                  （６ビット） ０（１）（２）コード
        '                   （７ビット） ０コード
        '                  （８ビット） ０（２）コード
        '              Public mintNumeric As Integer  'Numeric属性(数字)
        '              Public mintZero     As Integer 'Zero等価属性(入力なしはｾﾞﾛ)
        '              Public mintByte     As Integer '桁数属性

        '============================================================

        With gudt項目Data(intI)
            .strDummy = strData(0)
            .strName = strData(1)
            .intFlag = strData(2)
            .intColam = strData(3)
            .intCheck = strData(4)
            .intNumeric = strData(5)
            .intZero = strData(6)
            .intByte = strData(7)
            .intNull = strData(8)
            'Max_Column
            If intI < 100 Then
                If .intFlag > 0 Then
                    If .intColam > gintMax_URTZMcolam Then
                        gintMax_URTZMcolam = .intColam
                    End If
                End If
            ElseIf intI < 200 Then
                If .intFlag > 0 Then
                    If .intColam > gintMax_URTZTcolam Then
                        gintMax_URTZTcolam = .intColam
                    End If
                End If
            End If

            ' This check runs for every index, so a flagged row from 100 to 199 raises both
            ' counters, and a flagged row at 200 or above raises the M counter. For example 正常ファイル
            ' (intFlag 30, intColam 0) passes the flag test, but 0 never exceeds the counter.
            If .intFlag > 0 Then
                If .intColam > gintMax_URTZMcolam Then
                    gintMax_URTZMcolam = .intColam
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' Maps the first five comma-separated command parameters to gudtCommandData(1) through
    ''' gudtCommandData(5), shifting the index by one. Extra parameters are ignored, and entries
    ''' beyond the supplied count keep their previous values.
    ''' </summary>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)

        '============================================================
        '     機能：ＣＯＭＭＡＮＤパラメータ
        '
        '   備　考：項目Dataクラス
        '              Public mintNo As Integer     コマンド番号
        '              Public mstrConnand As String
        '============================================================
        Dim I As Integer

        ' Looping only to the upper bound stops short input from indexing past the array, and the
        ' Select limits long input to five parameters.
        For I = 0 To strData.GetUpperBound(0)
            Select Case I

                Case 0
                    gudtCommandData(1).mstrConnand = strData(0)

                Case 1
                    gudtCommandData(2).mstrConnand = strData(1)
                Case 2
                    gudtCommandData(3).mstrConnand = strData(2)
                Case 3
                    gudtCommandData(4).mstrConnand = strData(3)
                Case 4
                    gudtCommandData(5).mstrConnand = strData(4)
            End Select
        Next

    End Sub
#End Region


End Class
