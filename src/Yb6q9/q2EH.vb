' Saves a DataGridView's header and filled rows to a Shift_JIS CSV file that the user picks,
' paints a fixed set of TableLayoutPanel cells in two dark grey shades, and manages the form's
' always-on-top state. On a save, SaveCsvButton_Click passes the chosen path to SaveGridToCsv,
' which turns the grid into a jagged string array and hands it to WriteCsv to quote and write. The
' alwaysOnTop field is shared by the toggle handler and the child-close handler. Opening a note
' window clears TopMost so the note can come to the front, and closing it turns TopMost back on
' only if the user had enabled it.
Option Explicit On

Imports System.IO
Imports System.Text

Namespace Yb6q9
Partial Public Class q2EH
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the user's choice separately from Me.TopMost, because OpenNoteButton_Click clears
    ''' TopMost for a while and the choice must survive that. It starts False, so TopMost is not
    ''' restored until the toggle has turned it on.
    ''' </summary>
    Private alwaysOnTop As Boolean

    ''' <summary>
    ''' Returns True only when WriteCsv succeeds. Any exception while collecting the cell texts
    ''' shows its message in a box and returns False without touching the file.
    ''' </summary>
    Private Function SaveGridToCsv(ByVal dgv As DataGridView, ByVal filePath As String) As Boolean
        ' Assigning to the function name sets the default result, so every Exit Function that
        ' comes before the successful write returns False.
        SaveGridToCsv = False
        Try
            Dim rows()() As String = Nothing
            Dim fields() As String = Nothing
            Dim lines As New List(Of String())

            ' The header texts come first, then one line for each row the user filled; the grid's
            ' empty new row is left out and an empty cell becomes "".
            fields = dgv.Columns.Cast(Of DataGridViewColumn)().Select(Function(column) column.HeaderText).ToArray()
            lines.Add(fields)
            For Each row As DataGridViewRow In dgv.Rows
                If Not row.IsNewRow Then
                    ' Cells are taken in Cells collection order and headers in Columns collection
                    ' order, both by column index rather than on-screen display order. This keeps
                    ' every data line aligned with the header line even after the user drags
                    ' columns around.
                    lines.Add(row.Cells.Cast(Of DataGridViewCell)().Select(Function(cell) Convert.ToString(cell.Value)).ToArray())
                End If
            Next
            ' Element 0 of the jagged array is the header, and each later element is one grid row
            ' with the same field count.
            rows = lines.ToArray()

            ' WriteCsv catches its own exceptions, so a write failure shows one message and
            ' returns False here.
            SaveGridToCsv = WriteCsv(filePath, rows)
            Exit Function

        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Function
        End Try
    End Function
    ''' <summary>
    ''' Writes each inner array as one line, with the fields quoted and separated by commas and each
    ''' line ending in CRLF. For example, the fields {a, b"c} become "a","b""c" followed by CRLF. An
    ''' empty rows array produces an empty file, and an inner array with no fields produces a bare
    ''' line break.
    ''' </summary>
    Private Function WriteCsv(ByVal filePath As String, ByVal rows()() As String) As Boolean
        WriteCsv = False
        Dim sw As StreamWriter = Nothing
        Try
            '書き込むファイルが既に存在している場合は、上書きする
            Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")

            ' The writer is assigned inside the Try so the Finally block can close it after a
            ' failed write. If the constructor itself throws, for example because the path is
            ' invalid, sw stays Nothing and the Close is skipped.
            sw = New StreamWriter(filePath, False, enc)
            'StreamWriterの作成
            'System.Text.Encoding.GetEncoding("数字またはコードページ名")で指定する

            '内容を書き込む
            For Each aryStr As String() In rows
                ' The flag puts a comma before every field except the first, so no line starts or
                ' ends with a separator.
                Dim firstField As Boolean = True
                For Each field As String In aryStr
                    If firstField = False Then
                        sw.Write(",")
                    End If
                    firstField = False
                    ' Wrapping every field in quotes keeps a comma inside a value within the same
                    ' field, and a quote inside a value is doubled so it does not end the field.
                    field = """" & field.Replace("""", """""") & """"
                    sw.Write(field)

                Next
                ' Every line ends in CRLF, including the last, so the file ends with a line break.
                sw.Write(vbCrLf)
            Next

            ' This is reached only after every row has been written. The Finally block still runs
            ' Close after this Exit Function, so buffered text is flushed to disk before the
            ' caller sees True.
            WriteCsv = True
            Exit Function

        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Function
        Finally
            '閉じる
            If sw IsNot Nothing Then
                sw.Close()
            End If

        End Try

    End Function

    ''' <summary>
    ''' Runs once per cell and fills the backgrounds of fixed (column, row) positions. The darker
    ''' grey (50,50,50) fills columns 0–16 of row 0, columns 0–20 of row 1, columns 6 and 8–18 of
    ''' row 5, and columns 6–19 of row 6. The lighter grey (64,64,64) fills column 20 of rows 3–5
    ''' and columns 0–5 of rows 5 and 6. These positions never overlap, so each cell gets at most
    ''' one fill, and all other cells keep the panel's own background.
    ''' </summary>
    Private Sub LayoutPanel_CellPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.TableLayoutCellPaintEventArgs)
        ' Both brushes are created on every paint call and disposed at the end, so no brush is
        ' kept between calls.
        Dim darkerBrush As New SolidBrush(Color.FromArgb(50, 50, 50)) '標準

        'ヘッダー
        If e.Column = 0 And e.Row = 0 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 1 And e.Row = 0 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 2 And e.Row = 0 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 3 And e.Row = 0 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 4 And e.Row = 0 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 5 And e.Row = 0 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 6 And e.Row = 0 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 7 And e.Row = 0 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 8 And e.Row = 0 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 9 And e.Row = 0 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 10 And e.Row = 0 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 11 And e.Row = 0 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 12 And e.Row = 0 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 13 And e.Row = 0 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 14 And e.Row = 0 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 15 And e.Row = 0 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 16 And e.Row = 0 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        ' Row 1 runs four columns further than row 0, through column 20.
        If e.Column = 0 And e.Row = 1 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 1 And e.Row = 1 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 2 And e.Row = 1 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 3 And e.Row = 1 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 4 And e.Row = 1 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 5 And e.Row = 1 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 6 And e.Row = 1 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 7 And e.Row = 1 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 8 And e.Row = 1 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 9 And e.Row = 1 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 10 And e.Row = 1 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 11 And e.Row = 1 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 12 And e.Row = 1 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 13 And e.Row = 1 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 14 And e.Row = 1 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 15 And e.Row = 1 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 16 And e.Row = 1 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 17 And e.Row = 1 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 18 And e.Row = 1 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 19 And e.Row = 1 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 20 And e.Row = 1 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If

        Dim lighterBrush As New SolidBrush(Color.FromArgb(64, 64, 64)) '標準
        '備考
        If e.Column = 20 And e.Row = 3 Then
            e.Graphics.FillRectangle(lighterBrush, e.CellBounds)
        End If
        If e.Column = 20 And e.Row = 4 Then
            e.Graphics.FillRectangle(lighterBrush, e.CellBounds)
        End If
        If e.Column = 20 And e.Row = 5 Then
            e.Graphics.FillRectangle(lighterBrush, e.CellBounds)
        End If


        '下入力切り替え'すっけセル
        If e.Column = 0 And e.Row = 5 Then
            e.Graphics.FillRectangle(lighterBrush, e.CellBounds)
        End If
        If e.Column = 1 And e.Row = 5 Then
            e.Graphics.FillRectangle(lighterBrush, e.CellBounds)
        End If
        If e.Column = 2 And e.Row = 5 Then
            e.Graphics.FillRectangle(lighterBrush, e.CellBounds)
        End If
        If e.Column = 3 And e.Row = 5 Then
            e.Graphics.FillRectangle(lighterBrush, e.CellBounds)
        End If
        If e.Column = 4 And e.Row = 5 Then
            e.Graphics.FillRectangle(lighterBrush, e.CellBounds)
        End If
        If e.Column = 5 And e.Row = 5 Then
            e.Graphics.FillRectangle(lighterBrush, e.CellBounds)
        End If

        If e.Column = 0 And e.Row = 6 Then
            e.Graphics.FillRectangle(lighterBrush, e.CellBounds)
        End If
        If e.Column = 1 And e.Row = 6 Then
            e.Graphics.FillRectangle(lighterBrush, e.CellBounds)
        End If
        If e.Column = 2 And e.Row = 6 Then
            e.Graphics.FillRectangle(lighterBrush, e.CellBounds)
        End If
        If e.Column = 3 And e.Row = 6 Then
            e.Graphics.FillRectangle(lighterBrush, e.CellBounds)
        End If
        If e.Column = 4 And e.Row = 6 Then
            e.Graphics.FillRectangle(lighterBrush, e.CellBounds)
        End If
        If e.Column = 5 And e.Row = 6 Then
            e.Graphics.FillRectangle(lighterBrush, e.CellBounds)
        End If
        '下入力切り替え

        If e.Column = 6 And e.Row = 5 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 8 And e.Row = 5 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 9 And e.Row = 5 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 10 And e.Row = 5 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 11 And e.Row = 5 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 12 And e.Row = 5 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 13 And e.Row = 5 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 14 And e.Row = 5 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 15 And e.Row = 5 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 16 And e.Row = 5 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 17 And e.Row = 5 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 18 And e.Row = 5 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If


        If e.Column = 6 And e.Row = 6 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 7 And e.Row = 6 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 8 And e.Row = 6 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 9 And e.Row = 6 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 10 And e.Row = 6 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 11 And e.Row = 6 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 12 And e.Row = 6 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 13 And e.Row = 6 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 14 And e.Row = 6 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 15 And e.Row = 6 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 16 And e.Row = 6 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 17 And e.Row = 6 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 18 And e.Row = 6 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        If e.Column = 19 And e.Row = 6 Then
            e.Graphics.FillRectangle(darkerBrush, e.CellBounds)
        End If
        ' Disposing here releases the GDI brush handles that were created at the top of this call.
        darkerBrush.Dispose()
        lighterBrush.Dispose()
    End Sub
    ''' <summary>
    ''' Re-applies TopMost when a child window closes, but only if the user had turned it on. If
    ''' alwaysOnTop is False, the current TopMost value is left unchanged.
    ''' </summary>
    Private Sub ChildForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        If alwaysOnTop = True Then Me.TopMost = True '親フォームを最前面に
    End Sub
    ''' <summary>
    ''' Flips the window's always-on-top state and records the result in alwaysOnTop, which the
    ''' child-close handler uses to restore it.
    ''' </summary>
    Private Sub TopMostToggle_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        '現在の状態を反対にする
        Me.TopMost = Not Me.TopMost 'TopMostの設定
        ' alwaysOnTop always ends equal to the new TopMost value.
        If Me.TopMost = True Then alwaysOnTop = True Else alwaysOnTop = False
    End Sub
    ''' <summary>
    ''' Asks for a file name and saves the grid there as CSV.
    ''' </summary>
    Private Sub SaveCsvButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The Using block disposes the dialog whether or not a file was chosen. Cancel writes
        ' nothing, and the Boolean from SaveGridToCsv is ignored because failures have already
        ' been reported in a message box.
        Using dialog As New SaveFileDialog()
            dialog.Filter = "CSV (*.csv)|*.csv"
            ' Passing Me as the owner keeps the dialog above this form even while TopMost is set.
            If dialog.ShowDialog(Me) = DialogResult.OK Then SaveGridToCsv(GridView, dialog.FileName)
        End Using
    End Sub
    ''' <summary>
    ''' Opens a note window in front; ChildForm_FormClosed restores TopMost when it closes.
    ''' </summary>
    Private Sub OpenNoteButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Each click creates a new note window, so several can be open at once. Each one registers
        ' the close handler, so closing any of them re-applies TopMost when alwaysOnTop is set.
        Dim note As New WeldaRo.Sf71W()
        AddHandler note.FormClosed, AddressOf ChildForm_FormClosed
        ' Only TopMost is cleared here and alwaysOnTop is left unchanged, which is what lets
        ' ChildForm_FormClosed restore the user's setting later.
        Me.TopMost = False
        ' Show is non-modal and returns at once, so this form stays usable while the note is open.
        note.Show()
    End Sub
    ''' <summary>
    ''' This handler and the next one have empty bodies, so any event routed to them has no effect.
    ''' </summary>
    Private Sub NoOpHandler1(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    Private Sub NoOpHandler2(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
End Class
End Namespace
