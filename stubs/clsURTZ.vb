'*******************************************************************************
' スイート共通ライブラリ clsURTZ（売上データ）の代わり。本体が手元にないため、画面が呼ぶメンバーだけ。
' mclsURTZ: 既存売上の件数。mclsURTZ配列: URTZM/URTZT と履歴 URPRM/URPRT への一括登録。
' 配列名 Mm…/Tm… から型の接頭辞を除いた名前が列名（MmintSDATE → SDATE）。
'*******************************************************************************
Imports System.Reflection
Imports clsCommDB

Namespace clsURTZ

    Public Class mclsURTZ
        Inherits mclsMaster
        Public intInS_Date_F As Integer
        Public intInS_Date_T As Integer
        Public intInTENPO_F As Integer
        Public intInTENPO_T As Integer
        Public intInREGNO_F As Integer
        Public intInREGNO_T As Integer
        Public lngInKYAKU_F As Long
        Public lngInKYAKU_T As Long
        Public intInDENP_F As Integer
        Public intInDENP_T As Integer
        Public lngInTANTO_F As Long
        Public lngInTANTO_T As Long

        '条件範囲内の URTZM の行数
        Public Function Fnc売上_Data_Chk() As Integer
            Dim dt As DataTable = pfcTable("SELECT COUNT(*) AS CO FROM URTZM WHERE KAISYA = :p0" &
                " AND SDATE BETWEEN :p1 AND :p2 AND TENPO BETWEEN :p3 AND :p4 AND REGNO BETWEEN :p5 AND :p6" &
                " AND KYAKU BETWEEN :p7 AND :p8 AND DENP BETWEEN :p9 AND :p10 AND TANTO BETWEEN :p11 AND :p12",
                mintKAISYA, intInS_Date_F, intInS_Date_T, intInTENPO_F, intInTENPO_T, intInREGNO_F, intInREGNO_T,
                lngInKYAKU_F, lngInKYAKU_T, intInDENP_F, intInDENP_T, lngInTANTO_F, lngInTANTO_T)
            Return CInt(dt.Rows(0)("CO"))
        End Function
    End Class

    Public Class mclsURTZ配列
        Inherits mclsMaster

        Public mtrnOracle As OracleTransaction
        Public gintMax As Integer

        '明細（URTZM・URPRM）
        Public MmintSETDATE(), MmintHENDATE(), MmintDELDATE(), MmintKOSDATE(), MmintKOSTIME(), MmintTNMTNO() As Integer
        Public MmstrPGMID() As String
        Public MmintPRSEQ(), MmintPRMODE(), MmintPRTYPE(), MmintKAISYA(), MmintSDATE(), MmintTENPO(), MmintREGNO() As Integer
        Public MmintKUBN(), MmintMKUBN() As Integer
        Public MmlngKYAKU(), MmlngCCD() As Long
        Public MmintDDATE(), MmintDENP(), MmintGYO(), MmintBGYO() As Integer
        Public MmlngTANTO() As Long
        Public MmintSIIRE(), MmintMAKER(), MmintBUMON(), MmintKYKSU() As Integer
        Public MmlngJAN() As Long
        Public MmintMIX(), MmintITAK(), MmintTOKUBAI(), MmintTAXKUBN() As Integer
        Public MmdecKOSU(), MmdecDKIN(), MmdecDKINS(), MmdecUKIN(), MmdecUKINS(), MmdecURKIN(), MmdecURKINS() As Decimal
        Public MmdecDKEI(), MmdecDKEIS(), MmdecUKEI(), MmdecUKEIS(), MmdecURKEI(), MmdecURKEIS() As Decimal
        Public MmintNKUBN() As Integer
        Public MmdecNEBK(), MmdecNEBKS(), MmdecSKEIANBN(), MmdecMIXANBN(), MmdecTAXANBN() As Decimal
        Public MmintKYKSO(), MmintKYKSO1(), MmintUTIME(), MmintZKOSIN() As Integer
        Public MmstrHINBAN() As String
        Public MmintCOLONO(), MmintSIZENO(), MmintKISETU() As Integer
        Public MmstrCOLOR(), MmstrSSIZE() As String
        Public MmintSENDFLAG(), MmintPACKFLAG(), MmintPROMOTE(), MmintRMOM(), MmintSTORECD_MAIN(), MmintCHARGECB() As Integer
        Public MmintDATEPAIED(), MmintAPPLYPOINT(), MmintCLASS(), MmintHINBAN_N(), MmintCOLOR_N() As Integer
        Public MmdecBUDUMI_P(), MmdecBUDUMI_PKIN(), MmdecBUDUMI_PKEI(), MmdecBUDUMI_KIN(), MmdecBUDUMI_KEI() As Decimal
        Public MmdecSDKIN(), MmdecSDKINS(), MmdecSDKEI(), MmdecSDKEIS() As Decimal

        '伝票・支払（URTZT・URPRT）
        Public TmintSETDATE(), TmintHENDATE(), TmintDELDATE(), TmintKOSDATE(), TmintKOSTIME(), TmintTNMTNO() As Integer
        Public TmstrPGMID() As String
        Public TmintPRSEQ(), TmintPRMODE(), TmintKAISYA(), TmintSDATE(), TmintTENPO(), TmintREGNO(), TmintKUBN() As Integer
        Public TmlngKYAKU(), TmlngCCD() As Long
        Public TmintDDATE(), TmintDENP(), TmintGYO() As Integer
        Public TmlngTANTO() As Long
        Public TmintKYKSO(), TmintUTIME(), TmintDKUBN() As Integer
        Public TmDecDATA1(), TmDecDATA2(), TmDecDATA3(), TmDecDATA4(), TmDecDATA7(), TmDecDATA8(), TmDecDATA9() As Decimal
        Public TmDecDATA10(), TmDecDATA11(), TmDecDATA12(), TmDecDATA13() As Decimal
        Public TmstrMEMO1(), TmstrMEMO2() As String
        Public TmintSENDFLAG() As Integer

        Private Function pfcFields(ByVal strHead As String) As List(Of FieldInfo)
            Return GetType(mclsURTZ配列).GetFields().Where(Function(fi) fi.Name.StartsWith(strHead) AndAlso fi.FieldType.IsArray).ToList()
        End Function

        Private Sub psbReDim(ByVal strHead As String, ByVal intMax As Integer)
            For Each fi As FieldInfo In pfcFields(strHead)
                fi.SetValue(Me, Array.CreateInstance(fi.FieldType.GetElementType(), intMax + 1))
            Next
        End Sub

        Public Sub SubUrtzM_配列_ReDim(ByVal intMax As Integer)
            psbReDim("Mm", intMax)
        End Sub

        Public Sub SubUrtzT_配列_ReDim(ByVal intMax As Integer)
            psbReDim("Tm", intMax)
        End Sub

        Public Sub SubUrtzM_配列_Clear()
            psbReDim("Mm", 0)
        End Sub

        Public Sub SubUrtzT_配列_Clear()
            psbReDim("Tm", 0)
        End Sub

        ' 0～gintMax-1 行を mtrnOracle の中で登録。失敗したらロールバックして False。
        Private Function pfcInsert(ByVal strTable As String, ByVal strHead As String) As Boolean
            Dim lstFi As List(Of FieldInfo) = pfcFields(strHead)
            Dim lstCol As List(Of String) = lstFi.Select(Function(fi) fi.Name.Substring(5)).ToList()
            Dim strSQL As String = "INSERT INTO " & strTable & " (" & String.Join(", ", lstCol) & ") VALUES (" &
                                   String.Join(", ", lstCol.Select(Function(c) ":" & c)) & ")"
            Try
                For intI As Integer = 0 To gintMax - 1
                    Using cmd As New OracleCommand(strSQL, mcnnMate)
                        cmd.Transaction = mtrnOracle
                        For Each fi As FieldInfo In lstFi
                            cmd.Parameters.Add(":" & fi.Name.Substring(5), CType(fi.GetValue(Me), Array).GetValue(intI))
                        Next
                        cmd.ExecuteNonQuery()
                    End Using
                Next
                Return True
            Catch ex As Exception
                mclsCommDB.psbログ出力ERR_LOG(strTable, "登録失敗", ex)
                mtrnOracle.Rollback()
                Return False
            End Try
        End Function

        Public Function FncURTZM_InSert配列() As Boolean
            Return pfcInsert("URTZM", "Mm")
        End Function

        Public Function FncURTZT_InSert配列() As Boolean
            Return pfcInsert("URTZT", "Tm")
        End Function

        Public Function FncURPRM_InSert配列() As Boolean
            Return pfcInsert("URPRM", "Mm")
        End Function

        Public Function FncURPRT_InSert配列() As Boolean
            Return pfcInsert("URPRT", "Tm")
        End Function
    End Class

End Namespace
