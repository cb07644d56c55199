'*******************************************************************************
' H0591MHA エラー帳票：取込でエラーになった行（F8 の CSV と同じ列）
' gintPrintType 1:表示 2:印刷（gstrPrinterNm、なければ初期設定のプリンター） 3:PDF（選んだファイル）
'*******************************************************************************
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf.Section

Public Class mFrmRptPrint
    Inherits System.Windows.Forms.Form

    Friend vwrReport As New GrapeCity.ActiveReports.Viewer.Win.Viewer
    Friend mrptReport As New SectionReport

    Public Sub New()
        Me.Text = gHeaderTitle & " エラー一覧"
        Me.ClientSize = New Size(900, 640)
        Me.StartPosition = FormStartPosition.CenterParent
        vwrReport.Dock = DockStyle.Fill
        Me.Controls.Add(vwrReport)
    End Sub

    Private Sub mFrmRptPrint_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim dtReport As New DataTable
        ' Only the first nine header names are used. The columns keep their default names and
        ' carry the heading in Caption, which the report prints above each column, so their order
        ' must match the order of the values added for each row.
        With gudt帳票ヘッダー項目Data(0)
            For Each strCaption As String In {.mstrHeaderNm1, .mstrHeaderNm2, .mstrHeaderNm3, .mstrHeaderNm4, .mstrHeaderNm5,
                                              .mstrHeaderNm6, .mstrHeaderNm7, .mstrHeaderNm8, .mstrHeaderNm9}
                dtReport.Columns.Add().Caption = strCaption
            Next
        End With
        ' The loop starts at 1, so element 0 of gudtURTZ never appears, and the first value
        ' printed for each row is its array index.
        For intI As Integer = 1 To gudtURTZ.Length - 1
            With gudtURTZ(intI)
                If .mintERR <> 0 Then
                    dtReport.Rows.Add(Format(intI, "#0"), Format(.mintSDATE, "#0"), Format(.mintTENPO, "#0"), Format(.mintREGNO, "#0"),
                                      Format(.mintDENP, "#0"), Format(.mintGYO, "#0"), Format(.mlngJAN, "#0"),
                                      If(.mintERR = 9, "未処理エラー", "処理エラー"), Mid(.mstrErr, 2))
                End If
            End With
        Next
        With mrptReport
            .Name = gHeaderTitle & "（" & gstrPGMID & "）エラー一覧"
            .DataSource = dtReport
            ' These are nine left edges in points, one per column. Run indexes this array by
            ' column number, so it needs at least as many entries as dtReport has columns.
            .ColumnLeft = {30, 62, 110, 140, 184, 232, 256, 330, 400}
            ' Run fills Document.Pages, so it must come before the document is shown, printed or
            ' exported below.
            .Run()
        End With

        Select Case gintPrintType
            Case 1
                vwrReport.Document = mrptReport.Document
            Case 2
                mrptReport.Document.Printer.PrinterName = If(gstrPrinterNm <> "", gstrPrinterNm, gstrIniプリンター)
                mrptReport.Document.Print(False, False)
                ' Close is queued with BeginInvoke, so the form closes after Load has returned
                ' rather than from inside it.
                Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
            Case 3
                Call New PdfExport().Export(mrptReport.Document, gobjCommDB.mstrCSV_Write_File_Name)
                Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
        End Select
    End Sub
End Class
