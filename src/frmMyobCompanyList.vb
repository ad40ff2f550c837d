Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Services

''' <summary>
''' Modal picker that lists the company files the MYOB API offers and hands the chosen one back.
''' </summary>
Public Class frmMyobCompanyList

    ''' <summary>
    ''' Only set by a row double-click: the chosen company file's URI and name.
    ''' </summary>
    Public Property MyCompanyFile As String
    Public Property MyCompanyName As String

    Private Sub frmMyobCompanyList_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            clsMyobHelper.ConnectToMyob(False)
            Dim oCompanyFiles As CompanyFile() = g_companyFileService.GetRange()
            dgvCompanyFile.DataSource = oCompanyFiles
        Catch exp As Exception
            MessageBox.Show(exp.Message, "Error")
        End Try
    End Sub

    Private Sub dgvCompanyFile_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvCompanyFile.CellDoubleClick
        If e.RowIndex < 0 Then
            Exit Sub
        End If
        Dim oCompanyFile As CompanyFile = CType(dgvCompanyFile.DataSource, CompanyFile())(e.RowIndex)

        MyCompanyFile = oCompanyFile.Uri.ToString
        MyCompanyName = oCompanyFile.Name
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
