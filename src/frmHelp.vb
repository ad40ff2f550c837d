''' <summary>
''' Shows a help text under the given title.
''' </summary>
Public Class frmHelp

    Public Sub New(strTitle As String, strText As String)
        InitializeComponent()
        Me.Text = strTitle
        txtHelp.Text = strText
    End Sub

End Class
