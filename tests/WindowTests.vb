Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

Public Class WindowTests
    ''' <summary>
    ''' The expected bytes are built with the same Shift_JIS encoding that the save code writes.
    ''' </summary>
    Private Shared ReadOnly ShiftJis As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")

    Private Shared Function Find(Of T As Control)(window As Form, name As String) As T
        ' The search covers nested controls, and Single throws if the name is missing or appears
        ' more than once.
        Return DirectCast(window.Controls.Find(name, True).Single(), T)
    End Function

    <Fact>
    Public Sub SaveGridToCsvWritesHeadersAndFilledRows()
        Using window As New Yb6q9.q2EH()
            window.Show()
            Dim grid = Find(Of DataGridView)(window, "GridView")
            grid.Rows.Add("x", Nothing, "駅")
            grid.Rows.Add("5"" rail")
            Dim path = IO.Path.GetTempFileName()
            ' SaveGridToCsv is non-public, so it is reached by reflection.
            Dim save = GetType(Yb6q9.q2EH).GetMethod("SaveGridToCsv", BindingFlags.NonPublic Or BindingFlags.Instance)
            Assert.True(CBool(save.Invoke(window, New Object() {grid, path})))
            ' The header comes from the column names, every cell is quoted, an embedded quote is
            ' doubled, Nothing and missing cells become empty quotes so the short row is padded,
            ' and every line ends in CRLF, including the last.
            Dim expected = """Column1"",""Column2"",""Column3""" & vbCrLf & """x"","""",""駅""" & vbCrLf & """5"""" rail"","""",""""" & vbCrLf
            Assert.Equal(ShiftJis.GetBytes(expected), IO.File.ReadAllBytes(path))
        End Using
    End Sub

    <Fact>
    Public Sub LayoutPanelPaintsHeaderCells()
        Using window As New Yb6q9.q2EH()
            window.Show()
            Dim panel = Find(Of TableLayoutPanel)(window, "LayoutPanel")
            Dim widths = panel.GetColumnWidths()
            Dim heights = panel.GetRowHeights()
            Using image As New Bitmap(panel.Width, panel.Height)
                panel.DrawToBitmap(image, New Rectangle(Point.Empty, panel.Size))
                ' The sampled pixel is at the centre of a cell: the widths of the columns to its
                ' left plus half its own width, and the same for rows.
                Dim pixel = Function(column As Integer, row As Integer) image.GetPixel(widths.Take(column).Sum() + widths(column) \ 2, heights.Take(row).Sum() + heights(row) \ 2).ToArgb()
                ' The header cell at column 3 must be painted in one dark grey, the cell at column
                ' 20, row 3, in another, and column 17 of the header row must not get the header
                ' colour.
                Assert.Equal(Color.FromArgb(50, 50, 50).ToArgb(), pixel(3, 0))
                Assert.Equal(Color.FromArgb(64, 64, 64).ToArgb(), pixel(20, 3))
                Assert.NotEqual(Color.FromArgb(50, 50, 50).ToArgb(), pixel(17, 0))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub TopMostToggleFlipsEachClick()
        Using window As New Yb6q9.q2EH()
            window.Show()
            Dim toggle = Find(Of Button)(window, "TopMostToggle")
            ' Each click flips TopMost.
            toggle.PerformClick()
            Assert.True(window.TopMost)
            toggle.PerformClick()
            Assert.False(window.TopMost)
        End Using
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub ClosingNoteRestoresTopMostOnlyWhenTurnedOn(turnedOn As Boolean)
        Using window As New Yb6q9.q2EH()
            window.Show()
            If turnedOn Then Find(Of Button)(window, "TopMostToggle").PerformClick()
            ' Opening the note clears TopMost on the window.
            Find(Of Button)(window, "OpenNoteButton").PerformClick()
            Assert.False(window.TopMost)
            ' The note window is found by name among the open forms.
            Dim note = Application.OpenForms.Cast(Of Form)().Single(Function(form) form.Name = "Sf71W")
            Assert.True(note.Visible)
            note.Close()
            ' Closing the note turns TopMost back on only if it was on before.
            Assert.Equal(turnedOn, window.TopMost)
        End Using
    End Sub

    <Fact>
    Public Sub NoteSaveWritesFile()
        ' The note form is created by reflection, by its type name, from the same assembly as the
        ' window.
        Using note = DirectCast(Activator.CreateInstance(GetType(Yb6q9.q2EH).Assembly.GetType("WeldaRo.Sf71W")), Form)
            note.Show()
            Dim path = IO.Path.GetTempFileName()
            Find(Of TextBox)(note, "FilePathBox").Text = path
            Find(Of RichTextBox)(note, "NoteTextBox").Text = "運行メモ"
            Find(Of Button)(note, "btnsave").PerformClick()
            ' The file holds exactly the Shift_JIS bytes of the text, with no byte-order mark, and
            ' the window stays open after saving.
            Assert.Equal(ShiftJis.GetBytes("運行メモ"), IO.File.ReadAllBytes(path))
            Assert.True(note.Visible)
        End Using
    End Sub
End Class
