' Pulls unit-of-measure and location records from a paged OData web API and writes them into local
' SQL tables inside one transaction per refresh. Each refresh method follows the same path: build
' a filter, get a bearer token, fetch every page into memory, then clear or upsert the table and
' raise the database-update event. Nothing reaches the database until all pages have arrived, so a
' failed request leaves the tables untouched. Both methods share PageSize, AuthToken and the
' connection helpers, and each takes its own named lock.
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports Microsoft.Identity.Client
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports SellaVik.Utils
Imports App.Strings

Namespace SellaVik
Partial Public Class Service1
    ''' <summary>
    ''' Used both as the $top page size and in the loop's stop test, so every full page must hold
    ''' exactly this many rows; e.g. 1200 records arrive as 500, 500 and 200, and the 200-row page
    ''' ends paging because 1200 Mod 500 is 200.
    ''' </summary>
    Private Const PageSize As Integer = 500

    ''' <summary>
    ''' With no lastSyncd or with a filter, replaces the whole UOM table; otherwise fetches only
    ''' records modified after lastSyncd and updates or inserts them one by one.
    ''' </summary>
    Public Sub RefreshUOM(lastSyncd As DateTime?, filter As String)
        ' Runs under a lock keyed by the refreshUOM name, so calls that get the same lock object
        ' for that key run one at a time; the location refresh uses a different key.
        SyncLock LockManager.GetLock(ToDoer.refreshUOM.ToString())
            Dim doRefreshAll As Boolean = False

            Dim OdataParams As String = ""

            Try
                Dim Conn As SqlConnection = ConnectDB()

                If Conn Is Nothing Then
                    LogError("No Database Connection", 1, False, "", "", 1, "", "", "")
                    Return
                End If

                ' A missing last-sync time or any caller filter forces a full rebuild, and the
                ' date filter is then left out, so a filtered call deletes the table and reloads
                ' only the filtered records.
                If Not lastSyncd.HasValue OrElse IsDBNull(lastSyncd) OrElse filter <> "" Then
                    doRefreshAll = True

                    If verbose Then
                        LogError("Refreshing All UOMs", 4, False, "", "", 1, "", "", "")
                    End If
                Else
                    ' The incremental filter begins with "&" because it is appended after the
                    ' paging parameters in the query string.
                    OdataParams = "&$filter=lastModifiedDateTime gt " & FormatDate(lastSyncd, True, False, True)
                End If

                'include filter if exists
                If filter <> "" Then
                    ' The caller's filter is added as a raw OData expression, either as its own
                    ' $filter clause or joined to an existing one with "and".
                    OdataParams = OdataParams & IIf(OdataParams <> "", " and " & filter, "&$filter=" & filter)
                End If

                Try
                    Dim connectionDetailsBo = CreateApiConfig(ServiceConfigurations.RefreshUOM & OdataParams)

                    ' Clears the query string once before the token check, so CheckAuthToken sees
                    ' the configuration without paging parameters.
                    SetQueryString(connectionDetailsBo, "")

                    Using httpClient As HttpClient = New HttpClient()
                        httpClient.Timeout = TimeSpan.FromMinutes(3)

                        Dim myResponse As HttpResponseMessage = Nothing

                        ' AuthToken is shared state set outside this method; when it is still
                        ' Nothing the refresh ends quietly here, and the Finally below still
                        ' closes the connection.
                        CheckAuthToken(connectionDetailsBo)

                        If AuthToken Is Nothing Then
                            Exit Sub
                        End If

                        ' Headers are set once on this client and reused for every page request in
                        ' the loop.
                        httpClient.DefaultRequestHeaders.Authorization = New AuthenticationHeaderValue("Bearer", AuthToken.AccessToken)
                        httpClient.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue("application/json"))

                        Dim fullUri As Uri
                        Dim uomList As List(Of ApiRecords.DirectoryRecord) = New List(Of ApiRecords.DirectoryRecord)
                        Dim myJSON As String
                        Dim jsonList As List(Of ApiRecords.DirectoryRecord) = New List(Of ApiRecords.DirectoryRecord)

                        ' Paging loop: after each page it continues only while the running total
                        ' is positive and an exact multiple of PageSize. With exactly 1000
                        ' records, a third request with $skip=1000 returns an empty array and
                        ' leaves through Exit Do.
                        Do
                            ' $skip is the number of records already collected, so each request
                            ' asks for the next slice after what is held in memory.
                            SetQueryString(connectionDetailsBo, "$top=" & PageSize & "&$skip=" & uomList.Count & OdataParams)

                            fullUri = New Uri(connectionDetailsBo.getURI(""))

                            Try
                                ' Any request exception ends the refresh before the database is
                                ' touched. The no-connection case has a log entry of its own.
                                myResponse = httpClient.GetAsync(fullUri).Result
                            Catch ex As Exception
                                ' .Result wraps failures in an AggregateException; an outer
                                ' message containing one constant and an inner message containing
                                ' the other is logged as a connectivity problem, and anything else
                                ' logs the innermost exception's message.
                                If ex.Message.IndexOf(EXCEPTION_BASE_UNABLE_TO_CONNECT) > -1 AndAlso ex.InnerException IsNot Nothing AndAlso ex.InnerException.Message.IndexOf(EXCEPTION_HIGHER_NO_CONNECTION) > -1 Then
                                    LogError("Unable to refresh from internet - no or bad connection", 1, False, "", "", 1, "", "", "")
                                Else
                                    LogError("UOM Refresh response is not valid - " & ex.GetBaseException().Message, 1, False, "", "", 1, "", "", "")
                                End If

                                Return
                            End Try

                            ' Any non-success status aborts the whole refresh and discards pages
                            ' already collected, because the database step only runs after the
                            ' loop.
                            If myResponse.IsSuccessStatusCode Then
                                myJSON = myResponse.Content.ReadAsStringAsync().Result
                                ''If it worked store it in the database
                                Try
                                    If myJSON <> "" Then
                                        ' The body goes through LoadJsonArray and is then
                                        ' deserialized; a parse error lands in the catch below and
                                        ' ends the refresh without touching the tables.
                                        jsonList = JsonConvert.DeserializeObject(Of List(Of ApiRecords.DirectoryRecord))(LoadJsonArray(myJSON).ToString())

                                        ' An empty page ends paging; this is the only exit when
                                        ' the total is an exact multiple of PageSize.
                                        If jsonList.Count > 0 Then
                                            uomList.AddRange(jsonList)
                                        Else
                                            Exit Do
                                        End If
                                    Else
                                        ' An empty body on a success status is treated as invalid
                                        ' rather than as the end of the data.
                                        LogError("UOM Refresh response is not valid - " & myResponse.ReasonPhrase, 1, False, "", "", 1, "", "", "")
                                        Exit Sub
                                    End If

                                Catch ex As Exception
                                    LogError("UOM Refresh response is not valid - " & ex.Message, 1, False, "", "", 1, "", "", "")
                                    Exit Sub
                                End Try
                            Else
                                'response failure
                                LogError("UOM Refresh response is not valid - " & myResponse.ReasonPhrase, 1, False, "", "", 1, "", "", "")
                                Exit Sub 'this should exit the method
                            End If
                        Loop While uomList.Count > 0 AndAlso uomList.Count Mod PageSize = 0

                        If verbose Then
                            LogError(uomList.Count & " UOMs retrieved from the internet", 4, False, "", "", 1, "", "", "")
                        End If

                        ''rebuild the DB with the values here
                        Using Trans As SqlTransaction = Conn.BeginTransaction()
                            ' Delete, truncate and all row writes share one transaction, so other
                            ' readers see either the old table or the new one. A full refresh that
                            ' fetched zero records still clears the table and commits.
                            If doRefreshAll Then
                                Using deleteCommand As SqlCommand = New SqlCommand(SqlStrings.UOMMaster.DeleteAll, Conn)
                                    deleteCommand.Transaction = Trans

                                    deleteCommand.ExecuteNonQuery()
                                End Using

                                ' A failing truncate is ignored, because the delete above has
                                ' already removed the rows inside this transaction.
                                Try
                                    Using truncateCommand As SqlCommand = New SqlCommand(SqlStrings.UOMMaster.TruncateAll, Conn)
                                        truncateCommand.Transaction = Trans

                                        truncateCommand.ExecuteNonQuery()
                                    End Using
                                Catch ex As Exception
                                End Try
                            End If

                            If uomList.Count > 0 Then
                                Dim InsertString As String
                                Dim UpdateString As String
                                Dim CommandString As String

                                InsertString = SqlStrings.UOMMaster.InsertFull
                                UpdateString = SqlStrings.UOMMaster.UpdateModified

                                ' A full refresh starts each record with an insert into the
                                ' emptied table; an incremental one starts with an update of an
                                ' existing row.
                                If doRefreshAll Then
                                    CommandString = InsertString
                                Else
                                    CommandString = UpdateString
                                End If

                                ' The parameters are created once and their values are overwritten
                                ' for each record.
                                Using updateCommand As SqlCommand = New SqlCommand(CommandString, Conn)
                                    updateCommand.Parameters.Add("@UOMName", SqlDbType.NVarChar)
                                    updateCommand.Parameters.Add("@UPCCode", SqlDbType.NVarChar)
                                    updateCommand.Parameters.Add("@ModifiedOn", SqlDbType.DateTime)

                                    updateCommand.Transaction = Trans

                                    Dim uomItr As Integer

                                    ' CommandText can be switched inside the loop and stays
                                    ' switched, so each record starts with whichever statement ran
                                    ' last. Example: A updates one row; new record B updates zero,
                                    ' so the insert runs; existing record C then hits a
                                    ' duplicate-key error on insert and is updated instead.
                                    For uomItr = 0 To uomList.Count - 1
                                        updateCommand.Parameters("@UOMName").Value = uomList(uomItr).code

                                        ' A missing displayName is stored as SQL NULL, because a
                                        ' Nothing parameter value would not be sent as NULL.
                                        If uomList(uomItr).displayName IsNot Nothing Then
                                            updateCommand.Parameters("@UPCCode").Value = uomList(uomItr).displayName
                                        Else
                                            updateCommand.Parameters("@UPCCode").Value = DBNull.Value
                                        End If

                                        updateCommand.Parameters("@ModifiedOn").Value = uomList(uomItr).lastModifiedDateTime

                                        Try
                                            ' Zero rows affected means the update matched no
                                            ' existing row, so the same parameter values are
                                            ' written again with the insert statement.
                                            If updateCommand.ExecuteNonQuery() = 0 Then
                                                'I can't update the table - I need to insert the new values instead
                                                updateCommand.CommandText = InsertString

                                                updateCommand.ExecuteNonQuery()

                                            End If
                                        Catch ex As Exception
                                            ' A duplicate-key error from an insert means the row
                                            ' exists, so the update is used. An error thrown by
                                            ' this retry escapes the loop, the transaction is
                                            ' disposed without a commit and rolls back, and the
                                            ' outer catch logs it.
                                            If ex.Message.Contains(EXCEPTION_DUPLICATE_KEY) Then
                                                updateCommand.CommandText = UpdateString

                                                updateCommand.ExecuteNonQuery()
                                            Else
                                                ' Any other error is logged and that record is
                                                ' skipped; the loop goes on and later records are
                                                ' still committed.
                                                LogError("Failed unknown exception duplicate key - " & ex.Message, 1, False, "", "", 1, "", "", "")
                                            End If
                                        End Try
                                    Next
                                End Using
                            End If

                            ' Commit happens only after every record has been attempted; an
                            ' exception before this point leaves the transaction uncommitted, and
                            ' disposing it rolls back.
                            Trans.Commit()

                            ' Handlers receive the still-open connection, which the Finally below
                            ' closes once they return.
                            RaiseEvent updateDatabaseToShopify(EntityRefreshNames.UOMMaster, Conn)

                            If verbose Then
                                LogError("Finished Refreshing UOMs from the internet", 4, False, "", "", 1, "", "", "")
                            End If
                        End Using
                    End Using

                    ' The event fires again after the client is disposed, so a successful refresh
                    ' notifies handlers twice, both times while Conn is still open.
                    RaiseEvent updateDatabaseToShopify(EntityRefreshNames.UOMMaster, Conn)
                Catch ex As Exception
                    LogError("UOM refresh failed - " & ex.Message, 1, False, "", "", 1, "", "", "")
                Finally
                    ' Runs on every exit path inside this Try, including the early Exit Sub and
                    ' Return statements, so the connection is always closed once it was opened.
                    Conn.Close()
                End Try
            Catch ex As Exception
                ' Catches errors from ConnectDB and from anything outside the inner Try, such as a
                ' failure while building the filter.
                LogError("UOM refresh error - " & ex.Message, 1, False, "", "", 1, "", "", "")
            End Try

            Exit Sub 'this should exit the method
        End SyncLock
    End Sub

    ''' <summary>
    ''' Same flow as RefreshUOM for the location table, filtering incremental fetches on
    ''' systemModifiedAt and storing code and name.
    ''' </summary>
    Public Sub RefreshLocations(lastSyncd As DateTime?, filter As String)
        ' Takes its own lock key, so a location refresh can run alongside a UOM refresh but not
        ' alongside another location refresh that gets the same lock object.
        SyncLock LockManager.GetLock(ToDoer.refreshLocations.ToString())
            Dim doRefreshAll As Boolean = False

            Dim OdataParams As String = ""

            Try
                Dim Conn As SqlConnection = ConnectDB()

                ' The missing-connection case falls through to the end of the method through this
                ' Else instead of returning early.
                If Conn Is Nothing Then
                    LogError("No Database Connection", 1, False, "", "", 1, "", "", "")
                Else
                    ' As for UOMs, a filter or a missing last-sync time forces a delete-and-reload
                    ' of the whole table.
                    If Not lastSyncd.HasValue OrElse IsDBNull(lastSyncd) OrElse filter <> "" Then
                        doRefreshAll = True

                        If verbose Then
                            LogError("Refreshing All Locations", 4, False, "", "", 1, "", "", "")
                        End If
                    Else
                        ' The incremental date filter uses systemModifiedAt, the same field that
                        ' is later stored as @ModifiedOn.
                        OdataParams = "&$filter=systemModifiedAt gt " & FormatDate(lastSyncd, True, False, True)
                    End If

                    'include filter if exists
                    If filter <> "" Then
                        OdataParams = OdataParams & IIf(OdataParams <> "", " and " & filter, "&$filter=" & filter)
                    End If

                    Try
                        ' No empty SetQueryString call is made before the token check here; paging
                        ' parameters are set only inside the loop.
                        Dim connectionDetailsBo = CreateApiConfig(ServiceConfigurations.RefreshLocations & OdataParams)

                        Using httpClient As HttpClient = New HttpClient()
                            httpClient.Timeout = TimeSpan.FromMinutes(3)

                            Dim myResponse As HttpResponseMessage = Nothing

                            ' A Nothing AuthToken after this call ends the refresh without writing
                            ' anything, and the Finally still closes the connection.
                            CheckAuthToken(connectionDetailsBo)

                            If AuthToken Is Nothing Then
                                Exit Sub
                            End If

                            httpClient.DefaultRequestHeaders.Authorization = New AuthenticationHeaderValue("Bearer", AuthToken.AccessToken)
                            httpClient.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue("application/json"))

                            Dim fullUri As Uri
                            Dim locationList As List(Of ApiRecords.CodeNameCatalog) = New List(Of ApiRecords.CodeNameCatalog)
                            Dim myJSON As String
                            Dim jsonList As List(Of ApiRecords.CodeNameCatalog) = New List(Of ApiRecords.CodeNameCatalog)

                            Do
                                ' Skip equals the records collected so far; with 500 per page the
                                ' requests use $skip values 0, 500, 1000 and so on until a short
                                ' or empty page arrives.
                                SetQueryString(connectionDetailsBo, "$top=" & PageSize & "&$skip=" & locationList.Count & OdataParams)

                                fullUri = New Uri(connectionDetailsBo.getURI(""))

                                Try
                                    myResponse = httpClient.GetAsync(fullUri).Result
                                Catch ex As Exception
                                    ' Connectivity failures get the generic message; other request
                                    ' errors are logged with the location entity name and the
                                    ' innermost exception message.
                                    If ex.Message.IndexOf(EXCEPTION_BASE_UNABLE_TO_CONNECT) > -1 AndAlso ex.InnerException IsNot Nothing AndAlso ex.InnerException.Message.IndexOf(EXCEPTION_HIGHER_NO_CONNECTION) > -1 Then
                                        LogError("Unable to refresh from internet - no or bad connection", 1, False, "", "", 1, "", "", "")
                                    Else
                                        LogError(EntityRefreshNames.LocationMaster & " fail - " & ex.GetBaseException().Message, 1, False, "", "", 1, "", "", "")
                                    End If

                                    Return
                                End Try

                                ' A failed status on any page discards everything fetched so far,
                                ' so the table is only rewritten from a complete download.
                                If myResponse.IsSuccessStatusCode Then
                                    myJSON = myResponse.Content.ReadAsStringAsync().Result
                                    ''If it worked store it in the database
                                    Try
                                        If myJSON <> "" Then
                                            ' Each page is added to locationList, and the loop's
                                            ' stop test and the next $skip both depend on that
                                            ' list's size.
                                            jsonList = JsonConvert.DeserializeObject(Of List(Of ApiRecords.CodeNameCatalog))(LoadJsonArray(myJSON).ToString())

                                            If jsonList.Count > 0 Then
                                                locationList.AddRange(jsonList)
                                            Else
                                                Exit Do
                                            End If
                                        Else
                                            LogError("Location Refresh response is not valid - " & myResponse.ReasonPhrase, 1, False, "", "", 1, "", "", "")
                                            Exit Sub
                                        End If

                                    Catch ex As Exception
                                        ' A malformed page ends the refresh with no database
                                        ' changes.
                                        LogError(EntityRefreshNames.LocationMaster & " fail - " & ex.Message, 1, False, "", "", 1, "", "", "")
                                        Exit Sub
                                    End Try
                                Else
                                    'response failure
                                    LogError("Location Refresh response is not valid - " & myResponse.ReasonPhrase, 1, False, "", "", 1, "", "", "")
                                    Exit Sub 'this should exit the method
                                End If
                            Loop While locationList.Count > 0 AndAlso locationList.Count Mod PageSize = 0

                            If verbose Then
                                LogError(locationList.Count & " Locations retrieved from the internet", 4, False, "", "", 1, "", "", "")
                            End If

                            ''rebuild the DB with the values here
                            Using Trans As SqlTransaction = Conn.BeginTransaction()
                                ' Delete and truncate run inside the transaction; if later steps
                                ' fail, the rollback restores the deleted rows.
                                If doRefreshAll Then
                                    Using deleteCommand As SqlCommand = New SqlCommand(SqlStrings.LocationMaster.DeleteAll, Conn)
                                        deleteCommand.Transaction = Trans

                                        deleteCommand.ExecuteNonQuery()
                                    End Using

                                    ' A truncate failure is swallowed, because the delete has
                                    ' already emptied the table.
                                    Try
                                        Using truncateCommand As SqlCommand = New SqlCommand(SqlStrings.LocationMaster.TruncateAll, Conn)
                                            truncateCommand.Transaction = Trans

                                            truncateCommand.ExecuteNonQuery()
                                        End Using
                                    Catch ex As Exception
                                    End Try
                                End If

                                If locationList.Count > 0 Then
                                    Dim InsertString As String
                                    Dim UpdateString As String
                                    Dim CommandString As String

                                    InsertString = SqlStrings.LocationMaster.InsertFull
                                    UpdateString = SqlStrings.LocationMaster.UpdateModified

                                    ' Insert-first for a full reload, update-first for an
                                    ' incremental run; the fallbacks below switch between them as
                                    ' needed.
                                    If doRefreshAll Then
                                        CommandString = InsertString
                                    Else
                                        CommandString = UpdateString
                                    End If

                                    Using updateCommand As SqlCommand = New SqlCommand(CommandString, Conn)
                                        updateCommand.Parameters.Add("@LocationName", SqlDbType.NVarChar)
                                        updateCommand.Parameters.Add("@Company", SqlDbType.NVarChar)
                                        updateCommand.Parameters.Add("@ModifiedOn", SqlDbType.DateTime)

                                        updateCommand.Transaction = Trans

                                        Dim locationItr As Integer

                                        ' The chosen CommandText persists across records, as in
                                        ' the UOM loop, so the statement that succeeded last is
                                        ' tried first for the next location.
                                        For locationItr = 0 To locationList.Count - 1
                                            updateCommand.Parameters("@LocationName").Value = locationList(locationItr).code

                                            ' A location without a name is written with a NULL
                                            ' @Company.
                                            If locationList(locationItr).name IsNot Nothing Then
                                                updateCommand.Parameters("@Company").Value = locationList(locationItr).name
                                            Else
                                                updateCommand.Parameters("@Company").Value = DBNull.Value
                                            End If

                                            updateCommand.Parameters("@ModifiedOn").Value = locationList(locationItr).systemModifiedAt

                                            Try
                                                ' No matching row for the update means the location
                                                ' is new, so it is inserted with the same parameter
                                                ' values.
                                                If updateCommand.ExecuteNonQuery() = 0 Then
                                                    'I can't update the table - I need to insert the new values instead
                                                    updateCommand.CommandText = InsertString

                                                    updateCommand.ExecuteNonQuery()

                                                End If
                                            Catch ex As Exception
                                                ' A duplicate key on insert means the location
                                                ' already exists, so it is updated; a failure here
                                                ' rolls back the whole transaction through the outer
                                                ' catch.
                                                If ex.Message.Contains(EXCEPTION_DUPLICATE_KEY) Then
                                                    updateCommand.CommandText = UpdateString

                                                    updateCommand.ExecuteNonQuery()
                                                Else
                                                    LogError("Failed unknown exception duplicate key - " & ex.Message, 1, False, "", "", 1, "", "", "")
                                                End If
                                            End Try
                                        Next
                                    End Using
                                End If

                                ' Reached only when no exception escaped the loop; skipped records
                                ' with other errors were already logged.
                                Trans.Commit()

                                RaiseEvent updateDatabaseToShopify(EntityRefreshNames.LocationMaster, Conn)

                                If verbose Then
                                    LogError("Finished Refreshing Locations from the internet", 4, False, "", "", 1, "", "", "")
                                End If
                            End Using
                        End Using

                        ' Second notification for the same refresh, raised after the HTTP client
                        ' is disposed but before the connection closes.
                        RaiseEvent updateDatabaseToShopify(EntityRefreshNames.LocationMaster, Conn)
                    Catch ex As Exception
                        LogError("Location refresh failed - " & ex.Message, 1, False, "", "", 1, "", "", "")
                    Finally
                        ' Closes the connection on every path inside this Try, including the early
                        ' Exit Sub and Return statements.
                        Conn.Close()
                    End Try
                End If
            Catch ex As Exception
                ' Outermost catch for failures in ConnectDB or in building the filter, logged with
                ' its own message text.
                LogError("Location refresh error - " & ex.Message, 1, False, "", "", 1, "", "", "")
            End Try

            Exit Sub 'this should exit the method
        End SyncLock
    End Sub
End Class
End Namespace
