Namespace WeldaRo
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Sf71W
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

    Friend WithEvents texflawo As System.Windows.Forms.TextBox
    Friend WithEvents Cittextlarb As System.Windows.Forms.RichTextBox
    Friend WithEvents btnsave As System.Windows.Forms.Button
End Class
End Namespace
