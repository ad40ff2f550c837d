''' <summary>
''' Shows a help text under the given title.
''' </summary>
Public Class frmHelp
    Inherits System.Windows.Forms.Form

    Private WithEvents txtHelp As New System.Windows.Forms.TextBox
    Private WithEvents btnOK As New System.Windows.Forms.Button

    Public Sub New(strTitle As String, strText As String)
        Me.Text = strTitle
        Me.ClientSize = New System.Drawing.Size(560, 360)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        txtHelp.Multiline = True
        txtHelp.ReadOnly = True
        txtHelp.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        txtHelp.Text = strText
        txtHelp.SetBounds(10, 10, 540, 300)
        btnOK.Text = "OK"
        btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        btnOK.SetBounds(470, 320, 80, 28)
        Me.Controls.Add(txtHelp)
        Me.Controls.Add(btnOK)
        Me.AcceptButton = btnOK
    End Sub

End Class
