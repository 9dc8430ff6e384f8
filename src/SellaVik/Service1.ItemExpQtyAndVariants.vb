' Pulls two record sets from a paged web API and mirrors them into SQL Server tables, one public
' method per set, each a member of the Service1 partial class. Each method takes a named lock and
' opens a connection. It then picks a full replace or a date-limited update from its arguments and
' gathers every JSON page into a list. Only after that does it begin a transaction that clears and
' refills, or updates, the table. Shared state is the class's AuthToken, refreshed by
' CheckAuthToken before any request, and PageSize, which drives the paging. After the commit each
' method raises the class's update event with the still-open connection.
Imports System.Data.SqlClient
Imports System.Net.Http.Headers
Imports Newtonsoft.Json
Imports App.Strings
Imports SellaVik.Utils

Namespace SellaVik
Partial Public Class Service1

    ''' <summary>
    ''' Fetches purchase invoice records and writes one row per invoice line into a local table. A
    ''' null lastSyncd or a non-empty filter forces a full replace. Otherwise only records changed
    ''' since lastSyncd are requested, and rows are added to what the table already holds.
    ''' </summary>
    Public Sub RefreshItemExpQty(lastSyncd As Date?, filter As String)
        ' Callers of this method are serialized on the lock object LockManager hands back for this
        ' key, so two refreshes of the same table cannot interleave their deletes and inserts.
        ' RefreshItemVariants asks for the lock under a different key.
        SyncLock LockManager.GetLock(StringTable.DecodeStringAt41950Len34())
            Dim itemExpQtyReplace As Boolean = False
            Dim itemExpQtyFilter As String = ""
            Try
                Dim itemExpQtyTSQL As String
                ' BeginTransaction requires an open connection, so this relies on
                ' ConnectDB returning an open one, or Nothing.
                Dim itemExpQtyConn As SqlConnection = Utils.ConnectDB()

                ' A missing connection ends the run before any web request is made, so nothing is
                ' fetched that could not be stored.
                If itemExpQtyConn Is Nothing Then
                    Utils.LogError(StringTable.DecodeStringAt46684Len66(), EventLogEntryType.Error, False, "", "", 1, "", "", "")
                    Exit Sub
                End If

                If lastSyncd Is Nothing OrElse IsDBNull(lastSyncd) OrElse filter <> "" Then
                    itemExpQtyReplace = True
                    If Utils.verbose Then
                        Utils.LogError(StringTable.DecodeStringAt5520Len90(), EventLogEntryType.Information, False, "", "", 1, "", "", "")
                    End If
                Else
                    ' The date condition is used only in incremental mode. Utils.FormatDate turns
                    ' lastSyncd into the text appended after the fixed prefix.
                    itemExpQtyFilter = StringTable.DecodeStringAt42552Len66() & Utils.FormatDate(lastSyncd, True, False, True)
                End If

                If filter <> "" Then
                    ' The caller's filter is joined with one of two fixed prefixes. One is used
                    ' when a date condition already exists, the other when the filter stands
                    ' alone. In replace mode itemExpQtyFilter is still "" here, so the standalone
                    ' prefix is always the one used when filter is set.
                    itemExpQtyFilter = itemExpQtyFilter & IIf(itemExpQtyFilter <> "", StringTable.DecodeStringAt5230Len10() & filter, StringTable.DecodeStringAt2192Len18() & filter)
                End If

                Try
                    ' The combined filter is part of the first query string. SetQueryString in the
                    ' loop sets the query again on each page.
                    Dim itemExpQtyApiConfig As ApiRecords.ApiConnectionSettings = Utils.CreateApiConfig(StringTable.DecodeStringAt34206Len140() & itemExpQtyFilter)
                    Using itemExpQtyHttpClient As New Net.Http.HttpClient()

                        ' The three-minute timeout covers each GetAsync call. A timeout surfaces
                        ' as an exception in the Catch below and ends the run.
                        itemExpQtyHttpClient.Timeout = TimeSpan.FromMinutes(3)
                        Dim itemExpQtyResponseMessage As Net.Http.HttpResponseMessage = Nothing

                        ' CheckAuthToken may replace the shared AuthToken. If it leaves it
                        ' Nothing, the method exits quietly here, and the Finally at the end of
                        ' this Try still closes the connection.
                        CheckAuthToken(itemExpQtyApiConfig)

                        If AuthToken Is Nothing Then Exit Sub
                        itemExpQtyHttpClient.DefaultRequestHeaders.Authorization = New AuthenticationHeaderValue(StringTable.DecodeStringAt22456Len12(), AuthToken.AccessToken)
                        itemExpQtyHttpClient.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue(StringTable.DecodeStringAt35654Len32()))
                        Dim apiURI As Uri
                        Dim itemExpQtys As New List(Of ApiRecords.PurchaseInvoice)
                        Dim itemExpQtyResponseMsg As String
                        Dim itemExpQtyItems As New List(Of ApiRecords.PurchaseInvoice)
                        ' Paging loop. Each request carries PageSize and the number of records
                        ' already gathered, so every page depends on the list's current count. The
                        ' loop repeats while the total is a positive multiple of PageSize. Example
                        ' with PageSize 100: pages of 100, 100 and 37 give 237, which is not a
                        ' multiple, so it stops. Exactly 200 records cost a third request that
                        ' returns an empty page and leaves through Exit Do.
                        Do
                            Utils.SetQueryString(itemExpQtyApiConfig, StringTable.DecodeStringAt34206Len152() & PageSize & StringTable.DecodeStringAt31140Len14() & itemExpQtys.Count & itemExpQtyFilter)
                            apiURI = New Uri(itemExpQtyApiConfig.getURI(""))

                            Try
                                ' .Result blocks this thread until the response arrives. Failures
                                ' arrive wrapped, which is why the Catch looks at InnerException
                                ' and GetBaseException.
                                itemExpQtyResponseMessage = itemExpQtyHttpClient.GetAsync(apiURI).Result
                            Catch ex_ItemExpQty As Exception
                                If ex_ItemExpQty.Message.IndexOf(StringTable.DecodeStringAt30570Len54()) > -1 AndAlso
                                            ex_ItemExpQty.InnerException IsNot Nothing AndAlso
                                            ex_ItemExpQty.InnerException.Message.IndexOf(StringTable.DecodeStringAt28886Len38()) > -1 Then
                                    Utils.LogError(StringTable.DecodeStringAt30646Len120(), EventLogEntryType.Error, False, "", "", 1, "", "", "")
                                Else
                                    Utils.LogError(StringTable.DecodeStringAt27098Len24() & ex_ItemExpQty.GetBaseException().Message, EventLogEntryType.Error, False, "", "", 1, "", "", "")
                                End If
                                ' Every request exception ends the run before the database is
                                ' touched. One particular message pair has a log entry of its own;
                                ' any other failure is logged with its reason. The outer Finally
                                ' still closes the connection.
                                Exit Sub
                            End Try
                            ' A non-success status is logged with its reason phrase and ends the
                            ' run. Records gathered from earlier pages are dropped without
                            ' touching the table.
                            If itemExpQtyResponseMessage.IsSuccessStatusCode Then
                                itemExpQtyResponseMsg = itemExpQtyResponseMessage.Content.ReadAsStringAsync().Result

                                Try
                                    ' A page whose body is empty or fails to deserialize is logged
                                    ' and ends the run, as a failed status does.
                                    If itemExpQtyResponseMsg <> "" Then
                                        ' Utils.LoadJsonArray picks the array out of the response
                                        ' body. Its text is then deserialized into PurchaseInvoice
                                        ' objects.
                                        itemExpQtyItems = JsonConvert.DeserializeObject(Of List(Of ApiRecords.PurchaseInvoice))(Utils.LoadJsonArray(itemExpQtyResponseMsg).ToString())
                                        ' An empty page ends paging without an error, so a first
                                        ' empty page leads to a transaction with zero records. In
                                        ' replace mode that still clears the table.
                                        If itemExpQtyItems.Count > 0 Then
                                            itemExpQtys.AddRange(itemExpQtyItems)
                                        Else
                                            Exit Do
                                        End If

                                    Else
                                        Utils.LogError(StringTable.DecodeStringAt27098Len24() & itemExpQtyResponseMessage.ReasonPhrase, EventLogEntryType.Error, False, "", "", 1, "", "", "")
                                        Exit Sub
                                    End If
                                Catch ex_ItemExpQty As Exception
                                    Utils.LogError(StringTable.DecodeStringAt27098Len24() & ex_ItemExpQty.Message, EventLogEntryType.Error, False, "", "", 1, "", "", "")
                                    Exit Sub
                                End Try
                            Else
                                Utils.LogError(StringTable.DecodeStringAt27098Len24() & itemExpQtyResponseMessage.ReasonPhrase, EventLogEntryType.Error, False, "", "", 1, "", "", "")
                                Exit Sub
                            End If
                        Loop While itemExpQtys.Count > 0 AndAlso itemExpQtys.Count Mod PageSize = 0

                        ' Logged only in verbose mode. The count is of invoices, not of the lines
                        ' written below.
                        If Utils.verbose Then
                            Utils.LogError(itemExpQtys.Count & StringTable.DecodeStringAt24776Len84(), EventLogEntryType.Information, False, "", "", 1, "", "", "")
                        End If

                        Dim itemExpQtyTrans As SqlTransaction

                        ' The transaction starts only after every page has arrived, so a failed
                        ' fetch never leaves the table half-written.
                        itemExpQtyTrans = itemExpQtyConn.BeginTransaction
                        Try

                            ' In replace mode the first delete must succeed, or the exception
                            ' skips Commit and reaches the outer Catch. The second delete runs in
                            ' its own Try, and any failure there is ignored while the transaction
                            ' carries on.
                            If itemExpQtyReplace Then
                                Using itemExpQtyCmdDel As New System.Data.SqlClient.SqlCommand(StringTable.DecodeStringAt22180Len50(), itemExpQtyConn)
                                    itemExpQtyCmdDel.Transaction = itemExpQtyTrans
                                    itemExpQtyCmdDel.ExecuteNonQuery()
                                End Using

                                Try
                                    Using itemExpQtyDefaultCmdDel As New System.Data.SqlClient.SqlCommand(StringTable.DecodeStringAt21382Len180(), itemExpQtyConn)
                                        itemExpQtyDefaultCmdDel.Transaction = itemExpQtyTrans
                                        itemExpQtyDefaultCmdDel.ExecuteNonQuery()
                                    End Using
                                Catch ex_Item As Exception
                                End Try
                            End If

                            ' One command object is reused for every row. Its parameters are
                            ' declared once here and only their values change inside the loops.
                            If itemExpQtys.Count > 0 Then
                                itemExpQtyTSQL = StringTable.DecodeStringAt12494Len294()

                                Using itemExpQtyCmdIns As New System.Data.SqlClient.SqlCommand(itemExpQtyTSQL, itemExpQtyConn)
                                    itemExpQtyCmdIns.Parameters.Add(StringTable.DecodeStringAt386Len10(), SqlDbType.NVarChar)
                                    itemExpQtyCmdIns.Parameters.Add(StringTable.DecodeStringAt638Len6(), SqlDbType.NVarChar)
                                    itemExpQtyCmdIns.Parameters.Add(StringTable.DecodeStringAt2992Len8(), SqlDbType.NVarChar)
                                    itemExpQtyCmdIns.Parameters.Add(StringTable.DecodeStringAt660Len10(), SqlDbType.Int)
                                    itemExpQtyCmdIns.Parameters.Add(StringTable.DecodeStringAt6026Len8(), SqlDbType.NVarChar)
                                    itemExpQtyCmdIns.Parameters.Add(StringTable.DecodeStringAt2040Len14(), SqlDbType.Int)
                                    itemExpQtyCmdIns.Parameters.Add(StringTable.DecodeStringAt1146Len22(), SqlDbType.DateTime)

                                    itemExpQtyCmdIns.Transaction = itemExpQtyTrans

                                    For TransCount = 0 To itemExpQtys.Count - 1
                                        ' Invoices with no line list are skipped entirely. The
                                        ' invoice number is set once per invoice, and each line
                                        ' then overwrites the other six values before its insert.
                                        If itemExpQtys(TransCount).purchaseInvoiceLinesvel IsNot Nothing Then
                                            itemExpQtyCmdIns.Parameters(StringTable.DecodeStringAt2992Len8()).Value = itemExpQtys(TransCount).number
                                            For LineCount = 0 To itemExpQtys(TransCount).purchaseInvoiceLinesvel.Count - 1
                                                itemExpQtyCmdIns.Parameters(StringTable.DecodeStringAt638Len6()).Value = itemExpQtys(TransCount).purchaseInvoiceLinesvel(LineCount).unitOfMeasureCode
                                                itemExpQtyCmdIns.Parameters(StringTable.DecodeStringAt386Len10()).Value = itemExpQtys(TransCount).purchaseInvoiceLinesvel(LineCount).lineObjectNumber
                                                itemExpQtyCmdIns.Parameters(StringTable.DecodeStringAt660Len10()).Value = itemExpQtys(TransCount).purchaseInvoiceLinesvel(LineCount).sequence
                                                itemExpQtyCmdIns.Parameters(StringTable.DecodeStringAt6026Len8()).Value = itemExpQtys(TransCount).purchaseInvoiceLinesvel(LineCount).locationCode
                                                itemExpQtyCmdIns.Parameters(StringTable.DecodeStringAt2040Len14()).Value = itemExpQtys(TransCount).purchaseInvoiceLinesvel(LineCount).quantity
                                                ' A line whose expected receipt date equals a fixed
                                                ' date constant gets a fixed string stored in place
                                                ' of the date. Any other date is passed through
                                                ' unchanged.
                                                If itemExpQtys(TransCount).purchaseInvoiceLinesvel(LineCount).expectedReceiptDate = CDate(StringTable.DecodeStringAt47778Len16()) Then
                                                    itemExpQtyCmdIns.Parameters(StringTable.DecodeStringAt1146Len22()).Value = StringTable.DecodeStringAt38196Len20()
                                                Else
                                                    itemExpQtyCmdIns.Parameters(StringTable.DecodeStringAt1146Len22()).Value = itemExpQtys(TransCount).purchaseInvoiceLinesvel(LineCount).expectedReceiptDate
                                                End If
                                                ' Each line's insert is attempted on its own. An
                                                ' error whose message holds one particular text is
                                                ' skipped silently, and any other error is logged.
                                                ' Either way the loop goes on and the transaction
                                                ' still commits with the rows that succeeded.
                                                Try
                                                    itemExpQtyCmdIns.ExecuteNonQuery()
                                                Catch ex_ItemExpQty As Exception
                                                    If Not ex_ItemExpQty.Message.Contains(StringTable.DecodeStringAt28962Len26()) Then
                                                        Utils.LogError(StringTable.DecodeStringAt59164Len24() & ex_ItemExpQty.Message, EventLogEntryType.Error, False, "", "", 1, "", "", "")
                                                    End If
                                                End Try
                                            Next
                                        End If
                                    Next
                                End Using
                            End If

                            ' Commit happens only once all inserts have run. An exception before
                            ' this point jumps to the Finally, where disposing the uncommitted
                            ' SqlTransaction rolls it back.
                            itemExpQtyTrans.Commit()

                            ' The event hands subscribers the open connection after the commit,
                            ' before the Finally at the end closes it.
                            RaiseEvent updateDatabaseToShopify(StringTable.DecodeStringAt5520Len20(), itemExpQtyConn)
                            If Utils.verbose Then
                                Utils.LogError(StringTable.DecodeStringAt44770Len62(), EventLogEntryType.Information, False, "", "", 1, "", "", "")
                            End If
                        Finally
                            ' Dispose after a successful Commit has no effect on the data. It
                            ' matters only when an exception bypassed the Commit.
                            If itemExpQtyTrans IsNot Nothing Then itemExpQtyTrans.Dispose()
                        End Try
                    End Using
                    ' Reached only when the Using block finishes without Exit Sub or exception.
                    ' Together with the raise inside, a completed run raises the event twice with
                    ' the same key.
                    RaiseEvent updateDatabaseToShopify(StringTable.DecodeStringAt5520Len20(), itemExpQtyConn)
                Catch ex_ItemExpQty As Exception
                    ' Catches failures from the HTTP setup, the transaction and the raised events,
                    ' and logs the message. The Finally below then closes the connection.
                    Utils.LogError(StringTable.DecodeStringAt56830Len24() & ex_ItemExpQty.Message, EventLogEntryType.Error, False, "", "", 1, "", "", "")
                Finally
                    itemExpQtyConn.Close()
                End Try


            Catch ex As Exception
                ' Catches anything thrown before the inner Try, such as during the filter build.
                ' This path does not close the connection.
                Utils.LogError(StringTable.DecodeStringAt57666Len24() & ex.Message, EventLogEntryType.Error, False, "", "", 1, "", "", "")
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' Fetches item description records and stores one row per record. Replace mode is chosen
    ''' exactly as in RefreshItemExpQty. In incremental mode existing rows are updated and new ones
    ''' inserted, instead of only being added.
    ''' </summary>
    Public Sub RefreshItemVariants(lastSyncd As Date?, filter As String)
        ' A separate lock key from RefreshItemExpQty, so repeated calls of this method serialize
        ' with each other only.
        SyncLock LockManager.GetLock(StringTable.DecodeStringAt55304Len38())
            Dim itemVariantReplace As Boolean = False
            Dim itemVariantFilter As String = ""
            Try
                Dim itemVariantTSQL As String
                Dim itemVariantInsTSQL As String
                Dim itemVariantUpdTSQL As String
                Dim itemVariantConn As SqlConnection = Utils.ConnectDB()

                If itemVariantConn Is Nothing Then
                    Utils.LogError(StringTable.DecodeStringAt46684Len66(), EventLogEntryType.Error, False, "", "", 1, "", "", "")
                    Exit Sub
                End If

                ' Same rule as in RefreshItemExpQty: a null date or any filter text selects
                ' replace mode, and verbose mode logs that choice.
                If lastSyncd Is Nothing OrElse IsDBNull(lastSyncd) OrElse filter <> "" Then
                    itemVariantReplace = True
                    If Utils.verbose Then
                        Utils.LogError(StringTable.DecodeStringAt54680Len92(), EventLogEntryType.Information, False, "", "", 1, "", "", "")
                    End If
                Else
                    itemVariantFilter = StringTable.DecodeStringAt15992Len58() & Utils.FormatDate(lastSyncd, True, False, True)
                End If

                If filter <> "" Then
                    ' As in RefreshItemExpQty, the filter is joined with the date condition when
                    ' one exists, and otherwise gets its standalone prefix.
                    itemVariantFilter = itemVariantFilter & IIf(itemVariantFilter <> "", StringTable.DecodeStringAt5230Len10() & filter, StringTable.DecodeStringAt2192Len18() & filter)
                End If

                Try
                    Dim itemVariantApiConfig As ApiRecords.ApiConnectionSettings = Utils.CreateApiConfig(StringTable.DecodeStringAt50536Len68() & itemVariantFilter)
                    Using itemVariantHttpClient As New Net.Http.HttpClient()

                        itemVariantHttpClient.Timeout = TimeSpan.FromMinutes(3)
                        Dim itemVariantResponseMessage As Net.Http.HttpResponseMessage = Nothing

                        CheckAuthToken(itemVariantApiConfig)

                        If AuthToken Is Nothing Then Exit Sub
                        itemVariantHttpClient.DefaultRequestHeaders.Authorization = New AuthenticationHeaderValue(StringTable.DecodeStringAt22456Len12(), AuthToken.AccessToken)
                        itemVariantHttpClient.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue(StringTable.DecodeStringAt35654Len32()))
                        Dim apiURI As Uri
                        Dim itemVariantCodes As New List(Of ApiRecords.ItemDescription)
                        Dim itemVariantResponseMsg As String
                        Dim itemVariantValueItems As New List(Of ApiRecords.ItemDescription)
                        ' Same paging rule as RefreshItemExpQty: repeat while the gathered count
                        ' is a positive multiple of PageSize, and stop on a short page, an empty
                        ' page, or any failure, which also exits the method.
                        Do
                            Utils.SetQueryString(itemVariantApiConfig, StringTable.DecodeStringAt50536Len80() & PageSize & StringTable.DecodeStringAt31140Len14() & itemVariantCodes.Count & itemVariantFilter)
                            apiURI = New Uri(itemVariantApiConfig.getURI(""))

                            Try
                                itemVariantResponseMessage = itemVariantHttpClient.GetAsync(apiURI).Result
                            Catch ex_ItemVariantCode As Exception
                                If ex_ItemVariantCode.Message.IndexOf(StringTable.DecodeStringAt30570Len54()) > -1 AndAlso
                                            ex_ItemVariantCode.InnerException IsNot Nothing AndAlso
                                            ex_ItemVariantCode.InnerException.Message.IndexOf(StringTable.DecodeStringAt28886Len38()) > -1 Then
                                    Utils.LogError(StringTable.DecodeStringAt32548Len112(), EventLogEntryType.Error, False, "", "", 1, "", "", "")
                                Else
                                    Utils.LogError(StringTable.DecodeStringAt55034Len24() & ex_ItemVariantCode.GetBaseException().Message, EventLogEntryType.Error, False, "", "", 1, "", "", "")
                                End If
                                Exit Sub
                            End Try
                            If itemVariantResponseMessage.IsSuccessStatusCode Then
                                itemVariantResponseMsg = itemVariantResponseMessage.Content.ReadAsStringAsync().Result

                                Try
                                    If itemVariantResponseMsg <> "" Then
                                        ' Each page is parsed into ItemDescription objects and
                                        ' appended. A body that fails to parse is logged and ends
                                        ' the run before the transaction.
                                        itemVariantValueItems = JsonConvert.DeserializeObject(Of List(Of ApiRecords.ItemDescription))(Utils.LoadJsonArray(itemVariantResponseMsg).ToString())
                                        If itemVariantValueItems.Count > 0 Then
                                            itemVariantCodes.AddRange(itemVariantValueItems)
                                        Else
                                            Exit Do
                                        End If

                                    Else
                                        Utils.LogError(StringTable.DecodeStringAt55034Len24() & itemVariantResponseMessage.ReasonPhrase, EventLogEntryType.Error, False, "", "", 1, "", "", "")
                                        Exit Sub
                                    End If
                                Catch ex_ItemVariantCode As Exception
                                    Utils.LogError(StringTable.DecodeStringAt55034Len24() & ex_ItemVariantCode.Message, EventLogEntryType.Error, False, "", "", 1, "", "", "")
                                    Exit Sub
                                End Try
                            Else
                                Utils.LogError(StringTable.DecodeStringAt55034Len24() & itemVariantResponseMessage.ReasonPhrase, EventLogEntryType.Error, False, "", "", 1, "", "", "")
                                Exit Sub
                            End If
                        Loop While itemVariantCodes.Count > 0 AndAlso itemVariantCodes.Count Mod PageSize = 0

                        If Utils.verbose Then
                            Utils.LogError(itemVariantCodes.Count & StringTable.DecodeStringAt44094Len86(), EventLogEntryType.Information, False, "", "", 1, "", "", "")
                        End If

                        Dim itemVariantTrans As SqlTransaction

                        ' As in RefreshItemExpQty, the transaction opens only after all pages are
                        ' held in memory.
                        itemVariantTrans = itemVariantConn.BeginTransaction
                        Try

                            ' Replace mode clears the table first. The second delete's failures
                            ' are swallowed, so only the first delete can abort the run.
                            If itemVariantReplace Then
                                Using itemVariantCmdDel As New System.Data.SqlClient.SqlCommand(StringTable.DecodeStringAt42164Len52(), itemVariantConn)
                                    itemVariantCmdDel.Transaction = itemVariantTrans
                                    itemVariantCmdDel.ExecuteNonQuery()
                                End Using

                                Try
                                    Using itemVariantDefaultCmdDel As New System.Data.SqlClient.SqlCommand(StringTable.DecodeStringAt40812Len182(), itemVariantConn)
                                        itemVariantDefaultCmdDel.Transaction = itemVariantTrans
                                        itemVariantDefaultCmdDel.ExecuteNonQuery()
                                    End Using
                                Catch ex_Item As Exception
                                End Try
                            End If

                            If itemVariantCodes.Count > 0 Then
                                itemVariantInsTSQL = StringTable.DecodeStringAt35276Len212()
                                itemVariantUpdTSQL = StringTable.DecodeStringAt29722Len198()
                                ' The statement the command starts with depends on the mode:
                                ' insert for replace, update for incremental. Both texts are kept
                                ' so the loop below can switch between them.
                                If itemVariantReplace Then
                                    itemVariantTSQL = itemVariantInsTSQL
                                Else
                                    itemVariantTSQL = itemVariantUpdTSQL
                                End If

                                Using itemVariantCmdIns As New System.Data.SqlClient.SqlCommand(itemVariantTSQL, itemVariantConn)
                                    itemVariantCmdIns.Parameters.Add(StringTable.DecodeStringAt386Len10(), SqlDbType.NVarChar)
                                    itemVariantCmdIns.Parameters.Add(StringTable.DecodeStringAt648Len8(), SqlDbType.NVarChar)
                                    itemVariantCmdIns.Parameters.Add(StringTable.DecodeStringAt1048Len10(), SqlDbType.NVarChar)
                                    itemVariantCmdIns.Parameters.Add(StringTable.DecodeStringAt7250Len12(), SqlDbType.NVarChar)

                                    itemVariantCmdIns.Transaction = itemVariantTrans

                                    For TransCount = 0 To itemVariantCodes.Count - 1

                                        ' Code and Description go in as received. A missing
                                        ' itemNumber or description2 is replaced with
                                        ' GetDefaultStrVal().
                                        itemVariantCmdIns.Parameters(StringTable.DecodeStringAt648Len8()).Value = itemVariantCodes(TransCount).Code
                                        itemVariantCmdIns.Parameters(StringTable.DecodeStringAt386Len10()).Value = itemVariantCodes(TransCount).Description
                                        If itemVariantCodes(TransCount).itemNumber IsNot Nothing Then
                                            itemVariantCmdIns.Parameters(StringTable.DecodeStringAt1048Len10()).Value = itemVariantCodes(TransCount).itemNumber
                                        Else
                                            itemVariantCmdIns.Parameters(StringTable.DecodeStringAt1048Len10()).Value = GetDefaultStrVal()
                                        End If
                                        If itemVariantCodes(TransCount).description2 IsNot Nothing Then
                                            itemVariantCmdIns.Parameters(StringTable.DecodeStringAt7250Len12()).Value = itemVariantCodes(TransCount).description2
                                        Else
                                            itemVariantCmdIns.Parameters(StringTable.DecodeStringAt7250Len12()).Value = GetDefaultStrVal()
                                        End If

                                        Try
                                            ' The command text is never reset between rows, so
                                            ' each row starts with whichever statement ran last.
                                            ' Example in incremental mode: row A's update touches
                                            ' 0 rows, so the command switches to insert and runs
                                            ' it. Row B then tries the insert first. If B already
                                            ' exists, the error path switches back to update.
                                            If itemVariantCmdIns.ExecuteNonQuery = 0 Then
                                                itemVariantCmdIns.CommandText = itemVariantInsTSQL
                                                itemVariantCmdIns.ExecuteNonQuery()
                                            End If
                                        Catch ex_ItemVariantCode As Exception
                                            ' An error whose message holds one particular text
                                            ' makes the row retry with the update statement. Any
                                            ' other error is logged, and the loop moves to the
                                            ' next row.
                                            If ex_ItemVariantCode.Message.Contains(StringTable.DecodeStringAt28962Len26()) Then
                                                ' This retry has no Try of its own. If it throws,
                                                ' the loop is abandoned, Commit is skipped, and
                                                ' disposing the transaction rolls back every row of
                                                ' this run.
                                                itemVariantCmdIns.CommandText = itemVariantUpdTSQL
                                                itemVariantCmdIns.ExecuteNonQuery()
                                            Else
                                                Utils.LogError(StringTable.DecodeStringAt22468Len24() & ex_ItemVariantCode.Message, EventLogEntryType.Error, False, "", "", 1, "", "", "")
                                            End If
                                        End Try
                                    Next
                                End Using
                            End If

                            ' Commit happens only after every record has been tried. Per-row
                            ' errors that were logged do not stop it.
                            itemVariantTrans.Commit()

                            RaiseEvent updateDatabaseToShopify(StringTable.DecodeStringAt21730Len22(), itemVariantConn)
                            If Utils.verbose Then
                                Utils.LogError(StringTable.DecodeStringAt21702Len64(), EventLogEntryType.Information, False, "", "", 1, "", "", "")
                            End If
                        Finally
                            ' Disposing an uncommitted transaction rolls it back, which is the
                            ' only undo path for a failure before Commit.
                            If itemVariantTrans IsNot Nothing Then itemVariantTrans.Dispose()
                        End Try
                    End Using
                    ' As in RefreshItemExpQty, reached only after the Using block completes
                    ' normally, so a successful run raises the event a second time.
                    RaiseEvent updateDatabaseToShopify(StringTable.DecodeStringAt21730Len22(), itemVariantConn)
                Catch ex_ItemVariantCode As Exception
                    ' Logs failures from the web, transaction or event stages. The Finally then
                    ' closes the connection whether or not the commit happened.
                    Utils.LogError(StringTable.DecodeStringAt17008Len24() & ex_ItemVariantCode.Message, EventLogEntryType.Error, False, "", "", 1, "", "", "")
                Finally
                    itemVariantConn.Close()
                End Try


            Catch ex As Exception
                ' Covers failures before the inner Try, such as during the filter build. The
                ' connection is not closed on this path.
                Utils.LogError(StringTable.DecodeStringAt15472Len24() & ex.Message, EventLogEntryType.Error, False, "", "", 1, "", "", "")
            End Try
        End SyncLock
    End Sub

End Class
End Namespace
