' Builds one posted manual journal from the first table of a DataSet and sends it through a
' connected clsXeroAPI2 wrapper. Narration, date and line amount type come from the first row,
' while every row, that row included, becomes a journal line. Tracking options and tax rates are
' fetched once per distinct name and kept in local lists, so later rows reuse them without another
' call. An unknown tracking option is created, but an unknown or missing tax code aborts the whole
' journal before anything is sent. On success the function returns an empty string.
Imports System.ServiceProcess
Imports System.Configuration.ConfigurationManager
Imports Xero.NetStandard.OAuth2.Model.Accounting
Imports Xero.NetStandard.OAuth2.Client
Imports Xero.NetStandard.OAuth2.token
Imports Xero.NetStandard.OAuth2.Model.Contacts

Module mdlStartup

    Private Async Function SaveXeroManualJournal2(ds As DataSet) As Threading.Tasks.Task(Of String)
        Dim msg As String = ""
        Dim ManualJournal As New Xero.NetStandard.OAuth2.Model.Accounting.ManualJournal

        ' A null dataset returns the empty message without connecting.
        If ds Is Nothing Then Return msg

        Try
            Dim xero As New clsXeroAPI2
            Await xero.ConnectToXero(False)

            Dim Items As New List(Of Xero.NetStandard.OAuth2.Model.Accounting.Item)
            Dim TrackingOptions As New List(Of Xero.NetStandard.OAuth2.Model.Accounting.TrackingOption)
            Dim TaxRates As New List(Of Xero.NetStandard.OAuth2.Model.Accounting.TaxRate)

            ' The "Contract" category is required up front, and every tracked line is filed under
            ' this single category.
            Dim objTrackingCategory = Await xero.GetTrackingCategoryByName("Contract", 3)
            If objTrackingCategory Is Nothing Then
                Throw New Exception("Tracking Category 'Contract' does not exist in Xero. Please create it.")
            End If

            Dim JournalDT As DataTable = ds.Tables(0)
            ' An empty table skips everything, so nothing is posted and an empty string is
            ' returned.
            If JournalDT.Rows.Count > 0 Then

                Dim JournalDR As DataRow = JournalDT.Rows(0)
                ManualJournal.Narration = JournalDR("Narration").ToString.Trim
                ManualJournal.Date = Date.Parse(JournalDR("Date"))

                ' Appending "" turns a DBNull cell into an empty string, which falls through to
                ' NoTax. "Incl" is tested first, so a value containing both words is treated as
                ' Inclusive.
                Dim strLineAmountTypes As String = JournalDR("LineAmountTypes") & ""
                If strLineAmountTypes.Contains("Incl") Then
                    ManualJournal.LineAmountTypes = LineAmountTypes.Inclusive

                ElseIf strLineAmountTypes.Contains("Excl") Then
                    ManualJournal.LineAmountTypes = LineAmountTypes.Exclusive

                Else
                    ManualJournal.LineAmountTypes = LineAmountTypes.NoTax
                End If

                ' journal lines
                Dim listNewLine As New List(Of Xero.NetStandard.OAuth2.Model.Accounting.ManualJournalLine)
                ' The loop starts again at row 0, so the header row also contributes a line.
                For Each row As DataRow In JournalDT.Rows

                    Dim JournalLine As New Xero.NetStandard.OAuth2.Model.Accounting.ManualJournalLine
                    JournalLine.Description = row("Description") & ""

                    Dim accountCode As Object = row("AccountCode")
                    JournalLine.AccountCode = accountCode

                    ' tracking
                    If JournalDT.Columns.Contains("Tracking") Then
                        Dim strTrackingName As String = row("Tracking") & ""
                        If strTrackingName.Trim.Length > 0 Then
                            ' The cache is matched by exact name, so a second row tagged with the
                            ' same option, such as "Job12", is found here without calling the API.
                            Dim trackingOption = TrackingOptions.Where(Function(d) d.Name = strTrackingName).FirstOrDefault()
                            If trackingOption Is Nothing Then
                                ' find tracking option by name
                                trackingOption = xero.GetTrackingOptionByCategory(objTrackingCategory, strTrackingName, 3)

                                If trackingOption Is Nothing Then
                                    ' import tracking option
                                    trackingOption = Await xero.ImportTrackingOption(objTrackingCategory, strTrackingName, 3)
                                End If

                                ' The option is cached whether it was found or newly imported.
                                TrackingOptions.Add(trackingOption)
                            End If

                            Dim tracking = New Xero.NetStandard.OAuth2.Model.Accounting.TrackingCategory
                            tracking.Name = objTrackingCategory.Name
                            tracking.Option = trackingOption.Name

                            Dim listTracking As New List(Of Xero.NetStandard.OAuth2.Model.Accounting.TrackingCategory)
                            listTracking.Add(tracking)

                            JournalLine.Tracking = listTracking
                        End If
                    End If

                    ' Unlike tracking, a tax type is mandatory: a missing column or a blank cell
                    ' on any row throws and stops the import.
                    If JournalDT.Columns.Contains("TaxType") Then
                        Dim objTaxType = New MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.TaxCodeLink()
                        Dim taxName As String = row("TaxType") & ""
                        taxName = taxName.Trim
                        If taxName.Length > 0 Then
                            ' find existing tax rate in our list
                            Dim taxRate = TaxRates.Where(Function(d) d.TaxType = taxName).FirstOrDefault

                            If taxRate Is Nothing Then
                                ' find in Xero
                                taxRate = Await xero.GetTaxRateByName(taxName, 3)

                                If taxRate Is Nothing Then
                                    ' no TaxType found, stop it.
                                    Throw New Exception("Tax Code '" & taxName & "' does not exist in Xero.")
                                Else
                                    TaxRates.Add(taxRate)
                                End If
                            End If

                            JournalLine.TaxType = taxRate.TaxType
                        Else
                            Throw New Exception("Tax Code was not selected for Item Lines in Brivorix. Please specify it.")
                        End If
                    Else
                        Throw New Exception("Tax Code was not selected for Item Lines in Brivorix. Please specify it.")
                    End If


                    ' The amount text is parsed with the current culture, so a non-numeric cell
                    ' throws and no journal is sent.
                    JournalLine.LineAmount = Decimal.Parse(row("LineAmount"))

                    listNewLine.Add(JournalLine)
                Next

                ManualJournal.JournalLines = listNewLine
                ' The journal is posted straight away rather than saved as a draft.
                ManualJournal.Status = ManualJournal.StatusEnum.POSTED

                Dim journalList = New List(Of Xero.NetStandard.OAuth2.Model.Accounting.ManualJournal)
                journalList.Add(ManualJournal)

                Dim journalBatch As Xero.NetStandard.OAuth2.Model.Accounting.ManualJournals = New Xero.NetStandard.OAuth2.Model.Accounting.ManualJournals()
                ' The single journal is wrapped in a batch object because the import call takes a
                ' ManualJournals collection.
                journalBatch._ManualJournals = journalList
                Await xero.ImportManualJournals(journalBatch, 3)

                JournalDR = Nothing
            End If

        Catch apiE As ApiException
            ' Only the API error's message text is kept in the rethrown exception.
            Throw New Exception(apiE.Message)

        Catch ex As Exception
            Throw ex

        End Try

        Return msg
    End Function


End Module
