'*******************************************************************************
' 代替: GrapeCity ActiveReports（セクションレポート）の代わり。製品は入手できないため、帳票画面が使う型だけ。
' SectionReport: DataSource の行を見出し付きで頁に割り付ける。Viewer: 頁を画面に描く。
' PdfExport: 頁を PDF（Type0 フォント・UniJIS-UCS2-H、フォント埋込なし）に書く。
' 印刷: プリンターの代わりに、スプール（%TEMP%/H0591MHA_spool/プリンター名/）へ PDF を書く。
'*******************************************************************************
Imports System.IO
Imports System.Text
Imports GrapeCity.ActiveReports.Document
Imports GrapeCity.ActiveReports.Document.Section

Namespace GrapeCity.ActiveReports

    Public Class SectionReport
        Public Property Name As String = ""
        Public Property DataSource As DataTable
        '列の左端（pt）
        Public Property ColumnLeft As Single() = {}
        Public Property Document As New SectionDocument
        Public Property RowsPerPage As Integer = 34

        '頁への割付（各頁：表題、列見出し、明細）
        Public Sub Run()
            Document.Pages.Clear()
            Dim intRow As Integer = 0
            Do
                Dim objPage As New Page
                objPage.Items.Add(New PageItem(ColumnLeft(0), 30, Name & "  " & (Document.Pages.Count + 1) & "頁", 12))
                For intC As Integer = 0 To DataSource.Columns.Count - 1
                    objPage.Items.Add(New PageItem(ColumnLeft(intC), 56, DataSource.Columns(intC).Caption, 9))
                Next
                Dim sngY As Single = 74
                Do While intRow < DataSource.Rows.Count AndAlso objPage.Items.Count < 1 + DataSource.Columns.Count * (RowsPerPage + 1)
                    For intC As Integer = 0 To DataSource.Columns.Count - 1
                        objPage.Items.Add(New PageItem(ColumnLeft(intC), sngY, CStr(DataSource.Rows(intRow)(intC)), 9))
                    Next
                    sngY += 14
                    intRow += 1
                Loop
                Document.Pages.Add(objPage)
            Loop While intRow < DataSource.Rows.Count
        End Sub
    End Class

End Namespace

Namespace GrapeCity.ActiveReports.Document.Section

    '頁上の文字（左上からの pt）
    Public Class PageItem
        Public Left, Top, Size As Single
        Public Text As String
        Public Sub New(ByVal sngLeft As Single, ByVal sngTop As Single, ByVal strText As String, ByVal sngSize As Single)
            Left = sngLeft : Top = sngTop : Text = strText : Size = sngSize
        End Sub
    End Class

    Public Class Page
        Public Const Width As Single = 842
        Public Const Height As Single = 595
        Public ReadOnly Items As New List(Of PageItem)
    End Class

    Public Class PrinterSettings
        Public Property PrinterName As String = ""
    End Class

End Namespace

Namespace GrapeCity.ActiveReports.Document

    Public Class SectionDocument
        Public ReadOnly Pages As New List(Of Page)
        Public ReadOnly Printer As New PrinterSettings

        '印刷（プリンターの代わりにスプールへ PDF）
        Public Function Print(ByVal blnDialog As Boolean, ByVal blnProgress As Boolean) As Boolean
            ' Both arguments are ignored and True is always returned. The real
            ' SectionDocument.Print can show a print dialog and a progress dialog, and it sends
            ' the pages to a printer. Here, PrinterName only names a subfolder under the temp
            ' folder, and an empty name puts the PDF directly in H0591MHA_spool.
            Dim strDir As String = Path.Combine(Path.GetTempPath(), "H0591MHA_spool", Printer.PrinterName)
            Directory.CreateDirectory(strDir)
            Call New Export.Pdf.Section.PdfExport().Export(Me, Path.Combine(strDir, Format(Now, "yyyyMMddHHmmssfff") & ".pdf"))
            Return True
        End Function
    End Class

End Namespace

Namespace GrapeCity.ActiveReports.Export.Pdf.Section

    Public Class PdfExport
        Public Sub Export(ByVal objDoc As SectionDocument, ByVal strFile As String)
            Dim lstObj As New List(Of String)
            Dim lstPage As New List(Of Integer)
            ' 1:Catalog 2:Pages 3:Font 4:CIDFont 5:ToUnicode、以降は頁と内容
            Dim sbCMap As New StringBuilder("/CIDInit /ProcSet findresource begin 12 dict begin begincmap /CMapName /UCS2 def" & vbLf &
                "1 begincodespacerange <0000> <FFFF> endcodespacerange" & vbLf & "256 beginbfrange" & vbLf)
            For i As Integer = 0 To 255
                sbCMap.AppendFormat("<{0:X2}00> <{0:X2}FF> <{0:X2}00>{1}", i, vbLf)
            Next
            sbCMap.Append("endbfrange endcmap CMapName currentdict /CMap defineresource pop end end")
            lstObj.Add("<< /Type /Catalog /Pages 2 0 R >>")
            lstObj.Add("")
            lstObj.Add("<< /Type /Font /Subtype /Type0 /BaseFont /HeiseiKakuGo-W5 /Encoding /UniJIS-UCS2-H /DescendantFonts [4 0 R] /ToUnicode 5 0 R >>")
            lstObj.Add("<< /Type /Font /Subtype /CIDFontType0 /BaseFont /HeiseiKakuGo-W5 /CIDSystemInfo << /Registry (Adobe) /Ordering (Japan1) /Supplement 2 >> /FontDescriptor 6 0 R /DW 1000 /W [1 95 500 231 632 500] >>")
            lstObj.Add(pfcStream(sbCMap.ToString()))
            lstObj.Add("<< /Type /FontDescriptor /FontName /HeiseiKakuGo-W5 /Flags 4 /FontBBox [-92 -250 1010 922] /ItalicAngle 0 /Ascent 880 /Descent -120 /CapHeight 737 /StemV 114 >>")
            For Each objPage As Page In objDoc.Pages
                Dim sb As New StringBuilder("BT" & vbLf)
                For Each objItem As PageItem In objPage.Items
                    Dim strHex As String = String.Concat(objItem.Text.Select(Function(c) AscW(c).ToString("X4")))
                    sb.AppendFormat(Globalization.CultureInfo.InvariantCulture, "/F1 {0} Tf 1 0 0 1 {1} {2} Tm <{3}> Tj{4}",
                                    objItem.Size, objItem.Left, Page.Height - objItem.Top, strHex, vbLf)
                Next
                sb.Append("ET")
                lstObj.Add(pfcStream(sb.ToString()))
                lstObj.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 " & Page.Width & " " & Page.Height & "] /Resources << /Font << /F1 3 0 R >> >> /Contents " & lstObj.Count & " 0 R >>")
                lstPage.Add(lstObj.Count)
            Next
            lstObj(1) = "<< /Type /Pages /Kids [" & String.Join(" ", lstPage.Select(Function(n) n & " 0 R")) & "] /Count " & lstPage.Count & " >>"
            Using fs As New FileStream(strFile, FileMode.Create)
                Dim enc As Encoding = Encoding.ASCII
                Dim lstOffset As New List(Of Long)
                Dim psbWrite As Action(Of String) = Sub(s)
                                                        Dim b() As Byte = enc.GetBytes(s)
                                                        fs.Write(b, 0, b.Length)
                                                    End Sub
                psbWrite("%PDF-1.4" & vbLf)
                For i As Integer = 0 To lstObj.Count - 1
                    lstOffset.Add(fs.Position)
                    psbWrite((i + 1) & " 0 obj" & vbLf & lstObj(i) & vbLf & "endobj" & vbLf)
                Next
                Dim lngXref As Long = fs.Position
                psbWrite("xref" & vbLf & "0 " & (lstObj.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
                For Each lng As Long In lstOffset
                    psbWrite(lng.ToString("0000000000") & " 00000 n " & vbLf)
                Next
                psbWrite("trailer" & vbLf & "<< /Size " & (lstObj.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & lngXref & vbLf & "%%EOF" & vbLf)
            End Using
        End Sub

        Private Shared Function pfcStream(ByVal strData As String) As String
            Return "<< /Length " & strData.Length & " >>" & vbLf & "stream" & vbLf & strData & vbLf & "endstream"
        End Function
    End Class

End Namespace

Namespace GrapeCity.ActiveReports.Viewer.Win

    '頁を縦に並べて描く
    Public Class Viewer
        Inherits UserControl

        Private mobjDoc As SectionDocument

        ''' <summary>
        ''' Unlike the ActiveReports viewer, this control has no toolbar, zoom or page navigation,
        ''' only scrolling.
        ''' </summary>
        Public Sub New()
            AutoScroll = True
            BackColor = Color.Gray
            DoubleBuffered = True
        End Sub

        Public Property Document As SectionDocument
            Get
                Return mobjDoc
            End Get
            Set(value As SectionDocument)
                mobjDoc = value
                AutoScrollMinSize = New Size(CInt(Page.Width) + 20, (CInt(Page.Height) + 10) * mobjDoc.Pages.Count + 10)
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If mobjDoc Is Nothing Then Exit Sub
            e.Graphics.TranslateTransform(AutoScrollPosition.X + 10, AutoScrollPosition.Y + 10)
            For Each objPage As Page In mobjDoc.Pages
                e.Graphics.FillRectangle(Brushes.White, 0, 0, Page.Width, Page.Height)
                '位置も字の大きさも pt を１単位として描く。字幅は PDF（半角 0.5em）と同じ等幅ゴシック
                For Each objItem As PageItem In objPage.Items
                    Using fnt As New Font("IPAGothic", objItem.Size, GraphicsUnit.Pixel)
                        e.Graphics.DrawString(objItem.Text, fnt, Brushes.Black, objItem.Left, objItem.Top - objItem.Size)
                    End Using
                Next
                e.Graphics.TranslateTransform(0, Page.Height + 10)
            Next
        End Sub
    End Class

End Namespace
