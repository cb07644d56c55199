'*******************************************************************************
' H0591MHA 定義確認・定義変更：取込定義の各項目の表示と編集
'*******************************************************************************
Imports System.IO

Public Class FrmH0591MHA_変更
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by the caller before the form loads. Load uses it for the title, for whether the grid
    ''' can be edited, and for whether the save button is enabled.
    ''' </summary>
    Public gblnRead_only As Boolean
    ''' <summary>
    ''' Becomes True only in btn保存_Click, after the file has been written. A caller can read it once
    ''' the form closes to see whether a save happened.
    ''' </summary>
    Public gblnSetFlag As Boolean
    ''' <summary>
    ''' If Xml名称 is Nothing when the form loads, this is replaced by the contents of the definition
    ''' file.
    ''' </summary>
    Public mXml画面定義 As mFrmH0591MHA.XmlData

    Friend WithEvents dgv定義 As New DataGridView
    Friend WithEvents btn保存 As New Button
    Friend WithEvents btn閉じる As New Button

    ''' <summary>
    ''' There are nine value headers between 項目 and the hidden 残り column, so each row has ten value
    ''' cells. That matches the Split limit of 10 on load and the 1 To 10 loop on save.
    ''' </summary>
    Private ReadOnly mstrCol() As String = {"Dummy/フォルダー", "名称", "Flag", "col", "Check", "Num", "Zero", "Byte", "NULL"}

    Public Sub New()
        Me.Text = "定義"
        Me.ClientSize = New Size(1000, 640)
        Me.StartPosition = FormStartPosition.CenterParent
        dgv定義.SetBounds(8, 8, 984, 576)
        dgv定義.AllowUserToAddRows = False
        dgv定義.AllowUserToDeleteRows = False
        dgv定義.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        dgv定義.Columns.Add("項目", "項目")
        For Each strCol As String In mstrCol
            dgv定義.Columns.Add(strCol, strCol)
        Next
        dgv定義.Columns.Add("残り", "残り")
        dgv定義.Columns(0).ReadOnly = True
        dgv定義.Columns("残り").Visible = False
        btn保存.Text = "保存"
        btn保存.SetBounds(8, 596, 120, 36)
        btn閉じる.Text = "閉じる"
        btn閉じる.SetBounds(872, 596, 120, 36)
        Me.Controls.AddRange(New Control() {dgv定義, btn保存, btn閉じる})
    End Sub

    Private ReadOnly Property pobjMain As mFrmH0591MHA
        Get
            ' First() throws if no mFrmH0591MHA is open, so this form depends on the main form
            ' being open.
            Return Application.OpenForms.OfType(Of mFrmH0591MHA)().First()
        End Get
    End Property

    Private Sub FrmH0591MHA_変更_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = If(gblnRead_only, "定義確認", "定義変更")
        ' 定義が渡されないとき（定義確認）は定義ファイルを読む
        If mXml画面定義.Xml名称 Is Nothing Then
            With pobjMain
                Using r As New StreamReader(.mstrXml画面定義_File, .Shift_JIS)
                    mXml画面定義 = CType(.serializer.Deserialize(r), mFrmH0591MHA.XmlData)
                End Using
            End With
        End If
        ' The definition is boxed so reflection can read each public field of XmlData by name.
        Dim objData As ValueType = mXml画面定義
        For Each fi In GetType(mFrmH0591MHA.XmlData).GetFields()
            ' A field that is Nothing is read as an empty string. The limit of 10 puts any text
            ' after the ninth comma into the tenth piece, which lands in the hidden 残り column.
            Dim strItem() As String = Split(If(CStr(fi.GetValue(objData)), ""), ",", 10)
            Dim intRow As Integer = dgv定義.Rows.Add()
            ' The field name in column 0 is read-only because btn保存_Click uses it to find the
            ' field again.
            dgv定義.Rows(intRow).Cells(0).Value = fi.Name
            For intI As Integer = 0 To strItem.Length - 1
                dgv定義.Rows(intRow).Cells(intI + 1).Value = strItem(intI)
            Next
        Next
        dgv定義.ReadOnly = gblnRead_only
        btn保存.Enabled = Not gblnRead_only
    End Sub

    '編集した定義を定義ファイルへ保存（subXML_NoFile と同じ書式）
    Private Sub btn保存_Click(sender As Object, e As EventArgs) Handles btn保存.Click
        ' SetValue changes this boxed copy, which is copied back into mXml画面定義 after the loop.
        Dim objData As ValueType = mXml画面定義
        For Each row As DataGridViewRow In dgv定義.Rows
            Dim lstItem As New List(Of String)
            For intI As Integer = 1 To 10
                ' Collection stops at the first cell whose value is Nothing, so later cells in
                ' that row are not saved.
                If row.Cells(intI).Value Is Nothing Then Exit For
                lstItem.Add(CStr(row.Cells(intI).Value))
            Next
            ' Example: cells "A" and "B" are joined back into "A,B" on the field named in column
            ' 0.
            GetType(mFrmH0591MHA.XmlData).GetField(CStr(row.Cells(0).Value)).SetValue(objData, String.Join(",", lstItem))
        Next
        mXml画面定義 = CType(objData, mFrmH0591MHA.XmlData)
        With pobjMain
            ' False overwrites the file, using the same Shift_JIS encoding the reader uses.
            Using w As New StreamWriter(.mstrXml画面定義_File, False, .Shift_JIS)
                .serializer.Serialize(w, mXml画面定義)
            End Using
        End With
        gblnSetFlag = True
        Me.Close()
    End Sub

    Private Sub btn閉じる_Click(sender As Object, e As EventArgs) Handles btn閉じる.Click
        Me.Close()
    End Sub
End Class
