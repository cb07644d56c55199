' Declares the form-wide state shared by this partial class: an Oracle connection and transaction,
' a Boolean array Fkey with indices 0 to 24, check and error flags, and the objects used to load a
' screen definition from XML. The constructor only runs InitializeComponent, and nothing in this
' file opens the connection or reads the XML.
Imports Oracle.DataAccess.Client
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document

Imports System.Xml
Imports System.Xml.Serialization
Imports System.Text

Partial Public Class mFrmH0591MHA

    '-------------------------------------------------------------------------------
    ' 画面内変数宣言
    '-------------------------------------------------------------------------------
    '   共通 
    Private mblnDBOpen As Boolean   'DBオープンなしの場合,
    '                               '　Falseにする  
    Private mstrCommand As String
    '-------------------------------------------------------------------------------


    '------------------------------------------------------------------------------
    '　各クラスで必要となる変数宣言
    '------------------------------------------------------------------------------

    ''　共通クラス用　宣言
    Public mcnnMate As New OracleConnection    'OracleLient     
    ''' <summary>
    ''' Has no initializer, so it is Nothing when the form is constructed.
    ''' </summary>
    Public mtrnOracle As OracleTransaction   'トランザクション

    '-------------------------------------------------------------------------------


    '-------- 
    '   Fkeyコントロール配列
    '-------- 
    Private Fkey(24) As Boolean

    Private mblnChk_Cancel As Boolean   'チェックエラー
    Private mblnERR_On As Boolean       'エラー画面へ変遷するか。
    Private mblnFButton_On As Boolean
    ''' <summary>
    ''' Created with the form but not added to any Controls collection here.
    ''' </summary>
    Private mconCONTROL As New Control
    Private mlbl処理区分 As New Label

    '-------------------------------------------------------------------------------
    '　機能 :定義体の変数                                                         
    '　引数 :なし　                                        　　　　               
    '　戻値 :なし                                                                 
    '--------------------------------------------------------------------------------
    Private mintBumon As Integer

    Public mXml画面定義 As New XmlData

    ''' <summary>
    ''' The default path is set at construction, while mstrXml画面定義_File, which has no initializer,
    ''' starts as Nothing.
    ''' </summary>
    Public mstr画面定義_File As String = "\INI\H0591MHA_売上CSV取込.xml"
    Public mstrXml画面定義_File As String
    Public Shift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")     'エンコードを指定
    ''' <summary>
    ''' Built for the XmlData type, the same type as mXml画面定義, so it can read or write that object.
    ''' </summary>
    Public serializer As XmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(XmlData))    'XMLシリアライザー生成指定


    '-------------------------------------------------------------------------------

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
