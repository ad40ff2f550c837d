' Tests connections from the settings form. One handler tries to open a Sage 50 company through
' the SDO engine with the entered credentials. The other saves the SQL Server fields and then
' opens a SqlConnection with them. Both report the outcome in a message box and catch any
' exception themselves. The Sage test shows a wait label while it works, and its Finally block
' hides the label on every exit path.
Imports System.Data.SqlClient

Partial Public Class frmSettings
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Private Sub btnSage50PayrollTestConnection_Click(sender As Object, e As EventArgs) Handles btnSage50PayrollTestConnection.Click

        Dim strSage50PayrollUsername As String = txtSage50PayrollUsername.Text.Trim
        Dim strSage50PayrollPass As String = txtSage50PayrollPass.Text.Trim
        Dim strSage50PayrollCompanyFilePath As String = lblSage50PayrollCompanyFilePath.Text.Trim

        Try

            ' DoEvents lets the label repaint before the blocking SDO calls; the Finally block
            ' still hides it when the empty-path branch exits early.
            lblPleaseWait.Visible = True
            Application.DoEvents()

            Dim objSdoEngine As New SageDataObject240.SDOEngine

            Dim workspace As SageDataObject240.WorkSpace = objSdoEngine.Workspaces.Add("Valtatia")

            ' The engine and workspace are already created here, so an empty company path is
            ' rejected only after they exist.
            Select Case strSage50PayrollCompanyFilePath
                Case ""
                    MessageBox.Show("Please select a valid company", "Informtion")
                    Exit Sub
                Case Else

                    Dim IsConnected As Boolean = workspace.Connect(strSage50PayrollCompanyFilePath, strSage50PayrollUsername, strSage50PayrollPass, "Valtatia")

                    ' Disconnect runs only after a successful connect, so a passing test leaves no
                    ' session open.
                    If IsConnected = True Then

                        workspace.Disconnect()
                        MessageBox.Show("Tested Successfully!", "Informtion")

                    Else

                        MessageBox.Show("Tested Failed!", "Informtion")

                    End If

            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error")
        Finally
            lblPleaseWait.Visible = False
            Application.DoEvents()
        End Try


    End Sub

    Private Sub btnBrivoRixTestDBConnection_Click(sender As Object, e As EventArgs) Handles btnBrivoRixTestDBConnection.Click
        Try
            Dim strServerConnectionTimeout As String = txtBrivoRixConnectionTimeout.Text.Trim

            ' Only emptiness is checked; a non-numeric value makes CInt below throw, which lands
            ' in the Catch and shows the generic failure message.
            If strServerConnectionTimeout.Length = 0 Then
                MessageBox.Show("Please enter Connection Timeout!")
                txtBrivoRixConnectionTimeout.Focus()
                Exit Sub
            End If

            Dim strServerName As String = txtBrivoRixServerName.Text.Trim
            Dim strDatabase As String = txtBrivoRixDatabase.Text.Trim
            Dim strUsername As String = txtBrivoRixUserName.Text.Trim
            Dim strPassword As String = txtBrivoRixPassword.Text.Trim

            ' Settings are saved and the global connection string is replaced before the
            ' connection is tried, so a failing test still keeps the entered values.
            SaveBrivoRixSettings()
            g_AppSettings.SaveSettings()

            g_strConnectionStringBrivoRix = clsMethods.BuildConnectionString(rdbBrivoRixUseWindowsAuth.Checked, strServerName, strDatabase, CInt(strServerConnectionTimeout), strUsername, strPassword)

            ' Using closes and disposes the connection even if Open throws.
            Using objdbConnectionBrivoRix As New SqlConnection(g_strConnectionStringBrivoRix)

                objdbConnectionBrivoRix.Open()

                MessageBox.Show("Database Connection Successful!", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)

                objdbConnectionBrivoRix.Close()

            End Using

        Catch ex As Exception

            MessageBox.Show("Database Connection Failure!", "Information", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    Private Sub rdbBrivoRixUseWindowsAuth_CheckedChanged(sender As Object, e As EventArgs) Handles rdbBrivoRixUseWindowsAuth.CheckedChanged

        SetStrMISControlStatus()

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Disposing is false when called from a finalizer, so designer components are released
            ' only on explicit disposal.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
