' Declares, nested inside the form class, a value-type record in which every member is a String,
' holding report text such as names, dates, store and register codes, quantities, costs, prices,
' file names and a printer entry. Option Strict Off lets those strings convert implicitly to and
' from numbers wherever they are used.
Option Strict Off
Option Explicit On

Partial Public Class mFrmH0591MHA
    Inherits System.Windows.Forms.Form

#Region "プロパティ"
    '*** 帳票データ：構造体宣言START ********************************
    Public Structure XmlData
        ''' <summary>
        ''' As a Structure, assigning an XmlData copies all its fields, and each String field is
        ''' Nothing until something sets it.
        ''' </summary>
        Dim Xml名称 As String
        Dim Xmlタイトル As String
        Dim Xml種別 As String
        Dim Xmlヘダー As String
        Dim Xml処理日付 As String
        Dim Xml店舗 As String
        Dim Xmlレジ As String
        Dim Xml区分 As String
        Dim Xml履歴 As String
        Dim Xmlカード As String
        Dim Xml伝票日付 As String
        Dim Xml伝票番号 As String
        Dim Xml行番号 As String
        Dim Xml担当者 As String
        Dim Xml仕入先 As String
        Dim Xmlメーカー As String
        Dim Xml部門 As String
        Dim Xml部門客数 As String
        Dim Xml商品 As String
        Dim Xmlミックス As String
        Dim Xml委託 As String
        Dim Xml特売 As String
        Dim Xml税区分 As String
        ''' <summary>
        ''' Quantities, costs and prices are kept as text, so any arithmetic or comparison needs a
        ''' conversion first.
        ''' </summary>
        Dim Xml数量 As String
        Dim Xml原価 As String
        ''' <summary>
        ''' Several values appear twice, plain and with an S suffix; the two are independent strings
        ''' and nothing here keeps them in step.
        ''' </summary>
        Dim Xml原価S As String
        Dim Xml売価 As String
        Dim Xml売価S As String
        Dim Xml売上売価 As String
        Dim Xml売上売価S As String
        Dim Xml原価合計 As String
        Dim Xml原価合計S As String
        Dim Xml売価合計 As String
        Dim Xml売価合計S As String
        Dim Xml売上売価合計 As String
        Dim Xml売上売価合計S As String
        Dim Xml値引区分 As String
        Dim Xml値引 As String
        Dim Xml値引S As String
        Dim Xml小計按分 As String
        Dim Xmlミックス按分 As String
        Dim Xml税金按分 As String
        Dim Xml客層 As String
        Dim Xml客層1 As String
        Dim Xml売上時刻 As String
        Dim Xml在庫更新 As String
        Dim Xml品番 As String
        Dim Xmlカラー As String
        Dim Xmlサイズ As String
        Dim Xml季節 As String
        Dim Xmlカラー名称 As String
        Dim Xmlサイズ名称 As String
        Dim XmlDummy As String
        ''' <summary>
        ''' Ten numbered slots, 計1 through 計10, with no meaning fixed by this declaration.
        ''' </summary>
        Dim Xml計1 As String
        Dim Xml計2 As String
        Dim Xml計3 As String
        Dim Xml計4 As String
        Dim Xml計5 As String
        Dim Xml計6 As String
        Dim Xml計7 As String
        Dim Xml計8 As String
        Dim Xml計9 As String
        Dim Xml計10 As String
        ''' <summary>
        ''' These three fields only store file names as text; nothing here opens or checks a file.
        ''' </summary>
        Dim Xml読込ファイル As String
        Dim Xml正常ファイル As String
        Dim Xmlエラーファイル As String
        Dim Xml帳票ヘッダーA As String
        Dim Xmlプリンター As String
        Dim Xml歩積P As String
        Dim Xml歩積金額P As String
        Dim Xml歩積金額 As String
        Dim Xml歩積金額合計P As String
        Dim Xml歩積金額合計 As String
        ''' <summary>
        ''' The 素原価 group repeats the plain, S and total pattern used for 原価 above.
        ''' </summary>
        Dim Xml素原価 As String
        Dim Xml素原価S As String
        Dim Xml素原価合計 As String
        Dim Xml素原価合計S As String
    End Structure
#End Region

End Class
