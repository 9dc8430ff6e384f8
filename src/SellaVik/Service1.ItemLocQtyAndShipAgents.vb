' Pulls per-location item stock and shipping agents from a web API and mirrors them into SQL
' tables. Each refresh method holds a named lock and opens a connection. It builds a query filter
' from the last sync time or a caller filter, pages through the API with a bearer token, and then
' writes every record inside one transaction. After commit it records the table key through
' SaveSettingValue and passes the table name to ApplyLookupCommand, which may run one follow-up
' statement. InsertDocs and CompanyLock hand this instance on to DataFlowManager.
Imports SellaVik
Imports System.Net
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports App.Strings
Namespace SellaVik
Partial Public Class Service1

#Region "Refresh"


    ''' <summary>
    ''' Refreshes stored stock quantities per item and location. A null lastSyncd or a non-empty
    ''' filter means a full refresh: the stored rows are deleted and every fetched record is
    ''' inserted. Otherwise only records changed since lastSyncd are fetched, and they are updated
    ''' or inserted one by one. Nothing is returned; every failure is logged and ends the run.
    ''' </summary>
    Public Sub RefreshItemLocQty(ByVal lastSyncd As Date?, ByVal filter As String)
        ' The lock object that LockManager returns for this key is held for the whole run, across
        ' both the HTTP paging and the database writes.
        SyncLock LockManager.GetLock(GetResourceString("lock_item_loc_qty"))
            Dim fullRefresh As Boolean = False
            Dim where As String = ""

            Try
                ' A Nothing connection returns before the inner Try, so there is nothing to close.
                ' Once a connection exists, the Finally further down closes it on every path,
                ' including the early Returns.
                Dim db As SqlConnection = Utils.ConnectDB()
                If db Is Nothing Then
                    Utils.LogError("Failed to acquire DB connection.", 1, False, "", "", 1, "", "", "")
                    Return
                End If

                ' A caller filter forces a full refresh even when a sync time is known. A filtered
                ' run therefore deletes all stored rows before writing the filtered set.
                If lastSyncd Is Nothing OrElse IsDBNull(lastSyncd) OrElse filter <> "" Then
                    fullRefresh = True
                    If Utils.verbose Then
                        Utils.LogError(GetResourceString("save_all_message"), 4, False, "", "", 1, "", "", "")
                    End If
                Else
                    ' The incremental clause is the configured prefix followed by the sync time as
                    ' formatted by Utils.FormatDate.
                    where = GetResourceString("item_loc_qty_clause") & Utils.FormatDate(lastSyncd, True, False, True)
                End If

                ' A non-empty filter has already set fullRefresh, so where is still empty here and
                ' the plain filter clause starts it.
                If filter <> "" Then
                    where = CStr(where & IIf(where <> "", GetResourceString("filter_and_clause") & filter, GetResourceString("filter_clause") & filter))
                End If

                Try
                    ' The endpoint is built with the filter appended. The same filter is also
                    ' added to every page's query string below.
                    Dim connSettings As ApiRecords.ApiConnectionSettings = Utils.CreateApiConfig(GetResourceString("item_loc_qty_endpoint") & where)
                    Using client As New HttpClient()
                        ' The three-minute limit applies to each page request. A timeout surfaces
                        ' as an exception from GetAsync and is handled by the catch below.
                        client.Timeout = TimeSpan.FromMinutes(3)
                        Dim result As HttpResponseMessage = Nothing

                        ' CheckAuthToken receives the connection settings and may set AuthToken.
                        ' If AuthToken is still Nothing afterwards, the run ends quietly and no
                        ' table is touched.
                        CheckAuthToken(connSettings)
                        If AuthToken Is Nothing Then
                            Return
                        End If
                        client.DefaultRequestHeaders.Authorization = New AuthenticationHeaderValue("Bearer", AuthToken.AccessToken)
                        client.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue("application/json"))

                        Dim uri As Uri
                        ' allItems gathers every page, and its Count also serves as the skip
                        ' offset for the next request.
                        Dim allItems As New List(Of ApiRecords.ItemLocationStock)
                        Dim jsonString As String
                        Dim items As New List(Of ApiRecords.ItemLocationStock)

                        ' Paging example with PageSize 100: a first page of 100 items gives a
                        ' count of 100, which divides evenly, so the loop asks again with skip
                        ' 100. A second page of 37 items gives 137, which does not divide evenly,
                        ' so the loop stops. A page that comes back empty exits at once.
                        Do
                            Utils.SetQueryString(connSettings, GetResourceString("top_parameter") & PageSize & GetResourceString("skip_parameter") & allItems.Count & where)
                            uri = New Uri(connSettings.getURI(""))
                            Try
                                ' Reading .Result blocks until the response arrives, and a failure
                                ' comes back wrapped in an outer exception. This is why the
                                ' handler inspects the inner message and GetBaseException.
                                result = client.GetAsync(uri).Result
                            Catch ex As Exception
                                ' The host-unreachable message is logged when both the outer and
                                ' the inner message contain the configured texts, any other failure
                                ' with its reason. Every request failure ends the call before the
                                ' database is touched, and the Finally below still closes the
                                ' connection.
                                If ex.Message.IndexOf(GetResourceString("sync_host_string")) > -1 AndAlso ex.InnerException IsNot Nothing AndAlso ex.InnerException.Message.IndexOf(GetResourceString("sync_host_failure_text")) > -1 Then
                                    Utils.LogError("Cannot reach host. If problem persists, contact administrator.", 1, False, "", "", 1, "", "", "")
                                Else
                                    Utils.LogError(GetResourceString("sync_server_message") & ex.GetBaseException().Message, 1, False, "", "", 1, "", "", "")
                                End If
                                Return
                            End Try

                            ' Any non-success status logs the reason phrase and returns before the
                            ' transaction starts. Stored rows stay as they were, and the sync key
                            ' is not saved.
                            If result.IsSuccessStatusCode Then
                                jsonString = result.Content.ReadAsStringAsync().Result
                                Try
                                    If jsonString <> "" Then
                                        ' The text returned by Utils.LoadJsonArray is deserialized
                                        ' as a list of stock records. A mismatch throws into the
                                        ' catch below.
                                        items = JsonConvert.DeserializeObject(Of List(Of ApiRecords.ItemLocationStock))(Utils.LoadJsonArray(jsonString).ToString())
                                        If items.Count > 0 Then
                                            allItems.AddRange(items)
                                        Else
                                            ' An empty page ends paging. When the total is an
                                            ' exact multiple of PageSize, this extra empty request
                                            ' is the only way the loop ends.
                                            Exit Do
                                        End If
                                    Else
                                        ' A success status with an empty body is handled as a
                                        ' failure, not as zero records.
                                        Utils.LogError(GetResourceString("sync_server_message") & result.ReasonPhrase, 1, False, "", "", 1, "", "", "")
                                        Return
                                    End If
                                Catch ex As Exception
                                    ' Parse failures end the run before any delete, so a bad page
                                    ' cannot empty the tables.
                                    Utils.LogError(GetResourceString("deserialization_error_message") & ex.Message, 1, False, "", "", 1, "", "", "")
                                    If ex.InnerException IsNot Nothing Then _
                                    Utils.LogError(GetResourceString("deserialization_inner_error_message") & ex.InnerException.Message, 1, False, "", "", 1, "", "", "")
                                    Return
                                End Try
                            Else
                                Utils.LogError(GetResourceString("sync_server_message") & result.ReasonPhrase, 1, False, "", "", 1, "", "", "")
                                Return
                            End If
                        Loop While allItems.Count > 0 AndAlso allItems.Count Mod PageSize = 0

                        ' The verbose count covers all pages combined.
                        If Utils.verbose Then Utils.LogError(allItems.Count & GetResourceString("returned_results"), 4, False, "", "", 1, "", "", "")

                        ' Deletes and writes share one transaction. An exception that escapes
                        ' before Commit leaves this Using, and disposing an uncommitted
                        ' SqlTransaction rolls everything back, deletes included.
                        Using sqlTran As SqlTransaction = db.BeginTransaction()
                            If fullRefresh Then
                                ' A failure of this first delete is not caught here. It reaches
                                ' the outer handler and the transaction is rolled back.
                                Using locDelete As New SqlCommand(GetResourceString("dalrolio_delete_location_quantity"), db)
                                    locDelete.Transaction = sqlTran
                                    locDelete.ExecuteNonQuery()
                                End Using
                                ' A failure of the second delete is ignored, and the run goes on
                                ' to insert.
                                Try
                                    Using itemDelete As New SqlCommand(GetResourceString("item_quantity_on_hand_delete"), db)
                                        itemDelete.Transaction = sqlTran
                                        itemDelete.ExecuteNonQuery()
                                    End Using
                                Catch ex As Exception
                                End Try
                            End If

                            ' A full refresh that fetched no records still commits the deletes,
                            ' which leaves both tables without rows.
                            If allItems.Count > 0 Then

                                Dim insertOrUpdate As String = GetResourceString("item_quantity_on_hand_insert")
                                Dim updateSQL As String = GetResourceString("item_quantity_on_hand_update")


                                Dim sqlCmd As String
                                ' A full refresh starts from the insert statement because the
                                ' table was just emptied. An incremental run starts from the
                                ' update statement because most changed records already exist.
                                If fullRefresh Then
                                    sqlCmd = insertOrUpdate
                                Else
                                    sqlCmd = updateSQL
                                End If

                                ' One command is reused for every record. Its parameters are
                                ' declared once and only their values change per record.
                                Using itemLoc As SqlCommand = New SqlCommand(sqlCmd, db)
                                    With itemLoc
                                        .Parameters.Add(GetResourceString("parameter_companyid"), SqlDbType.NVarChar)
                                        .Parameters.Add(GetResourceString("parameter_itemid"), SqlDbType.NVarChar)
                                        .Parameters.Add(GetResourceString("parameter_qtyonhand"), SqlDbType.Decimal)
                                        .Parameters.Add(GetResourceString("parameter_qtyallocated"), SqlDbType.Decimal)
                                        .Parameters.Add(GetResourceString("parameter_qtybreakassemblies"), SqlDbType.Decimal)
                                        .Parameters.Add(GetResourceString("parameter_qtyreceivedandorating"), SqlDbType.Decimal)
                                        .Parameters.Add(GetResourceString("parameter_qtyaccountingpurchase"), SqlDbType.Decimal)
                                        .Parameters.Add(GetResourceString("parameter_qtyaccountingproduction"), SqlDbType.Decimal)
                                        .Parameters.Add(GetResourceString("parameter_qtypropstock"), SqlDbType.Decimal)

                                        .Transaction = sqlTran
                                    End With

                                    ' Looping through global (memory table) and adding it to Table.

                                    For i As Integer = 0 To allItems.Count - 1
                                        ' Parameters are filled from record fields in the fixed
                                        ' pairs below. The parameter names and field names differ,
                                        ' so any change must keep each pair together.
                                        itemLoc.Parameters(GetResourceString("parameter_companyid")).Value = allItems(i).LocationCode
                                        itemLoc.Parameters(GetResourceString("parameter_itemid")).Value = allItems(i).ItemNo
                                        itemLoc.Parameters(GetResourceString("parameter_qtyonhand")).Value = allItems(i).onHandInventory10
                                        itemLoc.Parameters(GetResourceString("parameter_qtyallocated")).Value = allItems(i).availableInventory10
                                        itemLoc.Parameters(GetResourceString("parameter_qtybreakassemblies")).Value = allItems(i).qtyonSalesOrder10
                                        itemLoc.Parameters(GetResourceString("parameter_qtyreceivedandorating")).Value = allItems(i).qtyonPurchOrder10
                                        itemLoc.Parameters(GetResourceString("parameter_qtyaccountingpurchase")).Value = allItems(i).intransitInventory10
                                        itemLoc.Parameters(GetResourceString("parameter_qtyaccountingproduction")).Value = allItems(i).onHoldInventory10
                                        itemLoc.Parameters(GetResourceString("parameter_qtypropstock")).Value = allItems(i).offsiteInventory10

                                        Try
                                            ' Zero affected rows means the update found nothing,
                                            ' so the command is switched to the insert statement
                                            ' and run again. The switched CommandText stays in
                                            ' place for later records. After one missing record in
                                            ' an incremental run, the following records are tried
                                            ' as inserts first.
                                            If itemLoc.ExecuteNonQuery() = 0 Then
                                                itemLoc.CommandText = insertOrUpdate
                                                itemLoc.ExecuteNonQuery()
                                            End If
                                        Catch ex As Exception
                                            ' A primary key error means the insert hit an existing
                                            ' row, so the command switches to the update
                                            ' statement. That retry is outside any handler: if it
                                            ' fails, the error leaves the loop, skips Commit and
                                            ' rolls back the whole run.
                                            If ex.Message.Contains(GetResourceString("primary_key")) Then
                                                itemLoc.CommandText = updateSQL
                                                itemLoc.ExecuteNonQuery()
                                            Else
                                                ' Any other error is logged and only this record is
                                                ' skipped. The loop goes on, and the other records
                                                ' are still committed.
                                                Utils.LogError(GetResourceString("insert_loc_qty_error") & ex.Message, 1, False, "", "", 1, "", "", "")
                                            End If
                                        End Try
                                    Next
                                End Using

                            End If
                            sqlTran.Commit()

                            ' The sync key is saved only after a successful commit, on the same
                            ' connection but outside the transaction.
                            SaveSettingValue(GetResourceString("item_qoh_tb_name"), db)

                            If Utils.verbose Then
                                Utils.LogError(GetResourceString("successful_link"), 4, False, "", "", 1, "", "", "")
                            End If
                        End Using
                    End Using

                    ' For the stock table, ApplyLookupCommand returns without running anything,
                    ' because this name is in its first Case list.
                    ApplyLookupCommand(GetResourceString("item_qoh_tb_name"), db)
                Catch ex As Exception
                    ' Request, transaction and command failures that were not handled earlier end
                    ' up here. The inner message is logged as well when there is one.
                    Utils.LogError(GetResourceString("table_error") & ex.Message, 1, False, "", "", 1, "", "", "")
                    If ex.InnerException IsNot Nothing Then _
                        Utils.LogError(GetResourceString("table_inner_error") & ex.InnerException.Message, 1, False, "", "", 1, "", "", "")
                Finally
                    ' Closing in Finally also runs for the Returns inside the paging loop and
                    ' after a missing token.
                    db.Close()
                End Try
            Catch ex As Exception
                ' This catches failures outside the inner Try, such as an exception thrown by
                ' Utils.ConnectDB itself.
                Utils.LogError(GetResourceString("general_database_error") & ex.Message, 1, False, "", "", 1, "", "", "")
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' Runs the configured statement with the company id and the given table key on the caller's
    ''' open connection, under its own named lock. Any failure is swallowed, so a refresh that
    ''' committed still counts as done even if the key was not saved.
    ''' </summary>
    Private Sub SaveSettingValue(ByVal key As String, ByVal db As SqlConnection)
        SyncLock LockManager.GetLock(GetResourceString("lock_sync_settings"))
            Try
                Using sqlCmd As New SqlCommand(GetResourceString("s_dict_company"), db)
                    With sqlCmd
                        .Parameters.Add(GetResourceString("parameter_companyid"), SqlDbType.NVarChar)
                        .Parameters(GetResourceString("parameter_companyid")).Value = Utils.FormatDate(CLIENT_ID, True, False)
                        .Parameters.Add(GetResourceString("parameter_key"), SqlDbType.NVarChar)
                        .Parameters(GetResourceString("parameter_key")).Value = key
                        .ExecuteNonQuery()
                    End With
                End Using
            Catch ex As Exception
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' Hands this service instance to DataFlowManager.InsertDocumentsToCache and returns nothing of
    ''' its own.
    ''' </summary>
    Public Sub InsertDocs()
        DataFlowManager.InsertDocumentsToCache(Me)
    End Sub

    ''' <summary>
    ''' Returns whatever DataFlowManager.Lock reports for this instance and the requested lock
    ''' state.
    ''' </summary>
    Public Function CompanyLock(ByVal lock As Boolean) As Boolean
        Return DataFlowManager.Lock(Me, lock)
    End Function

    ''' <summary>
    ''' Refreshes shipping agents by the same sequence as the stock refresh: the same choice between
    ''' full and incremental run, paging, delete-then-write transaction, key save and lookup step.
    ''' Only the endpoint, the statements, the parameters and the record type differ.
    ''' </summary>
    Public Sub RefreshShipAgents(ByVal lastSyncd As Date?, ByVal filter As String)
        ' This uses its own lock key, separate from the stock refresh's key.
        SyncLock LockManager.GetLock(GetResourceString("lock_ship_agents"))
            Dim fullRefresh As Boolean = False
            Dim where As String = ""

            Try
                Dim db As SqlConnection = Utils.ConnectDB()
                If db Is Nothing Then
                    Utils.LogError("Failed to acquire DB connection.", 1, False, "", "", 1, "", "", "")
                    Return
                End If

                If lastSyncd Is Nothing OrElse IsDBNull(lastSyncd) OrElse filter <> "" Then
                    fullRefresh = True
                    If Utils.verbose Then
                        Utils.LogError(GetResourceString("save_all_message"), 4, False, "", "", 1, "", "", "")
                    End If
                Else
                    ' Incremental runs filter on the modification-time clause rather than the
                    ' stock clause.
                    where = GetResourceString("modified_since_clause") & Utils.FormatDate(lastSyncd, True, False, True)
                End If

                If filter <> "" Then
                    where = CStr(where & IIf(where <> "", GetResourceString("filter_and_clause") & filter, GetResourceString("filter_clause") & filter))
                End If

                Try
                    Dim connSettings As ApiRecords.ApiConnectionSettings = Utils.CreateApiConfig(GetResourceString("ship_agent_endpoint") & where)
                    Using client As New HttpClient()
                        client.Timeout = TimeSpan.FromMinutes(3)
                        Dim result As HttpResponseMessage = Nothing

                        ' A missing token returns here, and the Finally below still closes the
                        ' connection.
                        CheckAuthToken(connSettings)
                        If AuthToken Is Nothing Then
                            Return
                        End If
                        client.DefaultRequestHeaders.Authorization = New AuthenticationHeaderValue("Bearer", AuthToken.AccessToken)
                        client.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue("application/json"))

                        Dim uri As Uri
                        Dim allItems As New List(Of ApiRecords.CodeNameEntry)
                        Dim jsonString As String
                        Dim items As New List(Of ApiRecords.CodeNameEntry)

                        Do
                            ' Paging stops on the same conditions as the stock loop: an empty
                            ' page, or a total that is not a multiple of PageSize.
                            Utils.SetQueryString(connSettings, GetResourceString("top_parameter") & PageSize & GetResourceString("skip_parameter") & allItems.Count & where)
                            uri = New Uri(connSettings.getURI(""))
                            Try
                                result = client.GetAsync(uri).Result
                            Catch ex As Exception
                                If ex.Message.IndexOf(GetResourceString("sync_host_string")) > -1 AndAlso ex.InnerException IsNot Nothing AndAlso ex.InnerException.Message.IndexOf(GetResourceString("sync_host_failure_text")) > -1 Then
                                    Utils.LogError("Cannot reach host. If problem persists, contact administrator.", 1, False, "", "", 1, "", "", "")
                                Else
                                    Utils.LogError(GetResourceString("sync_server_message") & ex.GetBaseException().Message, 1, False, "", "", 1, "", "", "")
                                End If
                                Return
                            End Try

                            If result.IsSuccessStatusCode Then
                                jsonString = result.Content.ReadAsStringAsync().Result
                                Try
                                    If jsonString <> "" Then
                                        ' A body that fails to parse is logged and ends the run,
                                        ' as in the item stock refresh.
                                        items = JsonConvert.DeserializeObject(Of List(Of ApiRecords.CodeNameEntry))(Utils.LoadJsonArray(jsonString).ToString())
                                        If items.Count > 0 Then
                                            allItems.AddRange(items)
                                        Else
                                            Exit Do
                                        End If
                                    Else
                                        Utils.LogError(GetResourceString("sync_server_message") & result.ReasonPhrase, 1, False, "", "", 1, "", "", "")
                                        Return
                                    End If
                                Catch ex As Exception
                                    ' Unlike the stock refresh, only the outer parse message is
                                    ' logged here.
                                    Utils.LogError(GetResourceString("deserialization_error_message") & ex.Message, 1, False, "", "", 1, "", "", "")
                                    Return
                                End Try
                            Else
                                Utils.LogError(GetResourceString("sync_server_message") & result.ReasonPhrase, 1, False, "", "", 1, "", "", "")
                                Return
                            End If
                        Loop While allItems.Count > 0 AndAlso allItems.Count Mod PageSize = 0

                        If Utils.verbose Then Utils.LogError(allItems.Count & GetResourceString("returned_results"), 4, False, "", "", 1, "", "", "")

                        Using sqlTran As SqlTransaction = db.BeginTransaction()
                            If fullRefresh Then
                                ' A failure of this delete rolls back the run. A failure of the
                                ' second delete below is ignored.
                                Using cmdDelete As New SqlCommand(GetResourceString("dalrolio_delete_ship_agent"), db)
                                    cmdDelete.Transaction = sqlTran
                                    cmdDelete.ExecuteNonQuery()
                                End Using

                                Try
                                    Using cmdDelete As New SqlCommand(GetResourceString("incomplete_ship_agent_delete"), db)
                                        cmdDelete.Transaction = sqlTran
                                        cmdDelete.ExecuteNonQuery()
                                    End Using
                                Catch ex As Exception
                                End Try
                            End If

                            If allItems.Count > 0 Then

                                Dim insertOrUpdate As String = GetResourceString("ship_agent_insert")
                                Dim updateSQL As String = GetResourceString("ship_agent_update")


                                Dim sqlCmd As String
                                If fullRefresh Then
                                    sqlCmd = insertOrUpdate
                                Else
                                    sqlCmd = updateSQL
                                End If

                                ' Only the agent code, the agent name and the modification time
                                ' are written.
                                Using cmd As SqlCommand = New SqlCommand(sqlCmd, db)
                                    With cmd
                                        .Parameters.Add(GetResourceString("parameter_shipping_agent_id"), SqlDbType.NVarChar)
                                        .Parameters.Add(GetResourceString("parameter_shipagent_company_id"), SqlDbType.NVarChar)
                                        .Parameters.Add(GetResourceString("parameter_updated_at"), SqlDbType.DateTime)

                                        .Transaction = sqlTran
                                    End With
                                    ' Looping through global (memory table) and adding it to Table.

                                    For i As Integer = 0 To allItems.Count - 1
                                        cmd.Parameters(GetResourceString("parameter_shipping_agent_id")).Value = allItems(i).Code
                                        ' Assigning Nothing to a SqlParameter value would leave
                                        ' the parameter unsupplied, so a missing name is sent as
                                        ' DBNull and stored as NULL.
                                        If allItems(i).Name IsNot Nothing Then
                                            cmd.Parameters(GetResourceString("parameter_shipagent_company_id")).Value = allItems(i).Name
                                        Else
                                            cmd.Parameters(GetResourceString("parameter_shipagent_company_id")).Value = DBNull.Value
                                        End If

                                        cmd.Parameters(GetResourceString("parameter_updated_at")).Value = allItems(i).systemModifiedAt

                                        Try
                                            ' This is the same switching upsert as the stock loop:
                                            ' zero rows switches to insert, a primary key error
                                            ' switches to update, and the switched statement
                                            ' carries over to the next agent.
                                            If cmd.ExecuteNonQuery() = 0 Then
                                                cmd.CommandText = insertOrUpdate
                                                cmd.ExecuteNonQuery()
                                            End If
                                        Catch ex As Exception
                                            If ex.Message.Contains(GetResourceString("primary_key")) Then
                                                cmd.CommandText = updateSQL
                                                cmd.ExecuteNonQuery()
                                            Else
                                                ' An agent that fails for any other reason is logged
                                                ' and skipped. The rest are still committed.
                                                Utils.LogError(GetResourceString("insert_ship_agent_error") & ex.Message, 1, False, "", "", 1, "", "", "")
                                            End If
                                        End Try
                                    Next
                                End Using

                            End If
                            sqlTran.Commit()

                            ' The agent table key is saved only after the commit succeeds.
                            SaveSettingValue(GetResourceString("ship_agent_tb_name"), db)

                            If Utils.verbose Then
                                Utils.LogError(GetResourceString("successful_link"), 4, False, "", "", 1, "", "", "")
                            End If
                        End Using
                    End Using

                    ' Whether a statement runs here depends on which configured table name this
                    ' key matches in ApplyLookupCommand.
                    ApplyLookupCommand(GetResourceString("ship_agent_tb_name"), db)
                Catch ex As Exception
                    Utils.LogError(GetResourceString("table_error") & ex.Message, 1, False, "", "", 1, "", "", "")
                Finally
                    ' The connection closes here on every path once it was opened, including all
                    ' early Returns.
                    db.Close()
                End Try
            Catch ex As Exception
                Utils.LogError(GetResourceString("general_database_error") & ex.Message, 1, False, "", "", 1, "", "", "")
            End Try
        End SyncLock
    End Sub


#End Region

#Region "Pull"

    ''' <summary>
    ''' Runs at most one follow-up statement, chosen by the table name. Names in the first list and
    ''' the two ignored names do nothing, as do unmatched names. Any error is swallowed, so a
    ''' failure here never undoes or reports on a committed refresh.
    ''' </summary>
    Private Sub ApplyLookupCommand(ByVal table As String, ByVal db As SqlConnection)
        Try
            Dim sql As String
            ' The Case lists compare strings in order and the first match wins. A name that
            ' appears in more than one list only gets the first list's behaviour.
            Select Case table
                Case GetResourceString("no_lookup_table_1"),
                     GetResourceString("no_lookup_table_2"),
                     GetResourceString("no_lookup_table_3"),
                     GetResourceString("item_qoh_tb_name"),
                     GetResourceString("no_lookup_table_4"),
                     GetResourceString("no_lookup_table_5"),
                     GetResourceString("no_lookup_table_6"),
                     GetResourceString("no_lookup_table_7"),
                     GetResourceString("no_lookup_table_8"),
                     GetResourceString("no_lookup_table_9"),
                     GetResourceString("no_lookup_table_10")
                    Return
                Case GetResourceString("lookup_command_table")
                    sql = GetResourceString("lookup_command_sql")
                    ' This statement runs on the connection without a transaction, after the
                    ' caller's commit has already happened.
                    Using cmd As New SqlCommand(sql, db)
                        cmd.ExecuteNonQuery()
                    End Using
                ' These tables match on purpose so that they do nothing; they end the Select
                ' without running any statement.
                Case GetResourceString("lookup_ignored_table_1")
                Case GetResourceString("lookup_ignored_table_2")
            End Select
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
End Namespace
