'*******************************************************************************
' スイート共通ライブラリのマスタクラス群（clsSYSTM, clsSNAME, clsTANTO, clsTENPO, clsBUMON,
' clsMAKER, clsCLASS, clsSIIRE, clsHINBAN, clsREGMF, clsMIXMT, clsSYOHN, clsTAXMF, clsKMF,
' clsJAN, cls共通TAX）の代わり。本体が手元にないため、画面が呼ぶメンバーだけを持つ。
' 各 fnc…_get は mudt…(0) のキーでレコードを読み、同じスロットに入れる。
'*******************************************************************************
Imports System.Reflection
Imports clsCommDB

Namespace clsCommDB
    Partial Public Class mclsMaster
        ' DataRow を構造体へ（フィールド名 mintTENPO → 列 TENPO）
        Protected Shared Function pfcToUdt(Of T)(ByVal dr As DataRow) As T
            Dim obj As ValueType = CType(Activator.CreateInstance(GetType(T)), ValueType)
            For Each fi As FieldInfo In GetType(T).GetFields()
                Dim strCol As String = fi.Name.Substring(4)
                If dr.Table.Columns.Contains(strCol) AndAlso Not IsDBNull(dr(strCol)) Then
                    fi.SetValue(obj, Convert.ChangeType(dr(strCol), fi.FieldType))
                End If
            Next
            Return CType(CObj(obj), T)
        End Function
    End Class
End Namespace

Namespace clsSYSTM
    Public Structure SYSTM
        Dim mintKAISYA As Integer
        Dim mintURILOCK As Integer
        Dim mintHASU As Integer
        Dim mintURDENGYO As Integer
    End Structure

    Public Class mclsSYSTM
        Inherits mclsMaster
        Public mudtSYSTM(0) As SYSTM

        Public Sub subシステム_Clear_All()
            ReDim mudtSYSTM(0)
        End Sub

        Public Function fncシステム_get() As Boolean
            Dim dr As DataRow = pfcRow("SELECT * FROM SYSTM WHERE KAISYA = :p0", mudtSYSTM(0).mintKAISYA)
            If dr Is Nothing Then Return False
            mudtSYSTM(0) = pfcToUdt(Of SYSTM)(dr)
            Return True
        End Function
    End Class
End Namespace

Namespace clsSNAME
    Public Structure SNAME
        Dim mintKAISYA As Integer
        Dim mintMAIN As Integer
        Dim mlngSUB As Long
        Dim mdecVALUE1 As Decimal
        Dim mdecVALUE2 As Decimal
    End Structure

    Public Class mclsSNAME
        Inherits mclsMaster
        Public mudtSNAME(0) As SNAME

        Public Function fncその他名_get() As Boolean
            With mudtSNAME(0)
                Dim dr As DataRow = pfcRow("SELECT * FROM SNAME WHERE KAISYA = :p0 AND MAIN = :p1 AND SUB = :p2", .mintKAISYA, .mintMAIN, .mlngSUB)
                If dr Is Nothing Then Return False
                mudtSNAME(0) = pfcToUdt(Of SNAME)(dr)
            End With
            Return True
        End Function

        Protected Overrides ReadOnly Property pstrIndexSQL As String
            Get
                Return "SELECT MAIN AS ""Main"", SUB AS ""Sub"" FROM SNAME WHERE KAISYA = :p0"
            End Get
        End Property
    End Class
End Namespace

Namespace clsTANTO
    Public Class mclsTANTO
        Inherits mclsMaster
        Public mlngCD As Long
        Public mstrTANTO_Name As String
        Public mintPassWord As Integer
        Public mintLevel As Integer

        Public Function fncTANTO_Check() As Boolean
            Dim dr As DataRow = pfcRow("SELECT * FROM TANTO WHERE KAISYA = :p0 AND CD = :p1", mintKAISYA, mlngCD)
            If dr Is Nothing Then Return False
            mstrTANTO_Name = CStr(dr("NAME"))
            mintPassWord = CInt(dr("PASSWORD"))
            mintLevel = CInt(dr("LEVEL"))
            Return True
        End Function

    End Class
End Namespace

Namespace clsTENPO
    Public Class mclsTENPO
        Inherits mclsMaster
    End Class
End Namespace

Namespace clsMAKER
    Public Class mclsMAKER
        Inherits mclsMaster
    End Class
End Namespace

Namespace clsCLASS
    Public Class mclsCLASS
        Inherits mclsMaster
    End Class
End Namespace

Namespace clsSIIRE
    Public Class mclsSIIRE
        Inherits mclsMaster
    End Class
End Namespace

Namespace clsHINBAN
    Public Class mclsHINBAN
        Inherits mclsMaster
        Protected Overrides ReadOnly Property pstrIndexSQL As String
            Get
                Return "SELECT MAKER, HINBAN FROM HINBAN WHERE KAISYA = :p0"
            End Get
        End Property
    End Class
End Namespace

Namespace clsMIXMT
    Public Class mclsMIXMT
        Inherits mclsMaster
        Protected Overrides ReadOnly Property pstrIndexSQL As String
            Get
                Return "SELECT TENPO, CD FROM MIXMT WHERE KAISYA = :p0"
            End Get
        End Property
    End Class
End Namespace

Namespace clsREGMF
    Public Class mclsREGMF
        Inherits mclsMaster
        Public Function FncREGMF_DataTable_Get_2(ByVal dtTable As DataTable) As Boolean
            Call psbFill(dtTable, "SELECT TENPO, REGNO FROM REGMF WHERE KAISYA = :p0", mintKAISYA)
            Return True
        End Function
    End Class
End Namespace

Namespace clsBUMON
    Public Structure BUMON
        Dim mintKAISYA As Integer
        Dim mintCD As Integer
        Dim mdecGENKARITU As Decimal
        Dim mdecBUDUMIP As Decimal
        Dim mdecBUDUMIKIN As Decimal
        Dim mintSIRTAX As Integer
        Dim mintTAXNO As Integer
    End Structure

    Public Class mclsBUMON
        Inherits mclsMaster
        Public mudtBUMON(0) As BUMON

        Public Sub sub部門_Clear_All()
            ReDim mudtBUMON(0)
        End Sub

        Public Function fnc部門_get() As Boolean
            Dim dr As DataRow = pfcRow("SELECT * FROM BUMON WHERE KAISYA = :p0 AND CD = :p1", mudtBUMON(0).mintKAISYA, mudtBUMON(0).mintCD)
            If dr Is Nothing Then Return False
            mudtBUMON(0) = pfcToUdt(Of BUMON)(dr)
            Return True
        End Function

    End Class
End Namespace

Namespace clsSYOHN
    Public Structure SYOHN
        Dim mintKAISYA As Integer
        Dim mintTENPO As Integer
        Dim mlngCD As Long
        Dim mintBUMON As Integer
        Dim mlngTANTO As Long
        Dim mintSIIRE As Integer
        Dim mintMAKER As Integer
        Dim mintITAK As Integer
        Dim mstrHINBAN As String
        Dim mintCOLONO As Integer
        Dim mintSIZENO As Integer
        Dim mintKISETU As Integer
        Dim mstrCOLOR As String
        Dim mstrSSIZE As String
        Dim mintURITAX As Integer
        Dim mdecDKIN As Decimal
        Dim mdecDKINS As Decimal
        Dim mdecUKIN As Decimal
        Dim mdecUKINS As Decimal
        Dim mdecSDKIN As Decimal
        Dim mdecSDKINS As Decimal
        Dim mdecBUDUMI_P As Decimal
        Dim mdecBUDUMI_PKIN As Decimal
        Dim mdecBUDUMI_KIN As Decimal
        Dim mintBUDUMI_FLG As Integer
    End Structure

    Public Class mclsSYOHN
        Inherits mclsMaster
        Public mudtSYOHN(0) As SYOHN
        Public mbln有効(80) As Boolean
        Public mintSyohnTenpoLock As Integer
        Public mintTenpo As Integer
        Public mlngCd As Long

        Public Sub sub商品_Clear_All()
            ReDim mudtSYOHN(0)
        End Sub

        Public Function fnc商品_get() As Boolean
            With mudtSYOHN(0)
                Dim dr As DataRow = pfcRow("SELECT * FROM SYOHN WHERE KAISYA = :p0 AND TENPO = :p1 AND CD = :p2", .mintKAISYA, .mintTENPO, .mlngCD)
                If dr Is Nothing Then Return False
                mudtSYOHN(0) = pfcToUdt(Of SYOHN)(dr)
            End With
            Return True
        End Function

        '店舗の商品、なければ（店舗ロックでなければ）全店共通（店舗 0）の商品があるか
        Public Function fncSyohn_Check() As Boolean
            Dim dt As DataTable = pfcTable("SELECT TENPO FROM SYOHN WHERE KAISYA = :p0 AND CD = :p1 AND (TENPO = :p2 OR (TENPO = 0 AND :p3 <> 1))",
                                           mintKAISYA, mlngCd, mintTenpo, mintSyohnTenpoLock)
            Return dt.Rows.Count > 0
        End Function
    End Class
End Namespace

Namespace clsTAXMF
    Public Class mclsTAXMF
        Inherits mclsMaster
        Public mintCD As Integer
        Public mintZDATE As Integer
        Public mdecRITU1 As Decimal
        Public mdecRITU2 As Decimal

        Public Function fncTAXMF_Check() As Boolean
            Dim dr As DataRow = pfcRow("SELECT * FROM TAXMF WHERE KAISYA = :p0 AND CD = :p1", mintKAISYA, mintCD)
            If dr Is Nothing Then Return False
            mintZDATE = CInt(dr("ZDATE"))
            mdecRITU1 = CDec(dr("RITU1"))
            mdecRITU2 = CDec(dr("RITU2"))
            Return True
        End Function
    End Class
End Namespace

Namespace clsKMF
    Public Structure KMF
        Dim mintKAISYA As Integer
        Dim mlngCD As Long
        Dim mlngCCD As Long
    End Structure

    Public Class mclsKMF
        Inherits mclsMaster
        Public mlngCd As Long
        Public mudtKMF(0) As KMF

        '顧客コードの存在
        Public Function fncKmf_Check() As Boolean
            Return pfcRow("SELECT CD FROM KMF WHERE KAISYA = :p0 AND CD = :p1", mintKAISYA, mlngCd) IsNot Nothing
        End Function

        '得意先 CCD の存在
        Public Function fncKmf_Check2() As Boolean
            Return pfcRow("SELECT CD FROM KMF WHERE KAISYA = :p0 AND CCD = :p1", mintKAISYA, mlngCd) IsNot Nothing
        End Function

        Public Function fncGetByCCD(ByVal lngCCD As Long) As Boolean
            Dim dr As DataRow = pfcRow("SELECT * FROM KMF WHERE KAISYA = :p0 AND CCD = :p1 ORDER BY CD", mintKAISYA, lngCCD)
            If dr Is Nothing Then Return False
            mudtKMF(0) = pfcToUdt(Of KMF)(dr)
            Return True
        End Function
    End Class
End Namespace

Namespace clsJAN
    Public Class mclsJAN
        Public mlngInJAN As Long

        'モジュラス10 ウェイト3・1（チェックデジットの左隣から 3,1,3,…）
        Public Function fncＪＡＮ_Chk() As Boolean
            Dim strJAN As String = CStr(mlngInJAN)
            Dim intSum As Integer = 0
            For i As Integer = strJAN.Length - 2 To 0 Step -1
                intSum += CInt(strJAN.Substring(i, 1)) * If((strJAN.Length - 2 - i) Mod 2 = 0, 3, 1)
            Next
            Return (10 - intSum Mod 10) Mod 10 = CInt(strJAN.Substring(strJAN.Length - 1))
        End Function
    End Class
End Namespace

Namespace cls共通TAX
    Public Class mcls共通TAX
        Public mintInKeta As Integer
        Public mintInType As Integer
        Public mintTAX As Integer
        Public mdecTAXInData As Decimal
        Public mdecTAXOutData As Decimal

        '税抜 → 税込
        Public Sub subTAXIN()
            mdecTAXInData = mdecTAXOutData + fncRound(mdecTAXOutData * mintTAX / 100D, mintInKeta, mintInType)
        End Sub

        '税込 → 税抜
        Public Sub subTAXOut()
            mdecTAXOutData = mdecTAXInData - fncRound(mdecTAXInData * mintTAX / (100D + mintTAX), mintInKeta, mintInType)
        End Sub

        '端数処理 0:四捨五入 1:切捨て 2:切上げ（小数 intKeta 桁に）
        Public Shared Function fncRound(ByVal decData As Decimal, ByVal intKeta As Integer, ByVal intType As Integer) As Decimal
            Dim decBase As Decimal = CDec(10 ^ intKeta)
            Dim decW As Decimal = decData * decBase
            Select Case intType
                Case 1
                    decW = Math.Truncate(decW)
                Case 2
                    decW = If(decW >= 0, Math.Ceiling(decW), Math.Floor(decW))
                Case Else
                    decW = Math.Round(decW, MidpointRounding.AwayFromZero)
            End Select
            Return decW / decBase
        End Function
    End Class
End Namespace
