' Pulls customer price groups and sales prices from a paged web service and writes them into SQL
' Server inside one transaction per refresh. Both public methods follow the same path: open the
' database, build a filter from the last sync time and an optional extra filter, get an auth
' token, and fetch pages until a short or empty page arrives. They then clear or partly delete the
' local rows, upsert every fetched record and commit. After the commit they raise
' updateDatabaseToShopify with the table name. Each method holds its own named lock for the whole
' run, and any failure is logged, not rethrown.
Imports System.Data.SqlClient
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json
Imports App.Strings

Namespace SellaVik
Partial Public Class Service1

    ''' <summary>
    ''' Rebuilds or updates the local customer price group rows from the service. A null lastSyncd
    ''' or a non-empty filter clears the tables and reinserts everything. Otherwise only records
    ''' changed since lastSyncd are fetched and upserted. Every error path logs and returns, so
    ''' callers get no result or exception back.
    ''' </summary>
    Public Sub RefreshCustPriceGroup(ByVal lastSyncd As DateTime?, ByVal filter As String)
        ' Callers that get the same lock object run one at a time, so two refreshes of this kind
        ' cannot interleave their deletes and inserts. An Exit Sub inside the block still releases
        ' the lock.
        SyncLock LockManager.GetLock(LockNames.REFRESH_CUSTPRICEGROUP_LOCK)
            Dim completeResync As Boolean = False
            Dim url As String = ""
            Try
                Dim conn As SqlConnection
                conn = Utils.ConnectDB()
                ' A failed connection is logged and the method returns before any request is made.
                ' Because this exit comes before the inner Try, there is no connection to dispose.
                If conn Is Nothing Then
                    Utils.LogError(TEXT_APP_ERROR & ERROR_STRING_CANNOT_SAVE_TO_SQL, 1)
                    Exit Sub
                End If

                ' Any filter forces a complete resync even when lastSyncd is set. The filtered
                ' result then replaces the whole table rather than being merged into it.
                If lastSyncd Is Nothing OrElse Not lastSyncd.HasValue OrElse filter <> "" Then
                    completeResync = True
                    If Utils.verbose Then
                        Utils.LogError(TEXT_APP_INFO & INFO_STRING_CUSTPRICEGROUP_COMPLETERESYNC, 4)
                    End If
                Else
                    ' Only the incremental path adds a modified-after condition. On a complete
                    ' resync url stays empty unless a filter is appended below.
                    url = TEXT_S_MODIFIED_FIELDNAME & TEXT_GREATER_THAN & Utils.FormatDate(lastSyncd.Value, True, False, True)
                End If
                If filter <> "" Then
                    ' The prefix placed before the filter depends on whether url already holds the
                    ' modified-date condition. An incremental call therefore joins the two
                    ' conditions, and a filter-only call starts a fresh one.
                    url = url & IIf(url <> "", StringTable.DecodeStringAt5230Len10() & filter, StringTable.DecodeStringAt2192Len18() & filter)
                End If

                Try

                    Dim apiConfig As ApiRecords.ApiConnectionSettings = Utils.CreateApiConfig(URL_CUSTOMER_PRICE_GROUP & TEXT_SLASH_CHARACTER & SERVICE_AUTHORISATION & url)
                    Using client As HttpClient = New HttpClient
                        ' A whole page must come back within three minutes. A timeout throws
                        ' inside GetAsync and is handled by the catch below like any other request
                        ' failure.
                        client.Timeout = TimeSpan.FromMinutes(3)
                        Dim response As HttpResponseMessage = Nothing
                        ' CheckAuthToken is expected to set or refresh AuthToken. If it is still
                        ' Nothing, the run ends silently, and the Finally below disposes the
                        ' connection.
                        CheckAuthToken(apiConfig)
                        If AuthToken Is Nothing Then
                            Exit Sub
                        End If
                        ' The headers are set once and reused for every page request made with
                        ' this client.
                        client.DefaultRequestHeaders.Authorization = New AuthenticationHeaderValue(CONST_PARAMETER_NAME_BEARER_AUTHORISATION, AuthToken.AccessToken)
                        client.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue(CONST_PARAMETER_NAME_ODATA_TYPE))
                        Dim uri As Uri
                        Dim customerPriceGroups As New List(Of ApiRecords.PriceGroup)
                        Dim result As String
                        Dim receivedData As New List(Of ApiRecords.PriceGroup)
                        Dim ex As Exception
                        ' Records accumulate until a page leaves the total off a PageSize
                        ' multiple. With a PageSize of 100, pages of 100, 100 and 37 give 237, and
                        ' 237 Mod 100 is not zero, so the loop stops. A total of exactly 200 asks
                        ' for one more page, and that empty page leaves through Exit Do.
                        Do
                            ' The query string is rebuilt on each pass with PageSize and the count
                            ' collected so far. Each request therefore differs only in that count,
                            ' followed by the same url condition.
                            Utils.SetQueryString(apiConfig, StringTable.ReadAt59210Length94() & PageSize & StringTable.DecodeStringAt31140Len14() & customerPriceGroups.Count & url)
                            uri = New Uri(apiConfig.getURI(""))
                            Try
                                ' Result blocks until the request finishes. Any failure here is
                                ' logged and ends the run before the database is touched; the
                                ' connection-failure case has a log entry of its own.
                                response = client.GetAsync(uri).Result
                            Catch ex0 As Exception
                                ex = ex0
                                ' The connection-failure message is used only when both the outer
                                ' and the inner exception messages match. Every other failure logs
                                ' the base exception's message.
                                If ex.Message.IndexOf(EXCEPTION_BASE_UNABLE_TO_CONNECT) > -1 AndAlso ex.InnerException IsNot Nothing AndAlso ex.InnerException.Message.IndexOf(EXCEPTION_HIGHER_NO_CONNECTION) > -1 Then
                                    Utils.LogError(TEXT_APP_ERROR & ERROR_WEBSERVICE_OPTION_NO_RESYNCVS, 1)
                                Else
                                    Utils.LogError(TEXT_APP_ERROR & ERROR_STRING_WEBSERVICE_ERROR & ex.GetBaseException().Message, 1)
                                End If
                                Exit Sub
                            End Try
                            If response.IsSuccessStatusCode Then

                                ' The body is read synchronously, in the same blocking style as
                                ' the request.
                                result = response.Content.ReadAsStringAsync().Result
                                Try
                                    If result <> "" Then
                                        ' Utils.LoadJsonArray pulls out the JSON array, which is
                                        ' serialised again and deserialised as a list of price
                                        ' groups. A parse failure lands in the catch below and
                                        ' ends the run.
                                        receivedData = JsonConvert.DeserializeObject(Of List(Of ApiRecords.PriceGroup))(Utils.LoadJsonArray(result).ToString())
                                        If receivedData.Count > 0 Then
                                            customerPriceGroups.AddRange(receivedData)
                                        Else
                                            ' An empty page ends paging normally, including when
                                            ' the very first page is empty. In that case nothing
                                            ' is inserted, but a complete resync still clears the
                                            ' tables.
                                            Exit Do
                                        End If
                                    Else
                                        ' An empty body on a success status is treated as an
                                        ' error, and the run stops before the database is changed.
                                        Utils.LogError(TEXT_APP_ERROR & ERROR_STRING_WEBSERVICE_ERROR & response.ReasonPhrase, 1)
                                        Exit Sub
                                    End If
                                Catch ex1 As Exception
                                    ex = ex1
                                    Utils.LogError(TEXT_APP_ERROR & ERROR_STRING_WEBSERVICE_ERROR & ex.Message, 1)
                                    Exit Sub
                                End Try
                            Else
                                Utils.LogError(TEXT_APP_ERROR & ERROR_STRING_WEBSERVICE_ERROR & response.ReasonPhrase, 1)
                                Exit Sub
                            End If
                        Loop While (customerPriceGroups.Count > 0 AndAlso customerPriceGroups.Count Mod PageSize = 0)
                        If Utils.verbose Then
                            Utils.LogError(customerPriceGroups.Count & INFO_STRING_CUSTOMER_PRICE_GROUP, 4)
                        End If

                        ' Deletes and upserts share this transaction. If the Using block ends
                        ' without Commit, the clear and all row writes are rolled back together.
                        Using trans As SqlTransaction = conn.BeginTransaction
                            'We only delete all and resync everything if we have no lastSyncd
                            'Otherwise we just update/replace those we have updated
                            If completeResync Then
                                ' A complete resync empties the table first, so records missing
                                ' from the fetched set are removed.
                                Using delCmd As New SqlCommand(SQL_CLEAR_IW_CUSTOMERPRICEGROUP, conn)
                                    delCmd.Transaction = trans
                                    delCmd.ExecuteNonQuery()
                                End Using

                                ' A failure of the second clear is caught and the resync carries
                                ' on with the inserts.
                                Try
                                    Using delCmd2 As New SqlCommand(SQL_SP_CLEAR_AVAILABLECUSTOMERPRICEGROUPS, conn)
                                        delCmd2.Transaction = trans
                                        delCmd2.ExecuteNonQuery()
                                    End Using
                                Catch ex0 As Exception
                                    ex = ex0
                                End Try
                            End If

                            If customerPriceGroups.Count > 0 Then
                                Dim strInsCmd As String
                                Dim strUpdCmd As String
                                Dim strCmd As String
                                strInsCmd = SQL_SP_INSERT_AVAILABLECUSTOMERPRICEGROUPS
                                strUpdCmd = SQL_SP_UPDATE_AVAILABLECUSTOMERPRICEGROUPS

                                ' The first attempt is an insert after a clear and an update on an
                                ' incremental run. The fallback below covers rows that do not fit
                                ' that guess.
                                If completeResync Then
                                    strCmd = strInsCmd
                                Else
                                    strCmd = strUpdCmd
                                End If
                                Using insCmd As New SqlCommand(strCmd, conn)
                                    With insCmd
                                        .Parameters.Add(TEXT_PARAMETER_NAME_PARAM_CUSTOMERPRICEGROUPID, SqlDbType.NVarChar)
                                        .Parameters.Add(TEXT_PARAMETER_NAME_DISPLAYVALUE, SqlDbType.NVarChar)
                                        .Parameters.Add(TEXT_PARAMETER_NAME_PARAM_PUBLICVALUE, SqlDbType.Bit)
                                        .Parameters.Add(TEXT_PARAMETER_NAME_PARAM_FAVOURITE, SqlDbType.Bit)
                                        .Parameters.Add(TEXT_PARAMETER_NAME_PARAM_ISDEFAULT, SqlDbType.Bit)

                                        .Transaction = trans

                                        For i As Integer = 0 To customerPriceGroups.Count - 1
                                            ' The same five parameters are reused for every row,
                                            ' and only their values change between executions.
                                            .Parameters(TEXT_PARAMETER_NAME_PARAM_CUSTOMERPRICEGROUPID).Value = customerPriceGroups(i).code
                                            If customerPriceGroups(i).description IsNot Nothing Then
                                                .Parameters(TEXT_PARAMETER_NAME_DISPLAYVALUE).Value = customerPriceGroups(i).description
                                            Else
                                                ' A null description is sent as DBNull, because a
                                                ' parameter whose Value is Nothing counts as not
                                                ' supplied in SqlClient.
                                                .Parameters(TEXT_PARAMETER_NAME_DISPLAYVALUE).Value = DBNull.Value
                                            End If
                                            .Parameters(TEXT_PARAMETER_NAME_PARAM_PUBLICVALUE).Value = customerPriceGroups(i).posted
                                            .Parameters(TEXT_PARAMETER_NAME_PARAM_FAVOURITE).Value = customerPriceGroups(i).favourite
                                            .Parameters(TEXT_PARAMETER_NAME_PARAM_ISDEFAULT).Value = customerPriceGroups(i).isdefault

                                            Try
                                                ' Zero affected rows means the update found no row,
                                                ' so an insert is tried. CommandText is not reset
                                                ' afterwards. Every later row in this loop tries the
                                                ' insert first, and the last switched command stays
                                                ' in force.
                                                If .ExecuteNonQuery() = 0 Then
                                                    .CommandText = strInsCmd
                                                    .ExecuteNonQuery()
                                                End If
                                            Catch ex0 As Exception
                                                ex = ex0
                                                ' A duplicate-key insert is retried as an update,
                                                ' and that command then stays in force for the
                                                ' following rows. An exception from this retry is
                                                ' not caught here. It reaches the outer catch, and
                                                ' the transaction is rolled back.
                                                If ex.Message.Contains(CONST_ERROR_STRING_VIOLATION_OF_PRIMARY_KEY) Then
                                                    .CommandText = strUpdCmd
                                                    .ExecuteNonQuery()
                                                Else
                                                    ' Any other database error is logged and only that
                                                    ' row is skipped. The loop goes on and the rows
                                                    ' written so far are still committed.
                                                    Utils.LogError(TEXT_APP_ERROR & ERROR_STRING_DB_ERROR & ex.Message, 1)
                                                End If
                                            End Try
                                        Next
                                    End With
                                End Using
                            End If
                            ' The event is raised only after Commit, so handlers that read through
                            ' conn see the committed rows.
                            trans.Commit()
                            RaiseEvent updateDatabaseToShopify(StringTable.ReadAt6248Length24(), conn)
                            If Utils.verbose Then
                                Utils.LogError(TEXT_APP_INFO & INFO_STRING_COMMIT_CUSTPRICEGROUP, 4)
                            End If
                        End Using
                    End Using
                    ' This second raise happens after the client and transaction are disposed. It
                    ' is reached only when no earlier step exited or threw.
                    RaiseEvent updateDatabaseToShopify(StringTable.ReadAt6248Length24(), conn)
                Catch ex As Exception
                    ' Failures after the connection opens, including a retried update that throws,
                    ' are logged as warnings. The Finally still disposes the connection.
                    Utils.LogError(TEXT_APP_WARNING & WARNING_STRING_UNABLE_TO_REFRESH_CUSTPRICEGROUP & ex.Message, 1)
                Finally
                    ' The connection is disposed on every path past the null check, including each
                    ' Exit Sub inside the inner Try.
                    conn.Dispose()
                End Try
            Catch ex As Exception
                ' This outer catch handles exceptions from Utils.ConnectDB itself, before any
                ' connection exists to dispose.
                Utils.LogError(TEXT_APP_ERROR & ERROR_STRING_UNABLE_TO_REFRESH_CUSTPRICEGROUP & ex.Message, 1)
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' Refreshes sales prices with the same fetch, transaction and upsert pattern as
    ''' RefreshCustPriceGroup. A complete resync is limited by GetStartDate. An incremental run
    ''' deletes the fetched current prices by key and drops future-dated ones before upserting. The
    ''' remaining records are then inserted or updated.
    ''' </summary>
    Public Sub RefreshSalesPrices(ByVal lastSyncd As DateTime?, ByVal filter As String)
        SyncLock LockManager.GetLock(LockNames.REFRESH_SALESPRICE_LOCK)
            Dim completeResync As Boolean = False
            ' url starts from TEXT_MODIFIED_URL, and AddURLValue adds the date condition to it.
            Dim url As String = TEXT_MODIFIED_URL

            Try
                Dim conn As SqlConnection
                conn = Utils.ConnectDB()
                If conn Is Nothing Then
                    Utils.LogError(TEXT_APP_ERROR & ERROR_STRING_CANNOT_SAVE_TO_SQL, 1)
                    Exit Sub
                End If

                If lastSyncd Is Nothing OrElse Not lastSyncd.HasValue OrElse filter <> "" Then
                    completeResync = True
                    If Utils.verbose Then
                        Utils.LogError(TEXT_APP_INFO & INFO_STRING_SALESPRICE_COMPLETERESYNC, 4)
                    End If
                    ' A complete resync still filters by date, using GetStartDate rather than
                    ' lastSyncd. The extra URL_JOIN_AND_CHARACTER argument lets a following
                    ' condition be joined to it.
                    url = AddURLValue(url, URL_FILTER, Utils.FormatDate(GetStartDate, False, False, True), URL_JOIN_AND_CHARACTER)
                Else
                    ' The incremental path formats lastSyncd with the same flags as the price
                    ' group refresh.
                    url = AddURLValue(url, URL_FILTER, Utils.FormatDate(lastSyncd.Value, True, False, True))
                End If
                If filter <> "" Then
                    url = url & IIf(url <> "", StringTable.DecodeStringAt5230Len10() & filter, StringTable.DecodeStringAt2192Len18() & filter)
                End If

                Try

                    Dim apiConfig As ApiRecords.ApiConnectionSettings = Utils.CreateApiConfig(URL_SALES_PRICE & TEXT_SLASH_CHARACTER & SERVICE_AUTHORISATION & url)
                    Using client As HttpClient = New HttpClient
                        client.Timeout = TimeSpan.FromMinutes(3)
                        Dim response As HttpResponseMessage = Nothing
                        CheckAuthToken(apiConfig)
                        If AuthToken Is Nothing Then
                            Exit Sub
                        End If
                        client.DefaultRequestHeaders.Authorization = New AuthenticationHeaderValue(CONST_PARAMETER_NAME_BEARER_AUTHORISATION, AuthToken.AccessToken)
                        client.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue(CONST_PARAMETER_NAME_ODATA_TYPE))
                        Dim uri As Uri
                        Dim salesPrices As New List(Of ApiRecords.PurchasePrice)
                        Dim result As String
                        Dim receivedData As New List(Of ApiRecords.PurchasePrice)
                        Dim ex As Exception
                        Do
                            ' The paging query uses its own leading string but the same PageSize
                            ' and running count as the price group loop.
                            Utils.SetQueryString(apiConfig, StringTable.ReadAt54868Length84() & PageSize & StringTable.DecodeStringAt31140Len14() & salesPrices.Count & url)
                            uri = New Uri(apiConfig.getURI(""))
                            Try
                                ' Result blocks until the request finishes. Any failure here is
                                ' logged and ends the run before the database is touched; the
                                ' connection-failure case has a log entry of its own.
                                response = client.GetAsync(uri).Result
                            Catch ex0 As Exception
                                ex = ex0
                                If ex.Message.IndexOf(EXCEPTION_BASE_UNABLE_TO_CONNECT) > -1 AndAlso ex.InnerException IsNot Nothing AndAlso ex.InnerException.Message.IndexOf(EXCEPTION_HIGHER_NO_CONNECTION) > -1 Then
                                    Utils.LogError(TEXT_APP_ERROR & ERROR_WEBSERVICE_OPTION_NO_RESYNCVS, 1)
                                Else
                                    Utils.LogError(TEXT_APP_ERROR & ERROR_STRING_WEBSERVICE_ERROR & ex.GetBaseException().Message, 1)
                                End If
                                Exit Sub
                            End Try
                            If response.IsSuccessStatusCode Then

                                result = response.Content.ReadAsStringAsync().Result
                                Try
                                    If result <> "" Then
                                        ' Records are deserialised as PurchasePrice, and that type
                                        ' holds the sales price fields used below.
                                        receivedData = JsonConvert.DeserializeObject(Of List(Of ApiRecords.PurchasePrice))(Utils.LoadJsonArray(result).ToString())
                                        If receivedData.Count > 0 Then
                                            salesPrices.AddRange(receivedData)
                                        Else
                                            Exit Do
                                        End If
                                    Else
                                        Utils.LogError(TEXT_APP_ERROR & ERROR_STRING_WEBSERVICE_ERROR & response.ReasonPhrase, 1)
                                        Exit Sub
                                    End If
                                Catch ex1 As Exception
                                    ex = ex1
                                    Utils.LogError(TEXT_APP_ERROR & ERROR_STRING_WEBSERVICE_ERROR & ex.Message, 1)
                                    Exit Sub
                                End Try
                            Else
                                Utils.LogError(TEXT_APP_ERROR & ERROR_STRING_WEBSERVICE_ERROR & response.ReasonPhrase, 1)
                                Exit Sub
                            End If
                        Loop While (salesPrices.Count > 0 AndAlso salesPrices.Count Mod PageSize = 0)
                        If Utils.verbose Then
                            Utils.LogError(salesPrices.Count & INFO_STRING_SALES_PRICINGS, 4)
                        End If

                        ' The clear or key deletes and the upserts are committed or rolled back as
                        ' one unit.
                        Using trans As SqlTransaction = conn.BeginTransaction
                            'We only delete all and resync everything if we have no lastSyncd
                            'Otherwise we just update/replace those we have updated
                            If completeResync Then

                                ' A complete resync removes all sales pricing rows before
                                ' reinserting the fetched set.
                                Using delCmd As New SqlCommand(SQL_CLEAR_IW_SALESPRICING, conn)
                                    delCmd.Transaction = trans
                                    delCmd.ExecuteNonQuery()
                                End Using
                                Try
                                    ' As in the price group refresh, a failure of this second
                                    ' clear is caught and the resync continues.
                                    Using delCmd2 As New SqlCommand(StringTable.ReadAt52408Length180(), conn)
                                        delCmd2.Transaction = trans
                                        delCmd2.ExecuteNonQuery()
                                    End Using
                                Catch ex0 As Exception
                                    ex = ex0
                                End Try
                            Else
                                ' currentPrices is taken from the full list before RemoveAll
                                ' runs. The delete pass therefore sees every record matching
                                ' currentPricing, even one also matched by futurePricing.
                                Dim currentPrices As List(Of ApiRecords.PurchasePrice)
                                currentPrices = salesPrices.FindAll(AddressOf ApiRecords.PurchasePrice.currentPricing)
                                ' Records matched by futurePricing are dropped here and are never
                                ' upserted on an incremental run.
                                salesPrices.RemoveAll(AddressOf ApiRecords.PurchasePrice.futurePricing)

                                ' Each current price's existing row is deleted by its key before
                                ' the upsert pass. The delete does not check how many rows it
                                ' removed, so a record with no stored row passes through
                                ' unchanged.
                                Using deleteCmd As New SqlCommand(SQL_CLEAR_SALESPRICE, conn)
                                    deleteCmd.Transaction = trans
                                    With deleteCmd
                                        .Parameters.Add(TEXT_PARAMETER_NAME_PARAM_ARTICLE, SqlDbType.NVarChar)
                                        .Parameters.Add(TEXT_PARAMETER_NAME_PARAM_SELLINGUNIT, SqlDbType.Decimal)
                                        .Parameters.Add(TEXT_PARAMETER_NAME_PARAM_VALIDFROMDATE, SqlDbType.NVarChar)
                                        .Parameters.Add(TEXT_PARAMETER_NAME_PARAM_ACCOUNTNUM, SqlDbType.NVarChar)
                                        .Parameters.Add(TEXT_PARAMETER_NAME_PARAM_CURRENCY, SqlDbType.NVarChar)
                                        .Parameters.Add(TEXT_PARAMETER_NAME_PARAM_PRICEUNIT, SqlDbType.NVarChar)
                                        .Parameters.Add(TEXT_PARAMETER_NAME_PARAM_UNITID, SqlDbType.NVarChar)

                                        For i As Integer = 0 To currentPrices.Count - 1

                                            ' The key is the product, start date, minimum
                                            ' quantity, source, currency, variant code and unit.
                                            ' The variant code is bound to the price unit
                                            ' parameter here.
                                            .Parameters(TEXT_PARAMETER_NAME_PARAM_ARTICLE).Value = currentPrices(i).productNo
                                            .Parameters(TEXT_PARAMETER_NAME_PARAM_VALIDFROMDATE).Value = currentPrices(i).startingDate
                                            .Parameters(TEXT_PARAMETER_NAME_PARAM_SELLINGUNIT).Value = currentPrices(i).minimumQuantity
                                            .Parameters(TEXT_PARAMETER_NAME_PARAM_ACCOUNTNUM).Value = currentPrices(i).sourceNo
                                            .Parameters(TEXT_PARAMETER_NAME_PARAM_CURRENCY).Value = currentPrices(i).currencyCode
                                            .Parameters(TEXT_PARAMETER_NAME_PARAM_PRICEUNIT).Value = currentPrices(i).variantCode
                                            .Parameters(TEXT_PARAMETER_NAME_PARAM_UNITID).Value = currentPrices(i).unitOfMeasureCode
                                            deleteCmd.ExecuteNonQuery()
                                        Next
                                    End With
                                End Using
                            End If
                            ' After an incremental run this list holds only records that
                            ' futurePricing did not match. On a complete resync it holds
                            ' everything fetched.
                            If salesPrices.Count > 0 Then
                                Dim strInsCmd As String
                                Dim strUpdCmd As String
                                Dim strCmd As String
                                strInsCmd = SQL_SP_INSERT_SALESPRICE
                                strUpdCmd = SQL_SP_UPDATE_SALESPRICE

                                If completeResync Then
                                    strCmd = strInsCmd
                                Else
                                    strCmd = strUpdCmd
                                End If
                                Using insCmd As New SqlCommand(strCmd, conn)
                                    With insCmd
                                        .Parameters.Add(TEXT_PARAMETER_NAME_PARAM_ARTICLE, SqlDbType.NVarChar)
                                        .Parameters.Add(TEXT_PARAMETER_NAME_PARAM_VALIDFROMDATE, SqlDbType.NVarChar)
                                        .Parameters.Add(TEXT_PARAMETER_NAME_PARAM_PRICE, SqlDbType.Decimal)
                                        .Parameters.Add(TEXT_PARAMETER_NAME_PARAM_VALIDFROMTIME, SqlDbType.DateTime)
                                        .Parameters.Add(TEXT_PARAMETER_NAME_PARAM_NOTE, SqlDbType.NVarChar)
                                        .Parameters.Add(TEXT_PARAMETER_NAME_PARAM_MODIFIED, SqlDbType.DateTime)
                                        .Parameters.Add(TEXT_PARAMETER_NAME_PARAM_CREATED, SqlDbType.DateTime)
                                        .Parameters.Add(TEXT_PARAMETER_NAME_PARAM_IMPORTED, SqlDbType.Bit)
                                        .Parameters.Add(TEXT_PARAMETER_NAME_PARAM_EXPORTED, SqlDbType.Bit)
                                        .Parameters.Add(TEXT_PARAMETER_NAME_PARAM_ACCOUNTNUM, SqlDbType.NVarChar)
                                        .Parameters.Add(TEXT_PARAMETER_NAME_PARAM_SELLINGUNIT, SqlDbType.Decimal)
                                        .Parameters.Add(TEXT_PARAMETER_NAME_PARAM_CURRENCY, SqlDbType.NVarChar)
                                        .Parameters.Add(TEXT_PARAMETER_NAME_PARAM_UNITID, SqlDbType.NVarChar)
                                        .Parameters.Add(TEXT_PARAMETER_NAME_PARAM_FAVOURITE, SqlDbType.Bit)
                                        .Parameters.Add(TEXT_PARAMETER_NAME_PARAM_EXTERNALITEMID, SqlDbType.NVarChar)

                                        .Transaction = trans

                                        For i As Integer = 0 To salesPrices.Count - 1
                                            ' startingDate feeds both the valid-from date
                                            ' parameter and the valid-from time parameter.
                                            .Parameters(TEXT_PARAMETER_NAME_PARAM_VALIDFROMDATE).Value = salesPrices(i).startingDate
                                            .Parameters(TEXT_PARAMETER_NAME_PARAM_ARTICLE).Value = salesPrices(i).productNo
                                            .Parameters(TEXT_PARAMETER_NAME_PARAM_PRICE).Value = salesPrices(i).unitPrice
                                            .Parameters(TEXT_PARAMETER_NAME_PARAM_VALIDFROMTIME).Value = salesPrices(i).startingDate
                                            ' The variant code is stored in the note parameter on
                                            ' insert and update, while the delete pass binds it to
                                            ' the price unit.
                                            .Parameters(TEXT_PARAMETER_NAME_PARAM_NOTE).Value = salesPrices(i).variantCode

                                            ' A modified time equal to CONST_DATE_1970_1_1 is
                                            ' replaced with CONST_MINIMUM_SQL_DATE. Any other
                                            ' value is written as received.
                                            If salesPrices(i).systemModifiedAt = CDate(CONST_DATE_1970_1_1) Then
                                                .Parameters(TEXT_PARAMETER_NAME_PARAM_MODIFIED).Value = CONST_MINIMUM_SQL_DATE
                                            Else
                                                .Parameters(TEXT_PARAMETER_NAME_PARAM_MODIFIED).Value = salesPrices(i).systemModifiedAt
                                            End If
                                            If salesPrices(i).created = CDate(CONST_DATE_1970_1_1) Then
                                                ' A created time equal to the same 1970 constant is
                                                ' replaced with a value from the string table rather
                                                ' than written as received.
                                                .Parameters(TEXT_PARAMETER_NAME_PARAM_CREATED).Value = StringTable.DecodeStringAt38196Len20()
                                            Else
                                                .Parameters(TEXT_PARAMETER_NAME_PARAM_CREATED).Value = salesPrices(i).created
                                            End If
                                            .Parameters(TEXT_PARAMETER_NAME_PARAM_IMPORTED).Value = salesPrices(i).imported
                                            .Parameters(TEXT_PARAMETER_NAME_PARAM_EXPORTED).Value = salesPrices(i).exported
                                            .Parameters(TEXT_PARAMETER_NAME_PARAM_FAVOURITE).Value = salesPrices(i).favourite
                                            .Parameters(TEXT_PARAMETER_NAME_PARAM_ACCOUNTNUM).Value = salesPrices(i).sourceNo
                                            .Parameters(TEXT_PARAMETER_NAME_PARAM_SELLINGUNIT).Value = salesPrices(i).minimumQuantity
                                            .Parameters(TEXT_PARAMETER_NAME_PARAM_CURRENCY).Value = salesPrices(i).currencyCode
                                            .Parameters(TEXT_PARAMETER_NAME_PARAM_UNITID).Value = salesPrices(i).unitOfMeasureCode
                                            .Parameters(TEXT_PARAMETER_NAME_PARAM_EXTERNALITEMID).Value = salesPrices(i).externalitemid

                                            Try
                                                ' The same update-or-insert fallback applies here,
                                                ' and the switched CommandText carries over to the
                                                ' following rows.
                                                If .ExecuteNonQuery() = 0 Then
                                                    .CommandText = strInsCmd
                                                    .ExecuteNonQuery()
                                                End If
                                            Catch ex0 As Exception
                                                ex = ex0
                                                ' A duplicate-key insert switches to the update
                                                ' command. An exception from that retry goes to the
                                                ' outer catch and rolls the transaction back.
                                                If ex.Message.Contains(CONST_ERROR_STRING_VIOLATION_OF_PRIMARY_KEY) Then
                                                    .CommandText = strUpdCmd
                                                    .ExecuteNonQuery()
                                                Else
                                                    Utils.LogError(TEXT_APP_ERROR & ERROR_STRING_DB_ERROR & ex.Message, 1)
                                                End If
                                            End Try
                                        Next
                                    End With
                                End Using
                            End If
                            ' The sales pricing table event is raised only after Commit has
                            ' succeeded.
                            trans.Commit()
                            RaiseEvent updateDatabaseToShopify(TABLE_CONST_SALESPRICINGS, conn)
                            If Utils.verbose Then
                                Utils.LogError(TEXT_APP_INFO & INFO_STRING_COMMIT_SALES_PRICING, 4)
                            End If
                        End Using
                    End Using
                    ' This raise follows disposal of the client and transaction, and it is skipped
                    ' on every early exit.
                    RaiseEvent updateDatabaseToShopify(TABLE_CONST_SALESPRICINGS, conn)
                Catch ex As Exception
                    ' Failures after the connection opens are logged as warnings, and the Finally
                    ' disposes the connection.
                    Utils.LogError(TEXT_APP_WARNING & WARNING_STRING_UNABLE_TO_REFRESH_SALES_PRICE & ex.Message, 1)
                Finally
                    ' Disposal runs on every path past the null-connection check.
                    conn.Dispose()
                End Try
            Catch ex As Exception
                ' This outer catch handles exceptions thrown while the connection is being opened.
                Utils.LogError(TEXT_APP_ERROR & ERROR_STRING_UNABLE_TO_REFRESH_SALES_PRICING & ex.Message, 1)
            End Try
        End SyncLock
    End Sub

End Class
End Namespace
