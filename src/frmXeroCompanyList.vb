Imports Xero.NetStandard.OAuth2.Model.Accounting

''' <summary>
''' Modal picker that lists the Xero organisations signed in to and hands the chosen one back.
''' </summary>
Public Class frmXeroCompanyList

    Private m_lstOrganisations As List(Of Organisation)

    ''' <summary>
    ''' Only set by a row double-click: the chosen organisation's ID (the tenant ID) and name.
    ''' </summary>
    Public Property MyTenantID As String
    Public Property MyCompanyName As String

    Public Sub New(lstOrganisations As List(Of Organisation))
        InitializeComponent()
        m_lstOrganisations = lstOrganisations
        dgvOrganisation.DataSource = lstOrganisations.Select(Function(o) New With {o.Name, o.OrganisationID}).ToList()
    End Sub

    Private Sub dgvOrganisation_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvOrganisation.CellDoubleClick
        If e.RowIndex < 0 Then
            Exit Sub
        End If
        Dim oOrganisation As Organisation = m_lstOrganisations(e.RowIndex)

        MyTenantID = oOrganisation.OrganisationID.ToString
        MyCompanyName = oOrganisation.Name
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
