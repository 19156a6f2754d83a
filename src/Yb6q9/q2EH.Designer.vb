Namespace Yb6q9
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class q2EH
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.TopMostToggle = New System.Windows.Forms.Button()
        Me.SaveCsvButton = New System.Windows.Forms.Button()
        Me.OpenNoteButton = New System.Windows.Forms.Button()
        Me.GridView = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.GridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LayoutPanel
        '
        Me.LayoutPanel.ColumnCount = 21
        For column As Integer = 0 To Me.LayoutPanel.ColumnCount - 1
            Me.LayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0! / Me.LayoutPanel.ColumnCount))
        Next
        Me.LayoutPanel.RowCount = 7
        For row As Integer = 0 To Me.LayoutPanel.RowCount - 1
            Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Next
        Me.LayoutPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.LayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.LayoutPanel.Name = "LayoutPanel"
        Me.LayoutPanel.Size = New System.Drawing.Size(840, 140)
        Me.LayoutPanel.TabIndex = 0
        AddHandler Me.LayoutPanel.CellPaint, AddressOf Me.LayoutPanel_CellPaint
        '
        'TopMostToggle
        '
        Me.TopMostToggle.Location = New System.Drawing.Point(8, 146)
        Me.TopMostToggle.Name = "TopMostToggle"
        Me.TopMostToggle.Size = New System.Drawing.Size(112, 26)
        Me.TopMostToggle.TabIndex = 1
        Me.TopMostToggle.Text = "Always on top"
        AddHandler Me.TopMostToggle.Click, AddressOf Me.TopMostToggle_Click
        '
        'SaveCsvButton
        '
        Me.SaveCsvButton.Location = New System.Drawing.Point(128, 146)
        Me.SaveCsvButton.Name = "SaveCsvButton"
        Me.SaveCsvButton.Size = New System.Drawing.Size(112, 26)
        Me.SaveCsvButton.TabIndex = 2
        Me.SaveCsvButton.Text = "Save CSV"
        AddHandler Me.SaveCsvButton.Click, AddressOf Me.SaveCsvButton_Click
        '
        'OpenNoteButton
        '
        Me.OpenNoteButton.Location = New System.Drawing.Point(248, 146)
        Me.OpenNoteButton.Name = "OpenNoteButton"
        Me.OpenNoteButton.Size = New System.Drawing.Size(112, 26)
        Me.OpenNoteButton.TabIndex = 3
        Me.OpenNoteButton.Text = "Note"
        AddHandler Me.OpenNoteButton.Click, AddressOf Me.OpenNoteButton_Click
        '
        'GridView
        '
        Me.GridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3})
        Me.GridView.Location = New System.Drawing.Point(8, 178)
        Me.GridView.Name = "GridView"
        Me.GridView.Size = New System.Drawing.Size(824, 294)
        Me.GridView.TabIndex = 4
        '
        'Column1
        '
        Me.Column1.HeaderText = "Column1"
        Me.Column1.Name = "Column1"
        '
        'Column2
        '
        Me.Column2.HeaderText = "Column2"
        Me.Column2.Name = "Column2"
        '
        'Column3
        '
        Me.Column3.HeaderText = "Column3"
        Me.Column3.Name = "Column3"
        '
        'q2EH
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(840, 480)
        Me.Controls.Add(Me.GridView)
        Me.Controls.Add(Me.OpenNoteButton)
        Me.Controls.Add(Me.SaveCsvButton)
        Me.Controls.Add(Me.TopMostToggle)
        Me.Controls.Add(Me.LayoutPanel)
        Me.Name = "q2EH"
        Me.Text = "q2EH"
        CType(Me.GridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TopMostToggle As System.Windows.Forms.Button
    Friend WithEvents SaveCsvButton As System.Windows.Forms.Button
    Friend WithEvents OpenNoteButton As System.Windows.Forms.Button
    Friend WithEvents GridView As System.Windows.Forms.DataGridView
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
