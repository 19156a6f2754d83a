Namespace WeldaRo
Partial Class Sf71W
    ''' <summary>
    ''' Writes the text to the file named in FilePathBox in Shift_JIS, replacing it. A failure shows
    ''' its message and leaves the window open.
    ''' </summary>
    Private Sub btnsave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnsave.Click
        Try
            System.IO.File.WriteAllText(FilePathBox.Text, NoteTextBox.Text, System.Text.Encoding.GetEncoding("Shift_JIS"))
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
End Class
End Namespace
