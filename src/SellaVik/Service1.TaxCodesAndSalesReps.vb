' Copies tax codes and sales reps from a paged web API into local SQL tables, with one method for
' each kind of record. Each method holds a keyed lock and opens a connection. It then picks either
' a full reload (no last-sync date, or a filter given) or an incremental pull of records modified
' after the last sync. All pages are read into memory before any table is touched, using offset
' and top query strings until a short or empty page arrives. In one transaction the method then
' empties the tables on a full reload, writes each record by update or insert with fallback,
' commits, and raises the class's update event with the open connection. Both methods depend on
' the shared AuthToken that CheckAuthToken maintains and on the PageSize member.
Imports System.Data.SqlClient
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json
Imports App.Strings
Imports App.Strings.ApiRecords

Namespace SellaVik
Partial Public Class Service1

    ''' <summary>
    ''' Pulls tax details from the taxCodes endpoint and writes them to the tax code tables. Pass
    ''' Nothing for lastSyncd to reload everything. Pass a date to fetch only records changed after
    ''' it. A non-empty filter always forces a full reload, whatever the date.
    ''' </summary>
    Public Sub RefreshTaxDetails(lastSyncd As Date?, filter As String)

        ' Locks on the object LockManager returns for TAX_CODES_LKEY, so callers that receive the
        ' same object wait here instead of interleaving their deletes and writes.
        SyncLock LockManager.GetLock(TAX_CODES_LKEY)
            ' Chosen once, this flag decides both whether the tables are emptied and which SQL
            ' command each record tries first.
            Dim deleteBeforeInsert As Boolean = False
            Dim lastSyncdFilter As String = ""
            Try

                Dim insertSQL As String
                Dim updateSQL As String
                Dim commandSQL As String

                ' A connection that comes back as Nothing is logged and ends the call before
                ' anything is fetched. Otherwise the inner Finally closes it on every later exit.
                Dim connection As SqlConnection = Utils.ConnectDB()

                If connection Is Nothing Then
                    Utils.LogError(NO_CONNECTION_KEY, 1, False, "", "", 1, "", "", "")
                    Exit Sub
                Else
                    ' Example: lastSyncd Nothing with filter "" gives a full reload with an empty
                    ' query filter. A date with filter "" gives an incremental run. A date with
                    ' filter "x" still gives a full reload, because the filter wins.
                    If Not lastSyncd.HasValue OrElse IsDBNull(lastSyncd) OrElse filter <> "" Then
                        deleteBeforeInsert = True

                        If Utils.verbose Then
                            Utils.LogError(EMPTYING_TAX_CODES_KEY, 4, False, "", "", 1, "", "", "")
                        End If
                    Else
                        ' An incremental run only asks the API for records modified after the
                        ' formatted last-sync date.
                        lastSyncdFilter = LAST_MODIFIED_AFTER & Utils.FormatDate(lastSyncd, True, False, True)
                    End If

                    ' A non-empty filter always takes the full-reload branch above, so
                    ' lastSyncdFilter is still empty here and the FILTER_START prefix is the
                    ' one appended.
                    If filter <> "" Then
                        lastSyncdFilter = lastSyncdFilter & IIf(lastSyncdFilter <> "",
                                 FILTER_AND & filter,
                                 FILTER_START & filter)
                    End If

                    Try

                        ' The endpoint path is built once here. Each pass of the page loop then
                        ' sets the paging query string through SetQueryString.
                        Dim apiSettings As ApiConnectionSettings = Utils.CreateApiConfig("taxCodes?" & lastSyncdFilter)

                        Using client As HttpClient = New HttpClient()
                            ' The three-minute limit applies to each page request on its own, not
                            ' to the whole paged download.
                            client.Timeout = TimeSpan.FromMinutes(3)

                            Dim response As HttpResponseMessage = Nothing

                            ' CheckAuthToken can leave AuthToken as Nothing. The method then
                            ' returns without logging, and the Finally below still closes the
                            ' connection.
                            CheckAuthToken(apiSettings)
                            If AuthToken Is Nothing Then
                                Exit Sub
                            End If

                            ' Headers are set once on the client and go with every page request.
                            client.DefaultRequestHeaders.Authorization = New AuthenticationHeaderValue(AUTHORIZATION_KEY, AuthToken.AccessToken)
                            client.DefaultRequestHeaders.Accept.Add(New Headers.MediaTypeWithQualityHeaderValue(JSON_KEY))

                            Dim FinalURL As Uri
                            ' taxDetails gathers every page, and its Count doubles as the offset
                            ' for the next request.
                            Dim taxDetails As List(Of TaxDetail) = New List(Of TaxDetail)

                            Dim pageBody As String
                            Dim pageItems As List(Of TaxDetail) = New List(Of TaxDetail)

                            Do
                                ' Example with a PageSize of 100: the first request uses offset 0,
                                ' and a full page moves the next offset to 100. The loop stops
                                ' once the total is not a multiple of 100, for instance 250, or
                                ' when a page comes back empty. An empty page is the way out when
                                ' the total is an exact multiple.
                                Utils.SetQueryString(apiSettings, TOP_KEY & PageSize & OFFSET_KEY & taxDetails.Count & lastSyncdFilter)
                                FinalURL = New Uri(apiSettings.getURI(""))
                                Try
                                    ' The call blocks on the result, so a failure arrives wrapped,
                                    ' with the cancellation from the 3-minute timeout as the inner
                                    ' exception. That timeout case has a log entry of its own. Any
                                    ' request failure ends the run before the tables are touched.
                                    response = (client.GetAsync(FinalURL)).Result
                                Catch e As Exception
                                    If e.Message.IndexOf("despatch") > -1 Then
                                        If e.InnerException IsNot Nothing Then
                                            If e.InnerException.Message.IndexOf("A task was canceled.") > -1 Then
                                                Utils.LogError(ERROR_TAX_DETAIL_TIMEOUT, 1, False, "", "", 1, "", "", "")
                                            End If
                                        End If
                                    Else
                                        ' GetBaseException unwraps to the innermost exception, so
                                        ' the log shows the root cause and not the wrapper.
                                        Utils.LogError(ERROR_REFRESHING_TAX_DETAILS_KEY & e.GetBaseException().Message, 1, False, "", "", 1, "", "", "")
                                    End If
                                    Exit Sub
                                End Try
                                ' A non-success status throws away any pages already read and ends
                                ' the run without writing anything.
                                If response.IsSuccessStatusCode Then
                                    pageBody = response.Content.ReadAsStringAsync().Result
                                    Try
                                        ' An empty body, or one that fails to parse, is logged and
                                        ' ends the run, as a non-success status does.
                                        If pageBody <> "" Then
                                            ' The body passes through Utils.LoadJsonArray, and the
                                            ' text of the token it returns is deserialized into
                                            ' TaxDetail records.
                                            pageItems = JsonConvert.DeserializeObject(Of List(Of TaxDetail))(Utils.LoadJsonArray(pageBody).ToString())
                                            If pageItems.Count > 0 Then
                                                taxDetails.AddRange(pageItems)
                                            Else
                                                Exit Do
                                            End If
                                        Else
                                            Utils.LogError(ERROR_REFRESHING_TAX_DETAILS_KEY & response.ReasonPhrase, 1, False, "", "", 1, "", "", "")
                                            Exit Sub
                                        End If
                                    Catch ex2 As Exception
                                        Utils.LogError(ERROR_REFRESHING_TAX_DETAILS_KEY & ex2.Message, 1, False, "", "", 1, "", "", "")
                                        Exit Sub
                                    End Try

                                Else
                                    Utils.LogError(ERROR_REFRESHING_TAX_DETAILS_KEY & response.ReasonPhrase, 1, False, "", "", 1, "", "", "")
                                    Exit Sub
                                End If
                            Loop While taxDetails.Count > 0 AndAlso taxDetails.Count Mod PageSize = 0

                            ' The logged count is the total across all pages, not the size of the
                            ' last page.
                            If Utils.verbose Then
                                Utils.LogError(taxDetails.Count & StringTable.ReadAt5148Length82(), 4, False, "", "", 1, "", "", "")
                            End If

                            ' The deletes and all writes share this transaction. If an exception
                            ' escapes before Commit, disposing the uncommitted SqlTransaction
                            ' rolls the work back.
                            Using transaction As SqlTransaction = connection.BeginTransaction()

                                If deleteBeforeInsert Then

                                    ' Runs inside the transaction, so the emptied table is never
                                    ' seen outside it before the new rows are written.
                                    Using command1 As SqlCommand = New SqlCommand(DELETE_TAX_CODES_SQL, connection)
                                        command1.Transaction = transaction
                                        command1.ExecuteNonQuery()
                                    End Using

                                    ' An exception from this second statement is caught and
                                    ' dropped, and the run goes on to write records.
                                    Try
                                        Using command2 As SqlCommand = New SqlCommand(TRUNCATE_TAX_CODES_SQL, connection)
                                            command2.Transaction = transaction
                                            command2.ExecuteNonQuery()
                                        End Using
                                    Catch ex7 As Exception
                                    End Try

                                End If

                                ' An incremental run that finds no changes skips the writes but
                                ' still commits and raises the update event.
                                If taxDetails.Count > 0 Then

                                    insertSQL = INSERT_TAX_CODE_SQL
                                    updateSQL = UPDATE_TAX_CODE_SQL

                                    ' A full reload starts each record with the insertSQL
                                    ' command, because the tables were just emptied. An
                                    ' incremental run starts with the updateSQL command.
                                    If deleteBeforeInsert Then
                                        commandSQL = insertSQL
                                    Else
                                        commandSQL = updateSQL
                                    End If

                                    ' One command object serves every record. Its parameters are
                                    ' added once and only their values change on each pass.
                                    Using command3 As SqlCommand = New SqlCommand(commandSQL, connection)
                                        command3.Parameters.Add(ID_KEY, SqlDbType.NVarChar)
                                        command3.Parameters.Add(DESCRIPTION_KEY, SqlDbType.NVarChar)
                                        command3.Parameters.Add(RATE_KEY, SqlDbType.Decimal)
                                        command3.Parameters.Add(STATUS_KEY, SqlDbType.NVarChar)
                                        command3.Parameters.Add(LAST_SYNCD_KEY, SqlDbType.DateTime)
                                        command3.Transaction = transaction

                                        For i As Integer = 0 To taxDetails.Count - 1
                                            ' Field mapping: taxJurisdictionCode goes to the ID,
                                            ' taxGroupCode to the description, taxBelowMaximum to
                                            ' the rate, and taxType to the status.
                                            command3.Parameters(ID_KEY).Value = taxDetails(i).taxJurisdictionCode
                                            command3.Parameters(DESCRIPTION_KEY).Value = taxDetails(i).taxGroupCode
                                            command3.Parameters(LAST_SYNCD_KEY).Value = taxDetails(i).systemModifiedAt
                                            ' When systemModifiedAt equals one StringTable value,
                                            ' a different StringTable value is written in its
                                            ' place.
                                            If command3.Parameters(LAST_SYNCD_KEY).Value = StringTable.ReadAt9180Length20() Then
                                                command3.Parameters(LAST_SYNCD_KEY).Value = StringTable.ReadAt56810Length20()
                                            End If
                                            command3.Parameters(RATE_KEY).Value = taxDetails(i).taxBelowMaximum
                                            ' A missing taxType is stored as DBNull, because a
                                            ' parameter whose Value is Nothing is not sent as SQL
                                            ' NULL.
                                            If taxDetails(i).taxType IsNot Nothing Then
                                                command3.Parameters(STATUS_KEY).Value = taxDetails(i).taxType
                                            Else
                                                command3.Parameters(STATUS_KEY).Value = DBNull.Value
                                            End If

                                            Try
                                                ' Zero affected rows falls back to the insertSQL
                                                ' command. A RECORD_ALREADY_EXISTS_KEY error falls
                                                ' back to the updateSQL command. CommandText
                                                ' is not reset, so the following records start with
                                                ' whichever command ran last.
                                                If command3.ExecuteNonQuery() = 0 Then
                                                    command3.CommandText = insertSQL
                                                    command3.ExecuteNonQuery()
                                                End If
                                            Catch ex5 As Exception
                                                If ex5.Message.Contains(RECORD_ALREADY_EXISTS_KEY) Then
                                                    command3.CommandText = updateSQL
                                                    command3.ExecuteNonQuery()
                                                Else
                                                    ' Any other error is logged and the loop moves on to
                                                    ' the next record, so one bad row does not stop the
                                                    ' rest.
                                                    Utils.LogError(ERROR_INSERTING_RECORD_KEY & ex5.Message, 1, False, "", "", 1, "", "", "")
                                                End If
                                            End Try

                                        Next
                                    End Using

                                End If

                                ' Handlers of the update event receive the connection while it is
                                ' still open, after the data is committed.
                                transaction.Commit()
                                RaiseEvent updateDatabaseToShopify(StringTable.ReadAt10498Length18(), connection)

                                If Utils.verbose Then
                                    Utils.LogError(REFRESHED_TAX_CODES_KEY, 4, False, "", "", 1, "", "", "")
                                End If

                            End Using

                        End Using

                        ' The event fires again here, still before Finally closes the connection,
                        ' so handlers can use it.
                        RaiseEvent updateDatabaseToShopify(StringTable.ReadAt10498Length18(), connection)

                    Catch ex6 As Exception
                        ' Catches failures from building the API settings, from the transaction
                        ' and from event handlers. The connection is still closed in Finally.
                        Utils.LogError(ERROR_REFRESHING_TAX_DETAILS & ex6.Message, 1, False, "", "", 1, "", "", "")

                    Finally
                        ' Finally also runs for every Exit Sub inside this Try, so each early
                        ' return after the connection opens closes it.
                        connection.Close()

                    End Try


                End If
            Catch ex As Exception
                ' Catches errors that happen outside the inner Try, such as a failure in
                ' ConnectDB.
                Utils.LogError(ERROR_TAX_CODES_KEY & ex.Message, 1, False, "", "", 1, "", "", "")
            End Try

        End SyncLock

    End Sub


    ''' <summary>
    ''' Works like RefreshTaxDetails, but against the users endpoint with CodeNameRecord items and
    ''' the sales rep and user tables. It has its own lock key, log keys and parameter set.
    ''' </summary>
    Public Sub RefreshSalesReps(lastSyncd As Date?, filter As String)

        ' Uses SALES_REPS_LKEY, so serialization is only among callers that receive the same lock
        ' object.
        SyncLock LockManager.GetLock(SALES_REPS_LKEY)
            Dim deleteBeforeInsert As Boolean = False
            Dim lastSyncdFilter As String = ""
            Try

                Dim insertSQL As String
                Dim updateSQL As String
                Dim commandSQL As String

                ' A connection that comes back as Nothing is logged and ends the call before any
                ' API request is made.
                Dim connection As SqlConnection = Utils.ConnectDB()

                If connection Is Nothing Then
                    Utils.LogError(NO_CONNECTION_KEY, 1, False, "", "", 1, "", "", "")
                    Exit Sub
                Else
                    ' The same rule applies: a missing date or a non-empty filter empties the
                    ' tables and reloads every record.
                    If Not lastSyncd.HasValue OrElse IsDBNull(lastSyncd) OrElse filter <> "" Then
                        deleteBeforeInsert = True

                        If Utils.verbose Then
                            Utils.LogError(EMPTYING_USERS_KEY, 4, False, "", "", 1, "", "", "")
                        End If
                    Else
                        lastSyncdFilter = LAST_MODIFIED_AFTER & Utils.FormatDate(lastSyncd, True, False, True)
                    End If


                    If filter <> "" Then
                        ' lastSyncdFilter is always empty when a filter is present, so
                        ' FILTER_START is the prefix used.
                        lastSyncdFilter = lastSyncdFilter & IIf(lastSyncdFilter <> "",
                                 FILTER_AND & filter,
                                 FILTER_START & filter)
                    End If
                    Try

                        ' Only the path differs from the tax refresh. Paging and the filter string
                        ' are built the same way.
                        Dim apiSettings As ApiConnectionSettings = Utils.CreateApiConfig("users?" & lastSyncdFilter)
                        Using client As HttpClient = New HttpClient()
                            client.Timeout = TimeSpan.FromMinutes(3)

                            Dim response As HttpResponseMessage = Nothing

                            ' A missing token ends the call silently, and the Finally below still
                            ' closes the connection.
                            CheckAuthToken(apiSettings)
                            If AuthToken Is Nothing Then
                                Exit Sub
                            End If
                            client.DefaultRequestHeaders.Authorization = New AuthenticationHeaderValue(AUTHORIZATION_KEY, AuthToken.AccessToken)
                            client.DefaultRequestHeaders.Accept.Add(New Headers.MediaTypeWithQualityHeaderValue(JSON_KEY))

                            Dim FinalURL As Uri
                            ' salesReps holds all pages, and its Count is sent as the offset of
                            ' the next page.
                            Dim salesReps As List(Of CodeNameRecord) = New List(Of CodeNameRecord)

                            Dim pageBody As String
                            Dim pageItems As List(Of CodeNameRecord) = New List(Of CodeNameRecord)

                            Do
                                ' The loop stops on an empty page, or once the running total is no
                                ' longer a whole multiple of PageSize.
                                Utils.SetQueryString(apiSettings, TOP_KEY & PageSize & OFFSET_KEY & salesReps.Count & lastSyncdFilter)
                                FinalURL = New Uri(apiSettings.getURI(""))
                                Try
                                    response = (client.GetAsync(FinalURL)).Result
                                Catch e As Exception

                                    ' Only a timeout cancellation gets
                                    ' ERROR_SALES_REPS_PAGE_TIMEOUT. Other failures log the
                                    ' innermost exception. Every failure ends the run before the
                                    ' database is touched.
                                    If e.Message.IndexOf("despatch") > -1 Then
                                        If e.InnerException IsNot Nothing Then
                                            If e.InnerException.Message.IndexOf("A task was canceled.") > -1 Then
                                                Utils.LogError(ERROR_SALES_REPS_PAGE_TIMEOUT, 1, False, "", "", 1, "", "", "")
                                            End If
                                        End If
                                    Else
                                        Utils.LogError(ERROR_REFRESHING_USERS_KEY & e.GetBaseException().Message, 1, False, "", "", 1, "", "", "")
                                    End If
                                    Exit Sub
                                End Try
                                ' A non-success status, an empty body or a parse failure each log
                                ' and return, and pages already read are discarded.
                                If response.IsSuccessStatusCode Then
                                    pageBody = response.Content.ReadAsStringAsync().Result
                                    Try
                                        If pageBody <> "" Then
                                            pageItems = JsonConvert.DeserializeObject(Of List(Of CodeNameRecord))(Utils.LoadJsonArray(pageBody).ToString())
                                            If pageItems.Count > 0 Then
                                                salesReps.AddRange(pageItems)
                                            Else
                                                Exit Do
                                            End If
                                        Else
                                            Utils.LogError(ERROR_REFRESHING_USERS_KEY & response.ReasonPhrase, 1, False, "", "", 1, "", "", "")
                                            Exit Sub
                                        End If
                                    Catch ex2 As Exception
                                        Utils.LogError(ERROR_REFRESHING_USERS_KEY & ex2.Message, 1, False, "", "", 1, "", "", "")
                                        Exit Sub
                                    End Try

                                Else
                                    Utils.LogError(ERROR_REFRESHING_USERS_KEY & response.ReasonPhrase, 1, False, "", "", 1, "", "", "")
                                    Exit Sub
                                End If
                            Loop While salesReps.Count > 0 AndAlso salesReps.Count Mod PageSize = 0

                            If Utils.verbose Then
                                Utils.LogError(salesReps.Count & StringTable.ReadAt39786Length80(), 4, False, "", "", 1, "", "", "")
                            End If

                            ' Both deletes and every write commit together, and disposal without
                            ' Commit rolls them back.
                            Using transaction As SqlTransaction = connection.BeginTransaction()

                                If deleteBeforeInsert Then

                                    ' On a full reload, DELETE_SALES_REPS_SQL runs first and
                                    ' DELETE_USERS_SQL second, both inside the transaction.
                                    Using command1 As SqlCommand = New SqlCommand(DELETE_SALES_REPS_SQL, connection)
                                        command1.Transaction = transaction
                                        command1.ExecuteNonQuery()
                                    End Using


                                    ' An exception from DELETE_USERS_SQL is caught and dropped,
                                    ' and the writes still go ahead.
                                    Try
                                        Using command2 As SqlCommand = New SqlCommand(DELETE_USERS_SQL, connection)
                                            command2.Transaction = transaction
                                            command2.ExecuteNonQuery()
                                        End Using
                                    Catch ex7 As Exception
                                    End Try

                                End If

                                If salesReps.Count > 0 Then

                                    insertSQL = INSERT_SALES_REP_SQL
                                    updateSQL = UPDATE_SALES_REP_SQL

                                    If deleteBeforeInsert Then
                                        commandSQL = insertSQL
                                    Else
                                        commandSQL = updateSQL
                                    End If

                                    ' Three parameters are added once. The third parameter's name
                                    ' comes from StringTable.DecodeStringAt438Len20, and that same
                                    ' call looks it up below, so the names match.
                                    Using command3 As SqlCommand = New SqlCommand(commandSQL, connection)
                                        command3.Parameters.Add(SYSTEM_USER_ID_KEY, SqlDbType.NVarChar)
                                        command3.Parameters.Add(EMAIL_KEY, SqlDbType.NVarChar)
                                        command3.Parameters.Add(StringTable.DecodeStringAt438Len20(), SqlDbType.DateTime)
                                        command3.Transaction = transaction

                                        For i As Integer = 0 To salesReps.Count - 1
                                            ' code goes to SYSTEM_USER_ID_KEY and name goes to
                                            ' EMAIL_KEY. A missing name is stored as DBNull.
                                            ' systemModifiedAt is passed as-is, with no value
                                            ' replacement as the tax refresh does.
                                            command3.Parameters(SYSTEM_USER_ID_KEY).Value = salesReps(i).code
                                            If salesReps(i).name IsNot Nothing Then
                                                command3.Parameters(EMAIL_KEY).Value = salesReps(i).name
                                            Else
                                                command3.Parameters(EMAIL_KEY).Value = DBNull.Value
                                            End If

                                            command3.Parameters(StringTable.DecodeStringAt438Len20()).Value = salesReps(i).systemModifiedAt

                                            Try
                                                ' With zero rows affected, the insert command runs.
                                                ' On a duplicate error, the update command runs.
                                                ' CommandText keeps whichever ran last for the next
                                                ' record.
                                                If command3.ExecuteNonQuery() = 0 Then
                                                    command3.CommandText = insertSQL
                                                    command3.ExecuteNonQuery()
                                                End If
                                            Catch ex5 As Exception
                                                If ex5.Message.Contains(RECORD_ALREADY_EXISTS_KEY) Then
                                                    command3.CommandText = updateSQL
                                                    command3.ExecuteNonQuery()
                                                Else
                                                    ' Any other write error is logged and the loop
                                                    ' carries on with the next user.
                                                    Utils.LogError(ERROR_INSERTING_USER_KEY & ex5.Message, 1, False, "", "", 1, "", "", "")
                                                End If
                                            End Try

                                        Next

                                    End Using

                                End If

                                ' The event is raised after Commit, with the open connection and a
                                ' StringTable value distinct from the tax refresh's.
                                transaction.Commit()
                                RaiseEvent updateDatabaseToShopify(StringTable.ReadAt12376Length20(), connection)


                                If Utils.verbose Then
                                    Utils.LogError(REFRESHED_SALES_REPS_KEY, 4, False, "", "", 1, "", "", "")
                                End If

                            End Using

                        End Using

                        ' The event is raised once more here, before Finally closes the
                        ' connection.
                        RaiseEvent updateDatabaseToShopify(StringTable.ReadAt12376Length20(), connection)

                    Catch ex6 As Exception
                        Utils.LogError(ERROR_REFRESHING_SALES_REPS & ex6.Message, 1, False, "", "", 1, "", "", "")

                    Finally
                        ' Closes the connection on normal completion, on errors, and on every
                        ' early Exit Sub inside the Try.
                        connection.Close()

                    End Try


                End If
            Catch ex As Exception
                ' Catches exceptions thrown outside the inner Try, such as one from ConnectDB, and
                ' logs them under the sales rep key.
                Utils.LogError(ERROR_SALES_REPS_KEY & ex.Message, 1, False, "", "", 1, "", "", "")
            End Try

        End SyncLock

    End Sub

End Class
End Namespace
