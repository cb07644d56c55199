'*******************************************************************************
' スイート共通ライブラリのダイアログの代わり（本体が手元にないため、画面が呼ぶメンバーだけ）:
' frmMASTER_GET（マスタ検索：14 担当者）、frmPassWord（パスワード入力）、frm店舗選択（対象店舗）。
'*******************************************************************************
Imports clsCommDB

Namespace frmMASTER_GET

    Public Class mfrmMASTER_GET
        Inherits Form

        Public mobjCmn As mclsCommDB
        Public mcnnMate As OracleConnection
        Public mblnInCond1_Flag As Boolean
        Public mstrInCond1_Name As String
        Public mlngInCond1_From As Long
        Public mlngInCond1_To As Long
        Public mblnInCond2_Flag As Boolean
        Public mstrInCond2_Name As String
        Public mlngInCond2_From As Long
        Public mlngInCond2_To As Long
        Public mintInMaster As Integer
        Public mintInKaisya As Integer
        Public mblnOutFlag As Boolean
        Public mlngOutCD As Long

        Public WithEvents lstMaster As New ListView With {.View = View.Details, .FullRowSelect = True, .MultiSelect = False}

        Public Sub New()
            Text = "担当者検索"
            ClientSize = New Size(360, 420)
            StartPosition = FormStartPosition.CenterParent
            lstMaster.Dock = DockStyle.Fill
            lstMaster.Columns.Add("コード", 100)
            lstMaster.Columns.Add("名称", 220)
            Controls.Add(lstMaster)
            Controls.Add(pfc閉じる(Me))
        End Sub

        '14:担当者マスタ
        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            mblnOutFlag = False
            If mintInMaster <> 14 Then Exit Sub
            Using cmd As New OracleCommand("SELECT CD, NAME FROM TANTO WHERE KAISYA = :k ORDER BY CD", mcnnMate)
                cmd.Parameters.Add(":k", mintInKaisya)
                Using rdr As OracleDataReader = cmd.ExecuteReader()
                    While rdr.Read()
                        lstMaster.Items.Add(New ListViewItem(New String() {CStr(rdr("CD")), CStr(rdr("NAME"))}))
                    End While
                End Using
            End Using
        End Sub

        '画面下の「閉じる」ボタン（Esc でも閉じる）
        Public Shared Function pfc閉じる(ByVal frm As Form) As Button
            Dim btn As New Button With {.Text = "閉じる", .Dock = DockStyle.Bottom, .Height = 32}
            AddHandler btn.Click, Sub() frm.Close()
            frm.CancelButton = btn
            Return btn
        End Function

        Private Sub lstMaster_ItemActivate(sender As Object, e As EventArgs) Handles lstMaster.ItemActivate
            mlngOutCD = CLng(lstMaster.SelectedItems(0).Text)
            mblnOutFlag = True
            Close()
        End Sub
    End Class

End Namespace

Namespace frmPassWord

    Public Class mfrmPassWord
        Inherits Form

        Public mintPassWord As Integer
        Public txtPassWord As New TextBox With {.UseSystemPasswordChar = True}

        Public Sub New()
            Text = "パスワード"
            ClientSize = New Size(240, 90)
            StartPosition = FormStartPosition.CenterParent
            txtPassWord.SetBounds(20, 16, 200, 24)
            Dim btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
            btnOK.SetBounds(80, 52, 80, 28)
            Controls.Add(txtPassWord)
            Controls.Add(btnOK)
            AcceptButton = btnOK
        End Sub

        Protected Overrides Sub OnShown(e As EventArgs)
            MyBase.OnShown(e)
            txtPassWord.Text = ""
            txtPassWord.Focus()
        End Sub

        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            mintPassWord = CInt(Val(txtPassWord.Text))
            MyBase.OnFormClosing(e)
        End Sub
    End Class

End Namespace

Namespace frm店舗選択

    Public Structure TENPO_SET
        Dim intCd As Integer
        Dim blnTSEL As Boolean
    End Structure

    Public Class mfrm店舗選択
        Inherits Form

        Public gobjcommDB As mclsCommDB
        Public mcnnMate As OracleConnection
        Public mudtTENPO_SET() As TENPO_SET = New TENPO_SET() {}
        Public mintTenpo_Max As Integer
        Public mstr名称 As String = ""
        Public lstTenpo As New CheckedListBox With {.CheckOnClick = True, .Dock = DockStyle.Fill}

        Public Sub New()
            Text = "対象店舗選択"
            ClientSize = New Size(300, 360)
            StartPosition = FormStartPosition.CenterParent
            Controls.Add(lstTenpo)
            Controls.Add(frmMASTER_GET.mfrmMASTER_GET.pfc閉じる(Me))
        End Sub

        '会社の店舗一覧
        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            lstTenpo.Items.Clear()
            Using cmd As New OracleCommand("SELECT CD, NAME FROM TENPO WHERE KAISYA = :k ORDER BY CD", mcnnMate)
                cmd.Parameters.Add(":k", CInt(gobjcommDB.Xml初期設定.Xml会社))
                Using rdr As OracleDataReader = cmd.ExecuteReader()
                    While rdr.Read()
                        lstTenpo.Items.Add(Format(rdr("CD"), "0000") & " " & CStr(rdr("NAME")))
                    End While
                End Using
            End Using
            mintTenpo_Max = lstTenpo.Items.Count
            ReDim Preserve mudtTENPO_SET(mintTenpo_Max - 1)
            For i As Integer = 0 To mintTenpo_Max - 1
                mudtTENPO_SET(i).intCd = CInt(Split(CStr(lstTenpo.Items(i)), " ")(0))
                lstTenpo.SetItemChecked(i, mudtTENPO_SET(i).blnTSEL)
            Next
        End Sub

        '選択を確定し、名称（選択店舗の要約）を作る
        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            Dim lstName As New List(Of String)
            For i As Integer = 0 To mintTenpo_Max - 1
                mudtTENPO_SET(i).blnTSEL = lstTenpo.GetItemChecked(i)
                If mudtTENPO_SET(i).blnTSEL Then lstName.Add(CStr(mudtTENPO_SET(i).intCd))
            Next
            mstr名称 = If(lstName.Count = 0, "対象店舗自由", "対象店舗:" & String.Join(",", lstName))
            MyBase.OnFormClosing(e)
        End Sub

        Public Sub subProc_Ｇ全解除()
            For i As Integer = 0 To mintTenpo_Max - 1
                mudtTENPO_SET(i).blnTSEL = False
            Next
        End Sub
    End Class

End Namespace
