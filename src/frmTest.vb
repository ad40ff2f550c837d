' Two button handlers each open a session with a desktop accounting data source, do one task and
' then close it. Button1 selects a company folder through the SDO engine and connects a workspace.
' It then walks every customer address and shows the contact of each one whose customer reference
' matches a fixed code, disconnecting in a Finally block. Button2 connects to a payroll database
' and reports the SDO's last error if selecting or connecting throws; otherwise it confirms the
' connection and disconnects.
Imports MSXML2

Public Class frmTest

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click

        Dim objEngine As New SageDataObject240.SDOEngine()
        Dim objWorkSpace As SageDataObject240.WorkSpace = objEngine.Workspaces.Add("Example")
        Dim res As String

        ' select company
        res = objEngine.SelectCompany("C:\ProgramData\Sage\Accounts\2018\")

        ' login if company was selected
        If res <> "" Then

            ' Connect only runs when SelectCompany returned a non-empty path, and the workspace
            ' must be connected before the Create calls below use it.
            If objWorkSpace.Connect(res, "sdouser", "<password>", "Example") Then

                Dim objCustomerAddress As SageDataObject240.CustomerAddress
                Dim objCustomerAddresses As SageDataObject240.CustomerAddresses
                Dim objEnumerator As System.Collections.IEnumerator

                ' This instance is overwritten by each enumerated record, so its initial value is
                ' never read.
                objCustomerAddress = objWorkSpace.CreateCustomerAddress
                objCustomerAddresses = objWorkSpace.CreateCustomerAddresses

                objEnumerator = objCustomerAddresses.GetEnumerator

                ' The Finally block makes Disconnect run even if reading a record or showing a
                ' message throws.
                Try
                    Do While objEnumerator.MoveNext()
                        objCustomerAddress = objEnumerator.Current
                        ' Every address row of a matching customer shows its own message, so one
                        ' customer can produce several boxes.
                        If objCustomerAddress.Customer.Reference = "ABS001" Then
                            MessageBox.Show(objCustomerAddress.Contact)
                        End If

                    Loop


                Finally
                    ' disconnect
                    objWorkSpace.Disconnect()
                End Try
            End If

        End If

        objWorkSpace = Nothing
        objEngine = Nothing

    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click

        Dim objConnection As New PAYSDOLib.Connection
        Dim objError As New PAYSDOLib.LastError
        Dim strDatabase As String

        Try

            strDatabase = objConnection.SelectCompany("c:\Program Files\Sage Payroll")
            objConnection.ConnectToDatabase(strDatabase, "MANAGER", "")

        Catch
            ' The handler exits from here, so a failed select or connect never reaches Disconnect
            ' below.
            MsgBox("Payroll SDO generated the following error: " & objError.Value & " " & objError.Text)

            objError = Nothing
            objConnection = Nothing
            Exit Sub
        End Try

        MsgBox("Connected")

        objConnection.Disconnect()
        objError = Nothing
        objConnection = Nothing

    End Sub
End Class
