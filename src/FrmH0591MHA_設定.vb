'*******************************************************************************
' H0591MHA 設定：実行対象の店舗（定義の店舗をファイルから読まないとき）
'*******************************************************************************
Public Class FrmH0591MHA_設定
    Inherits System.Windows.Forms.Form

    Friend lbl対象店舗 As New Label
    Friend WithEvents btn店舗選択 As New Button
    Friend WithEvents btn閉じる As New Button

    Public Sub New()
        Me.Text = "設定"
        Me.ClientSize = New Size(420, 120)
        Me.StartPosition = FormStartPosition.CenterParent
        lbl対象店舗.SetBounds(16, 16, 388, 40)
        lbl対象店舗.BorderStyle = BorderStyle.Fixed3D
        btn店舗選択.Text = "店舗選択"
        btn店舗選択.SetBounds(16, 72, 120, 32)
        btn閉じる.Text = "閉じる"
        btn閉じる.SetBounds(284, 72, 120, 32)
        Me.Controls.AddRange(New Control() {lbl対象店舗, btn店舗選択, btn閉じる})
    End Sub

    Private Sub FrmH0591MHA_設定_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The label shows the name currently held on the shared gFrm店舗選択 form.
        lbl対象店舗.Text = gFrm店舗選択.mstr名称
    End Sub

    Private Sub btn店舗選択_Click(sender As Object, e As EventArgs) Handles btn店舗選択.Click
        ' The store-selection form is shown modally. Afterwards the label is refreshed from the
        ' same field, so it shows whatever mstr名称 holds at that point, whether or not a new store
        ' was chosen.
        gFrm店舗選択.ShowDialog()
        lbl対象店舗.Text = gFrm店舗選択.mstr名称
    End Sub

    Private Sub btn閉じる_Click(sender As Object, e As EventArgs) Handles btn閉じる.Click
        Me.Close()
    End Sub
End Class
