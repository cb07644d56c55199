'*******************************************************************************
' スイート共通ライブラリの画面部品の代わり（本体が手元にないため、画面が呼ぶメンバーだけ）:
' cntFkeyPanel（ファンクションキー・メッセージ・進捗）、cntHeadPanel（ヘッダー）。
'*******************************************************************************
Namespace cntFkeyPanel

    Public Class cntFkeyPanel
        Inherits UserControl

        Public mcntFPintF_FUNC(24) As Boolean
        Public mcntFPstrL_NAME(24) As String
        Public mcntFPstrB_NAME(24) As String
        Public mcntFPcolBColor(24) As Color
        Public mcntFPcolFColor(24) As Color
        Public mcntFPstrMsg As String = ""
        Public mcntFPintPbar(1) As Integer

        Public Event cntFkey_Down(ByVal e As Integer)
        Public Event cntFkey_Mouse(ByVal e As Boolean, ByVal intI As Integer)

        Private mbtnKey(12) As Button
        Private mlblMsg As New Label
        Private mpbrBar As New ProgressBar
        Private mintPage As Integer = 1

        Public Sub New()
            AutoScaleMode = AutoScaleMode.None
            mlblMsg.SetBounds(0, 0, 1012, 13)
            mlblMsg.TextAlign = ContentAlignment.MiddleCenter
            mpbrBar.SetBounds(0, 14, 1012, 10)
            Controls.Add(mlblMsg)
            Controls.Add(mpbrBar)
            For i As Integer = 1 To 12
                Dim intKey As Integer = i
                mbtnKey(i) = New Button With {.Name = "btnF" & i, .TabStop = False}
                mbtnKey(i).SetBounds(4 + (i - 1) * 84, 26, 80, 30)
                AddHandler mbtnKey(i).Click, Sub() cntFkey_Down_Chk(intKey)
                AddHandler mbtnKey(i).MouseEnter, Sub() RaiseEvent cntFkey_Mouse(True, intKey)
                AddHandler mbtnKey(i).MouseLeave, Sub() RaiseEvent cntFkey_Mouse(False, intKey)
                Controls.Add(mbtnKey(i))
            Next
        End Sub

        Public Sub mcntFP_Init()
            For i As Integer = 0 To 24
                mcntFPintF_FUNC(i) = False
                mcntFPstrL_NAME(i) = ""
                mcntFPstrB_NAME(i) = ""
                mcntFPcolBColor(i) = Color.LightGray
                mcntFPcolFColor(i) = Color.Black
            Next
            mcntFPstrMsg = ""
            cntsubFP_Disp(1)
        End Sub

        '1:１頁目 2:２頁目（Shift） 5:メッセージ 6:進捗
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
            Select Case intMode
                Case 1, 2
                    mintPage = intMode
                    For i As Integer = 1 To 12
                        Dim intSlot As Integer = i + (mintPage - 1) * 12
                        With mbtnKey(i)
                            .Text = mcntFPstrL_NAME(intSlot) & " " & mcntFPstrB_NAME(intSlot)
                            .BackColor = mcntFPcolBColor(intSlot)
                            .ForeColor = mcntFPcolFColor(intSlot)
                            .Enabled = mcntFPintF_FUNC(intSlot)
                        End With
                    Next
                Case 5
                    mlblMsg.Text = mcntFPstrMsg
                Case 6
                    mpbrBar.Maximum = Math.Max(mcntFPintPbar(0), 0)
                    mpbrBar.Value = Math.Min(Math.Max(mcntFPintPbar(1), 0), mpbrBar.Maximum)
            End Select
        End Sub

        'F1～F12（２頁目表示中は +12）
        Public Sub cntFkey_Down_Chk(ByVal intKey As Integer)
            Dim intSlot As Integer = intKey + If(mintPage = 2 AndAlso intKey <= 12, 12, 0)
            If intSlot >= 1 AndAlso intSlot <= 24 AndAlso mcntFPintF_FUNC(intSlot) Then
                RaiseEvent cntFkey_Down(intSlot)
            End If
        End Sub

        Public Sub cntsubFP_Focus(ByVal intSlot As Integer)
            mbtnKey((intSlot - 1) Mod 12 + 1).Focus()
        End Sub
    End Class

End Namespace

Namespace cntHaedPanel

    Public Class cntHeadPanel
        Inherits UserControl

        Public mcntHP_NAME(9) As String
        Private mlblName(9) As Label

        Public Sub New()
            For i As Integer = 0 To 9
                mlblName(i) = New Label With {.AutoSize = False, .TextAlign = ContentAlignment.MiddleLeft}
                Controls.Add(mlblName(i))
            Next
            ' 0:タイトル 1:PGMID 2:版 3～9:店舗・端末・担当者
            mlblName(0).SetBounds(270, 4, 500, 32)
            mlblName(0).Font = New Font(Font.FontFamily, 18)
            mlblName(1).SetBounds(800, 4, 100, 20)
            mlblName(2).SetBounds(900, 4, 110, 20)
            For i As Integer = 3 To 9
                mlblName(i).SetBounds(270 + (i - 3) * 100, 40, If(i = 9, 140, 96), 20)
            Next
        End Sub

        Public Sub mcntHP_Init()
            For i As Integer = 0 To 9
                mcntHP_NAME(i) = ""
            Next
            mcntHP_Disp()
        End Sub

        Public Sub mcntHP_Disp()
            For i As Integer = 0 To 9
                mlblName(i).Text = mcntHP_NAME(i)
            Next
        End Sub
    End Class

End Namespace
