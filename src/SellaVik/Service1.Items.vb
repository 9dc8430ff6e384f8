' Pulls item records and then stock-list records from a paged HTTP API and writes both into SQL
' Server, in two phases that share one connection opened at the start. Each phase fetches every
' page into memory first, then writes the rows inside its own transaction, trying an insert or an
' update per row and switching statements when the first one affects no row or fails with a
' recognised message. Refresh mode is chosen when there is no last-sync date or a filter is given.
' In that mode the item phase first runs two preparatory statements and each row starts with the
' insert statement; otherwise the date limits both fetches and each row starts with the update
' statement. The item transaction is committed and updateDatabaseToShopify is raised before the
' stock-list phase starts, so a later failure does not undo the items.
Imports System.Data.SqlClient
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json
Imports SellaVik.Utils
Imports App.Strings

Namespace SellaVik
Partial Public Class Service1

    ''' <summary>
    ''' Runs entirely under the lock from LockManager, so calls in this process that get the same
    ''' lock object wait for one another. Any early Return inside the inner Try still passes through
    ''' its Finally, so the connection is closed on every path after it has been opened.
    ''' </summary>
    Public Sub RefreshItems(lastSyncd As Date?, filter As String)

        'RACE CONDITION!!! need to avoid two instances of this proc running at same time
        SyncLock LockManager.GetLock(StringTable.DecodeSlice46924Len24())
            ' This outer Try catches what the inner one cannot, such as an exception thrown by
            ' ConnectDB itself or by the Finally's Close.
            Try
                Dim conn As SqlConnection
                ' The connection is shared by both phases and by the updateDatabaseToShopify
                ' handlers, which receive it as an argument.
                conn = ConnectDB()
                If conn Is Nothing Then
                    ' With no connection there is nothing to close, so the method logs and leaves
                    ' before the inner Try and its Finally.
                    LogError(StringTable.DecodeStringAt46684Len66(), 1, False, "", "", 1, "", "", "")
                    Return
                End If

                ' isRefresh later decides which statement each row tries first and whether the
                ' preparatory statements run; the two where clauses are built separately because
                ' the stock-list query uses its own prefix.
                Dim isRefresh As Boolean = False
                Dim whereClause As String = ""
                Dim whereClauseStockLists As String = ""
                ' Example: lastSyncd set and filter empty gives incremental mode with date-limited
                ' clauses; lastSyncd set and filter non-empty still gives refresh mode, so both
                ' clauses stay empty here and only the filter is added below.
                If lastSyncd Is Nothing OrElse IsDBNull(lastSyncd) OrElse filter <> "" Then
                    isRefresh = True
                    If verbose Then LogError(StringTable.DecodeSlice11246Len86(), 4, False, "", "", 1, "", "", "")
                Else
                    ' Both clauses embed the same formatted last-sync date, so the two fetches
                    ' cover the same time window.
                    whereClause = StringTable.DecodeStringAt42552Len66() & FormatDate(lastSyncd, True, False, True)
                    whereClauseStockLists = StringTable.DecodeStringAt15992Len58() & FormatDate(lastSyncd, True, False, True)
                End If
                If filter <> "" Then
                    ' When the clause is still empty the filter gets the second prefix, which
                    ' starts a clause; otherwise the first prefix joins it onto the date condition
                    ' already there.
                    whereClause &= IIf(whereClause <> "", StringTable.DecodeStringAt5230Len10() & filter, StringTable.DecodeStringAt2192Len18() & filter)
                    whereClauseStockLists &= IIf(whereClauseStockLists <> "", StringTable.DecodeStringAt5230Len10() & filter, StringTable.DecodeStringAt2192Len18() & filter)
                End If

                Try
                    Dim commandSQL As String
                    Dim insertSQL As String
                    Dim updateSQL As String

                    'create the API settings
                    Dim apiSettings As ApiRecords.ApiConnectionSettings = CreateApiConfig(StringTable.DecodeSlice8030Len208() & whereClause)

                    Using client As New HttpClient()
                        ' The three-minute timeout applies to each page request separately, not to
                        ' the whole paging loop.
                        client.Timeout = TimeSpan.FromMinutes(3)
                        ' response is reassigned on every page; it only stays Nothing if GetAsync
                        ' throws, and that path returns before it is read.
                        Dim response As HttpResponseMessage = Nothing

                        ' CheckAuthToken is expected to set AuthToken. If it stays Nothing,
                        ' the run ends before any write and the Finally closes the connection.
                        CheckAuthToken(apiSettings)
                        If AuthToken Is Nothing Then Return

                        ' The token is read after CheckAuthToken so the header carries the value
                        ' it just checked; it is set once and reused by every page request from
                        ' this client.
                        client.DefaultRequestHeaders.Authorization = New AuthenticationHeaderValue(StringTable.DecodeStringAt22456Len12(), AuthToken.AccessToken)
                        ' Added to the default headers, so each GetAsync in the loop sends the
                        ' same Accept value.
                        client.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue(StringTable.DecodeStringAt35654Len32()))

                        ' items accumulates every page; its Count also serves as the offset for
                        ' the next page request.
                        Dim items As New List(Of ApiRecords.Item)
                        Dim itemPage As New List(Of ApiRecords.Item)
                        Dim body As String
                        ' Paging example with PageSize 500: pages of 500, 500 and 120 give totals
                        ' 500, 1000 and 1120; 1120 Mod 500 is 120, so the loop stops. If the last
                        ' full page is followed by an empty one, the Exit Do below ends it
                        ' instead.
                        Do
                            ' The page query carries the page size and the number of rows read
                            ' so far.
                            SetQueryString(apiSettings, StringTable.DecodeSlice8030Len220() & PageSize & StringTable.DecodeStringAt31140Len14() & items.Count & whereClause)
                            ' The Uri must be built after SetQueryString, since the query string
                            ' changes on every pass through the loop.
                            Dim tempUri As New Uri(apiSettings.getURI(""))

                            Try
                                ' Result blocks this thread until the response arrives, and the
                                ' lock taken by this method is held for the whole wait.
                                response = client.GetAsync(tempUri).Result
                            Catch ex As Exception
                                ' GetAsync(...).Result wraps failures in an AggregateException, so
                                ' the message and the inner exception are checked together. This
                                ' combination has a log entry of its own; any other request
                                ' failure is logged with its reason.
                                If ex.Message.IndexOf(StringTable.DecodeStringAt30570Len54()) > -1 AndAlso ex.InnerException IsNot Nothing AndAlso ex.InnerException.Message.IndexOf(StringTable.DecodeStringAt28886Len38()) > -1 Then
                                    ' Either branch returns without touching the database, so a
                                    ' failed request discards any pages already read.
                                    LogError(StringTable.DecodeSlice50616Len96(), 1, False, "", "", 1, "", "", "")
                                Else
                                    ' GetBaseException yields the innermost exception, so the
                                    ' logged text is the underlying cause rather than the
                                    ' aggregate wrapper.
                                    LogError(StringTable.DecodeSlice56760Len22() & ex.GetBaseException().Message, 1, False, "", "", 1, "", "", "")
                                End If
                                Return
                            End Try

                            'get the result from the Async GetAsync call
                            If response.IsSuccessStatusCode Then
                                ' The body is read synchronously as well, so one page is fully in
                                ' memory before it is parsed.
                                body = response.Content.ReadAsStringAsync().Result
                                Try
                                    If body <> "" Then
                                        ' Only the array that LoadJsonArray extracts from the body
                                        ' is deserialized, so any other content of the body is
                                        ' ignored here.
                                        itemPage = JsonConvert.DeserializeObject(Of List(Of ApiRecords.Item))(LoadJsonArray(body).ToString())

                                        ' A page with rows is appended; the loop condition then
                                        ' decides from the running total whether another page is
                                        ' asked for.
                                        If itemPage.Count > 0 Then
                                            items.AddRange(itemPage)
                                        Else
                                            ' Unlike the empty-body and parse-error paths, this
                                            ' exit keeps the rows gathered so far and goes on to
                                            ' write them.
                                            Exit Do                 'return empty if unexpected body
                                        End If
                                    Else
                                        ' A success status with an empty body is treated as a
                                        ' failure: it is logged with the reason phrase and the run
                                        ' ends before any database write.
                                        LogError(StringTable.DecodeSlice58214Len22() & response.ReasonPhrase, 1, False, "", "", 1, "", "", "")
                                        Return
                                    End If
                                Catch ex As Exception
                                    ' A body that fails to parse is logged and, like an empty body,
                                    ' ends the run before any database write.
                                    LogError(StringTable.DecodeSlice56760Len22() & ex.Message, 1, False, "", "", 1, "", "", "")
                                    ' Returning here leaves the lock, and the outer Finally closes
                                    ' the connection.
                                    Return
                                End Try
                            Else
                                ' A non-success status also ends the whole run, so the stock-list
                                ' phase does not start either.
                                LogError(StringTable.DecodeSlice58214Len22() & response.ReasonPhrase, 1, False, "", "", 1, "", "", "")
                                Return
                            End If
                        Loop While items.Count > 0 AndAlso items.Count Mod PageSize = 0           'nothing returned or last batch returned less than 500 - DONE calling the service!

                        ' Verbose progress entries are logged at level 4, while failures use level
                        ' 1.
                        If verbose Then LogError(items.Count & StringTable.DecodeSlice55232Len72(), 4, False, "", "", 1, "", "", "")

                        ' Everything written for items, including the refresh statements, happens
                        ' in this one transaction and becomes visible only at the Commit below.
                        Using tran As SqlTransaction = conn.BeginTransaction()
                            ' The refresh statements run even when the fetch returned no items,
                            ' and the transaction is still committed.
                            If isRefresh Then
                                Using command1 As New SqlCommand(StringTable.DecodeSlice54194Len46(), conn)
                                    ' A command on a connection with an open local transaction
                                    ' must be enlisted in it, or ADO.NET refuses to execute it.
                                    command1.Transaction = tran
                                    command1.ExecuteNonQuery()
                                End Using

                                Try
                                    ' Any exception from this second statement is caught and
                                    ' dropped, so the run continues with the same transaction.
                                    Using command2 As New SqlCommand(StringTable.DecodeSlice15238Len176(), conn)
                                        command2.Transaction = tran
                                        command2.ExecuteNonQuery()
                                    End Using
                                Catch ex As Exception
                                End Try
                            End If

                            ' In refresh mode the first statement tried is insertSQL,
                            ' otherwise updateSQL. The 0-row and error branches below decide
                            ' what runs after it.
                            If items.Count > 0 Then
                                ' Both statements share the parameter set added below, which is
                                ' what lets one command object switch between them by changing
                                ' only CommandText.
                                insertSQL = StringTable.DecodeSlice47906Len1618()
                                updateSQL = StringTable.DecodeSlice6488Len1542()
                                If isRefresh Then
                                    ' Example: a first full load (no last-sync date) tries the
                                    ' insert for each row first, while a run with a date tries the
                                    ' update first.
                                    commandSQL = insertSQL
                                Else
                                    commandSQL = updateSQL
                                End If

                                ' The parameters are declared once and only their values change
                                ' per row, so every parameter is given a value on each pass and
                                ' none carries over from the previous item.
                                Using upsertCommand As New SqlCommand(commandSQL, conn)
                                    upsertCommand.Parameters.Add(StringTable.DecodeSlice8014Len16(), SqlDbType.NVarChar)
                                    upsertCommand.Parameters.Add(StringTable.DecodeSlice6546Len14(), SqlDbType.NVarChar)
                                    upsertCommand.Parameters.Add(StringTable.DecodeSlice6390Len26(), SqlDbType.NVarChar)
                                    upsertCommand.Parameters.Add(StringTable.ReadAt5136Length12(), SqlDbType.NVarChar)
                                    upsertCommand.Parameters.Add(StringTable.ReadAt4286Length20(), SqlDbType.Decimal)
                                    upsertCommand.Parameters.Add(StringTable.DecodeSlice4286Len22(), SqlDbType.Decimal)
                                    upsertCommand.Parameters.Add(StringTable.DecodeSlice6790Len16(), SqlDbType.NVarChar)
                                    upsertCommand.Parameters.Add(StringTable.DecodeSlice3474Len24(), SqlDbType.NVarChar)
                                    upsertCommand.Parameters.Add(StringTable.DecodeStringAt620Len14(), SqlDbType.Decimal)
                                    upsertCommand.Parameters.Add(StringTable.DecodeSlice2144Len16(), SqlDbType.NVarChar)
                                    upsertCommand.Parameters.Add(StringTable.DecodeSlice1736Len12(), SqlDbType.NVarChar)
                                    upsertCommand.Parameters.Add(StringTable.DecodeStringAt756Len10(), SqlDbType.NVarChar)
                                    upsertCommand.Parameters.Add(StringTable.DecodeSlice7024Len10(), SqlDbType.NVarChar)
                                    upsertCommand.Parameters.Add(StringTable.DecodeSlice7060Len18(), SqlDbType.Decimal)
                                    upsertCommand.Parameters.Add(StringTable.DecodeStringAt7102Len16(), SqlDbType.NVarChar)
                                    upsertCommand.Parameters.Add(StringTable.DecodeStringAt438Len20(), SqlDbType.DateTime)
                                    upsertCommand.Parameters.Add(StringTable.DecodeStringAt7250Len12(), SqlDbType.NVarChar)
                                    upsertCommand.Parameters.Add(StringTable.DecodeSlice7296Len12(), SqlDbType.NVarChar)
                                    upsertCommand.Parameters.Add(StringTable.DecodeSlice7334Len18(), SqlDbType.NVarChar)
                                    upsertCommand.Parameters.Add(StringTable.DecodeSlice7382Len22(), SqlDbType.NVarChar)
                                    upsertCommand.Parameters.Add(StringTable.DecodeSlice7422Len10(), SqlDbType.Decimal)
                                    upsertCommand.Parameters.Add(StringTable.DecodeSlice7460Len20(), SqlDbType.Decimal)
                                    upsertCommand.Parameters.Add(StringTable.DecodeSlice7512Len16(), SqlDbType.Decimal)
                                    upsertCommand.Parameters.Add(StringTable.DecodeSlice7560Len14(), SqlDbType.Decimal)
                                    upsertCommand.Parameters.Add(StringTable.DecodeSlice7768Len12(), SqlDbType.Decimal)
                                    upsertCommand.Parameters.Add(StringTable.DecodeSlice7812Len24(), SqlDbType.Decimal)
                                    upsertCommand.Parameters.Add(StringTable.DecodeSlice7738Len10(), SqlDbType.NVarChar)
                                    upsertCommand.Parameters.Add(StringTable.DecodeSlice7602Len10(), SqlDbType.NVarChar)
                                    upsertCommand.Parameters.Add(StringTable.ReadAt5726Length14(), SqlDbType.Decimal)
                                    upsertCommand.Parameters.Add(StringTable.DecodeSlice7686Len24(), SqlDbType.NVarChar)
                                    upsertCommand.Parameters.Add(StringTable.DecodeSlice7864Len20(), SqlDbType.NVarChar)
                                    upsertCommand.Parameters.Add(StringTable.DecodeSlice7916Len16(), SqlDbType.NVarChar)
                                    upsertCommand.Parameters.Add(StringTable.DecodeSlice7958Len22(), SqlDbType.Bit)

                                    ' Set after the parameters and before the loop, because every
                                    ' ExecuteNonQuery below must run inside the item transaction.
                                    upsertCommand.Transaction = tran
                                    ' Rows are written in the order the pages arrived; a later row
                                    ' with the same number is written after an earlier one.
                                    For r As Integer = 0 To items.Count - 1
                                        upsertCommand.Parameters(StringTable.DecodeSlice8014Len16()).Value = items(r).number

                                        ' The sales unit prefers salesUnitOfMeasure and falls back
                                        ' to baseUnitOfMeasureCode, the reverse of the order used
                                        ' for the base unit further down.
                                        If items(r).salesUnitOfMeasure IsNot Nothing Then
                                            upsertCommand.Parameters(StringTable.DecodeSlice6546Len14()).Value = items(r).salesUnitOfMeasure
                                        ElseIf items(r).baseUnitOfMeasureCode IsNot Nothing Then
                                            upsertCommand.Parameters(StringTable.DecodeSlice6546Len14()).Value = items(r).baseUnitOfMeasureCode
                                        Else
                                            upsertCommand.Parameters(StringTable.DecodeSlice6546Len14()).Value = DBNull.Value
                                        End If
                                        ' This parameter is set to DBNull.Value for every item,
                                        ' whatever the API returned.
                                        upsertCommand.Parameters(StringTable.DecodeSlice6390Len26()).Value = DBNull.Value
                                        If items(r).displayName IsNot Nothing Then
                                            upsertCommand.Parameters(StringTable.ReadAt5136Length12()).Value = items(r).displayName
                                        Else
                                            upsertCommand.Parameters(StringTable.ReadAt5136Length12()).Value = DBNull.Value
                                        End If
                                        ' Only the first brand entry is consulted; a missing,
                                        ' empty or blank brand name becomes an empty string rather
                                        ' than DBNull, so the appends below can work on it.
                                        If items(r).brandsVEL IsNot Nothing AndAlso items(r).brandsVEL.Count > 0 AndAlso items(r).brandsVEL(0).brandName2 IsNot Nothing AndAlso items(r).brandsVEL(0).brandName2 <> "" Then
                                            upsertCommand.Parameters(StringTable.DecodeStringAt7250Len12()).Value = items(r).brandsVEL(0).brandName2
                                        Else
                                            upsertCommand.Parameters(StringTable.DecodeStringAt7250Len12()).Value = ""
                                        End If

                                        ' Example: brand name "Acme" and description2 "Red" give
                                        ' "Acme", the StringTable separator, then "Red"; with no
                                        ' brand name the value is just "Red".
                                        If items(r).description2 IsNot Nothing AndAlso items(r).description2 <> "" Then
                                            If upsertCommand.Parameters(StringTable.DecodeStringAt7250Len12()).Value <> "" Then
                                                With upsertCommand.Parameters(StringTable.DecodeStringAt7250Len12())
                                                    .Value = .Value & StringTable.DecodeSlice51162Len6()
                                                End With
                                            End If
                                            With upsertCommand.Parameters(StringTable.DecodeStringAt7250Len12())
                                                .Value = .Value & items(r).description2
                                            End With
                                        End If

                                        ' An empty string is used instead of DBNull so the
                                        ' unit-of-measure text below can be appended to it.
                                        If items(r).sizeDescriptionVEL IsNot Nothing Then
                                            upsertCommand.Parameters(StringTable.DecodeSlice7296Len12()).Value = items(r).sizeDescriptionVEL
                                        Else
                                            upsertCommand.Parameters(StringTable.DecodeSlice7296Len12()).Value = ""
                                        End If

                                        If items(r).itemUnitofMeasuresvel IsNot Nothing AndAlso items(r).itemUnitofMeasuresvel.Count > 0 Then
                                            ' FindIndex returns the first entry that
                                            ' IsMatchingUnitOfMeasure accepts, or -1 when none
                                            ' does, in which case the size text is left as it was.
                                            Dim uomIndex As Integer = items(r).itemUnitofMeasuresvel.FindIndex(AddressOf IsMatchingUnitOfMeasure)
                                            If uomIndex > -1 Then
                                                ' The separator is added only when there is already
                                                ' size text, so a value never starts with it; the
                                                ' quantity is written after a fixed StringTable
                                                ' prefix.
                                                If upsertCommand.Parameters(StringTable.DecodeSlice7296Len12()).Value <> "" Then
                                                    With upsertCommand.Parameters(StringTable.DecodeSlice7296Len12())
                                                        .Value = .Value & StringTable.DecodeSlice51162Len6()
                                                    End With
                                                End If
                                                With upsertCommand.Parameters(StringTable.DecodeSlice7296Len12())
                                                    .Value = .Value & (StringTable.DecodeSlice50972Len8() & items(r).itemUnitofMeasuresvel(uomIndex).qtyPerUnitOfMeasure)
                                                End With
                                            End If
                                        End If

                                        If items(r).generalProductPostingGroupCode IsNot Nothing Then
                                            upsertCommand.Parameters(StringTable.DecodeSlice7686Len24()).Value = items(r).generalProductPostingGroupCode
                                        Else
                                            upsertCommand.Parameters(StringTable.DecodeSlice7686Len24()).Value = DBNull.Value
                                        End If

                                        ' The brand description is also taken from the first brand
                                        ' only; a missing or empty one becomes DBNull, unlike the
                                        ' empty string used for the brand name.
                                        If items(r).brandsVEL IsNot Nothing AndAlso items(r).brandsVEL.Count > 0 AndAlso items(r).brandsVEL(0).description IsNot Nothing AndAlso items(r).brandsVEL(0).description <> "" Then
                                            upsertCommand.Parameters(StringTable.DecodeSlice7738Len10()).Value = items(r).brandsVEL(0).description
                                        Else
                                            upsertCommand.Parameters(StringTable.DecodeSlice7738Len10()).Value = DBNull.Value
                                        End If

                                        Try
                                            ' A Nothing description throws on Length, which the
                                            ' Catch turns into an empty string. Example: a
                                            ' 60-character description is cut to its first 50
                                            ' characters; one of 50 or fewer is kept whole.
                                            If items(r).itemCategoryDescription.Length > 50 Then
                                                upsertCommand.Parameters(StringTable.DecodeSlice7602Len10()).Value = items(r).itemCategoryDescription.Substring(0, 50)
                                            Else
                                                upsertCommand.Parameters(StringTable.DecodeSlice7602Len10()).Value = items(r).itemCategoryDescription
                                            End If
                                        Catch ex As Exception
                                            upsertCommand.Parameters(StringTable.DecodeSlice7602Len10()).Value = ""
                                        End Try

                                        ' These four values are assigned directly without a
                                        ' Nothing check.
                                        upsertCommand.Parameters(StringTable.ReadAt4286Length20()).Value = items(r).unitPrice
                                        upsertCommand.Parameters(StringTable.DecodeSlice4286Len22()).Value = items(r).bottomPriceVEL
                                        upsertCommand.Parameters(StringTable.ReadAt5726Length14()).Value = items(r).inventory
                                        upsertCommand.Parameters(StringTable.DecodeSlice7958Len22()).Value = items(r).salesBlocked

                                        If items(r).stockkeepingUnitsvel IsNot Nothing AndAlso items(r).stockkeepingUnitsvel.Count > 0 Then
                                            ' The cost comes from the first stockkeeping unit that
                                            ' IsMatchingStockkeepingUnit accepts; no match, or no
                                            ' units at all, gives DBNull.
                                            Dim skuIndex As Integer = items(r).stockkeepingUnitsvel.FindIndex(AddressOf IsMatchingStockkeepingUnit)
                                            If skuIndex = -1 Then
                                                upsertCommand.Parameters(StringTable.DecodeSlice7768Len12()).Value = DBNull.Value
                                            Else
                                                upsertCommand.Parameters(StringTable.DecodeSlice7768Len12()).Value = items(r).stockkeepingUnitsvel(skuIndex).unitCost
                                            End If
                                        Else
                                            upsertCommand.Parameters(StringTable.DecodeSlice7768Len12()).Value = DBNull.Value
                                        End If
                                        ' This parameter, and the ones set to fixed 0, 1 or
                                        ' empty-string values below, are constant for every item
                                        ' written by this method.
                                        upsertCommand.Parameters(StringTable.DecodeSlice7812Len24()).Value = 0

                                        If items(r).itemTrackingCode IsNot Nothing Then
                                            upsertCommand.Parameters(StringTable.DecodeSlice6790Len16()).Value = items(r).itemTrackingCode
                                        Else
                                            upsertCommand.Parameters(StringTable.DecodeSlice6790Len16()).Value = DBNull.Value
                                        End If
                                        If items(r).taxGroupCode IsNot Nothing Then
                                            upsertCommand.Parameters(StringTable.DecodeSlice3474Len24()).Value = items(r).taxGroupCode
                                        Else
                                            upsertCommand.Parameters(StringTable.DecodeSlice3474Len24()).Value = DBNull.Value
                                        End If
                                        upsertCommand.Parameters(StringTable.DecodeStringAt620Len14()).Value = 1

                                        ' The base unit prefers baseUnitOfMeasureCode and falls
                                        ' back to salesUnitOfMeasure, so when only one of the two
                                        ' is present both parameters get that same value.
                                        If items(r).baseUnitOfMeasureCode IsNot Nothing Then
                                            upsertCommand.Parameters(StringTable.DecodeSlice2144Len16()).Value = items(r).baseUnitOfMeasureCode
                                        ElseIf items(r).salesUnitOfMeasure IsNot Nothing Then
                                            upsertCommand.Parameters(StringTable.DecodeSlice2144Len16()).Value = items(r).salesUnitOfMeasure
                                        Else
                                            upsertCommand.Parameters(StringTable.DecodeSlice2144Len16()).Value = DBNull.Value
                                        End If
                                        If items(r).haImageFileNameVEL IsNot Nothing Then
                                            upsertCommand.Parameters(StringTable.DecodeSlice1736Len12()).Value = items(r).haImageFileNameVEL
                                        Else
                                            upsertCommand.Parameters(StringTable.DecodeSlice1736Len12()).Value = DBNull.Value
                                        End If
                                        If items(r).salesOrderRemarkVEL IsNot Nothing Then
                                            upsertCommand.Parameters(StringTable.DecodeSlice7864Len20()).Value = items(r).salesOrderRemarkVEL
                                        Else
                                            upsertCommand.Parameters(StringTable.DecodeSlice7864Len20()).Value = DBNull.Value
                                        End If
                                        If items(r).storageTypeVEL IsNot Nothing Then
                                            upsertCommand.Parameters(StringTable.DecodeSlice7916Len16()).Value = items(r).storageTypeVEL
                                        Else
                                            upsertCommand.Parameters(StringTable.DecodeSlice7916Len16()).Value = DBNull.Value
                                        End If
                                        If items(r).haSpecDocFileNameVEL IsNot Nothing Then
                                            upsertCommand.Parameters(StringTable.DecodeSlice7024Len10()).Value = items(r).haSpecDocFileNameVEL
                                        Else
                                            upsertCommand.Parameters(StringTable.DecodeSlice7024Len10()).Value = DBNull.Value
                                        End If
                                        ' Item rows carry this source value, while stock-list rows
                                        ' in the second phase carry a different StringTable value
                                        ' in the same parameter.
                                        upsertCommand.Parameters(StringTable.DecodeStringAt756Len10()).Value = StringTable.DecodeDefaultSource()
                                        upsertCommand.Parameters(StringTable.DecodeSlice7060Len18()).Value = 1
                                        upsertCommand.Parameters(StringTable.DecodeStringAt7102Len16()).Value = ""
                                        ' The modified timestamp from the API goes into the
                                        ' DateTime parameter.
                                        upsertCommand.Parameters(StringTable.DecodeStringAt438Len20()).Value = items(r).lastModifiedDateTime
                                        If items(r).searchDescription IsNot Nothing Then
                                            upsertCommand.Parameters(StringTable.DecodeSlice7334Len18()).Value = items(r).searchDescription
                                        Else
                                            upsertCommand.Parameters(StringTable.DecodeSlice7334Len18()).Value = DBNull.Value
                                        End If
                                        If items(r).locationCode IsNot Nothing Then
                                            upsertCommand.Parameters(StringTable.DecodeSlice7382Len22()).Value = items(r).locationCode
                                        Else
                                            upsertCommand.Parameters(StringTable.DecodeSlice7382Len22()).Value = DBNull.Value
                                        End If
                                        upsertCommand.Parameters(StringTable.DecodeSlice7422Len10()).Value = items(r).unitCost
                                        upsertCommand.Parameters(StringTable.DecodeSlice7512Len16()).Value = 0
                                        upsertCommand.Parameters(StringTable.DecodeSlice7560Len14()).Value = 0
                                        upsertCommand.Parameters(StringTable.DecodeSlice7460Len20()).Value = 0

                                        Try
                                            ' ExecuteNonQuery returns the number of rows affected,
                                            ' so 0 means the first statement touched no row and
                                            ' insertSQL is run next. CommandText is not put
                                            ' back, so every later row in this loop starts from
                                            ' the text set here or in the catch.
                                            If upsertCommand.ExecuteNonQuery() = 0 Then
                                                ' Example in incremental mode: row 1 updates one row
                                                ' and CommandText stays on the update; row 2 updates
                                                ' nothing, so the insert runs and every row after it
                                                ' begins with the insert.
                                                upsertCommand.CommandText = insertSQL
                                                upsertCommand.ExecuteNonQuery()
                                            End If
                                        Catch ex As Exception
                                            ' Only an error whose message contains this text is
                                            ' retried, with updateSQL. The retry is outside
                                            ' any Try, so if it throws, the whole run lands in the
                                            ' outer catch and the uncommitted item transaction is
                                            ' rolled back when disposed. Any other error is
                                            ' logged, the row is skipped and the loop moves on.
                                            If ex.Message.Contains(StringTable.DecodeStringAt28962Len26()) Then
                                                ' In refresh mode this is how a row that already
                                                ' exists is written: the insert fails with the
                                                ' recognised message and the update is run in its
                                                ' place.
                                                upsertCommand.CommandText = updateSQL
                                                upsertCommand.ExecuteNonQuery()
                                            Else
                                                ' The skipped row's failure is only logged; the
                                                ' transaction is still committed after the loop with
                                                ' the rows that succeeded.
                                                LogError(StringTable.DecodeSlice59188Len22() & ex.Message, 1, False, "", "", 1, "", "", "")
                                            End If
                                        End Try
                                    Next
                                End Using
                            End If
                            ' Committing here makes the items permanent before the stock-list
                            ' fetch starts, so an error in the second phase leaves them in place.
                            tran.Commit()
                            ' Handlers run on the open connection outside any transaction, after
                            ' the commit, and before the stock lists are fetched.
                            RaiseEvent updateDatabaseToShopify(StringTable.ReadAt6502Length16(), conn)
                            ' This verbose entry is written only after both the commit and the
                            ' event have completed.
                            If verbose Then LogError(StringTable.DecodeSlice50054Len58(), 4, False, "", "", 1, "", "", "")
                        End Using
                    End Using

                    'create the API settings
                    apiSettings = CreateApiConfig(StringTable.DecodeSlice40362Len62() & whereClauseStockLists)

                    ' A new client is built for the stock-list phase, with the same per-request
                    ' timeout and headers as the item phase.
                    Using client As New HttpClient()
                        client.Timeout = TimeSpan.FromMinutes(3)
                        Dim response As HttpResponseMessage = Nothing

                        ' The token is checked again, so the stock-list requests use whatever
                        ' CheckAuthToken leaves in AuthToken at this point; a Nothing token ends
                        ' the run after the items were already committed.
                        CheckAuthToken(apiSettings)
                        If AuthToken Is Nothing Then Return

                        client.DefaultRequestHeaders.Authorization = New AuthenticationHeaderValue(StringTable.DecodeStringAt22456Len12(), AuthToken.AccessToken)
                        client.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue(StringTable.DecodeStringAt35654Len32()))

                        ' stockLists plays the same role as items: it accumulates pages and its
                        ' Count is the offset for the next request.
                        Dim stockLists As New List(Of ApiRecords.Item2)
                        Dim body As String
                        Dim stockListPage As New List(Of ApiRecords.Item2)
                        ' Paging ends under the same rule as the item loop: an empty page, or a
                        ' running total that is not a multiple of PageSize.
                        Do
                            ' The query uses its own StringTable prefix and whereClauseStockLists,
                            ' but the same PageSize and offset pattern as the item query.
                            SetQueryString(apiSettings, StringTable.DecodeSlice44868Len74() & PageSize & StringTable.DecodeStringAt31140Len14() & stockLists.Count & whereClauseStockLists)
                            Dim tempUri As New Uri(apiSettings.getURI(""))

                            Try
                                response = client.GetAsync(tempUri).Result
                            Catch ex As Exception
                                ' The same message and inner-message check as the item phase, with
                                ' its own log entries so the two phases can be told apart.
                                If ex.Message.IndexOf(StringTable.DecodeStringAt30570Len54()) > -1 AndAlso ex.InnerException IsNot Nothing AndAlso ex.InnerException.Message.IndexOf(StringTable.DecodeStringAt28886Len38()) > -1 Then
                                    LogError(StringTable.DecodeSlice14604Len104(), 1, False, "", "", 1, "", "", "")
                                Else
                                    LogError(StringTable.DecodeSlice40790Len22() & ex.GetBaseException().Message, 1, False, "", "", 1, "", "", "")
                                End If
                                ' Returning here skips the second updateDatabaseToShopify,
                                ' although the first one was already raised for the items.
                                Return
                            End Try

                            'get the result from the Async GetAsync call
                            If response.IsSuccessStatusCode Then
                                body = response.Content.ReadAsStringAsync().Result
                                Try
                                    If body <> "" Then
                                        ' Stock-list pages deserialize into ApiRecords.Item2, a
                                        ' different shape from the item records.
                                        stockListPage = JsonConvert.DeserializeObject(Of List(Of ApiRecords.Item2))(LoadJsonArray(body).ToString())

                                        If stockListPage.Count > 0 Then
                                            stockLists.AddRange(stockListPage)
                                        Else
                                            ' The rows gathered before the empty page are still
                                            ' written below.
                                            Exit Do                 'return empty if unexpected body
                                        End If
                                    Else
                                        ' An empty body on a success status ends the run without a
                                        ' stock-list write.
                                        LogError(StringTable.DecodeSlice24574Len22() & response.ReasonPhrase, 1, False, "", "", 1, "", "", "")
                                        Return
                                    End If
                                Catch ex As Exception
                                    LogError(StringTable.DecodeSlice40790Len22() & ex.Message, 1, False, "", "", 1, "", "", "")
                                    Return
                                End Try
                            Else
                                ' A failed status likewise leaves only the item phase's committed
                                ' changes in place.
                                LogError(StringTable.DecodeSlice24574Len22() & response.ReasonPhrase, 1, False, "", "", 1, "", "", "")
                                Return
                            End If
                        Loop While stockLists.Count > 0 AndAlso stockLists.Count Mod PageSize = 0           'nothing returned or last batch returned less than 500 - DONE calling the service!

                        ' The count logged is the total across all pages.
                        If verbose Then LogError(stockLists.Count & StringTable.DecodeSlice39548Len80(), 4, False, "", "", 1, "", "", "")

                        ' A second, independent transaction; a failure here rolls back only
                        ' stock-list writes, since the items were committed earlier.
                        Using tran As SqlTransaction = conn.BeginTransaction()
                            ' No preparatory statements run for stock lists, even in refresh mode.
                            If stockLists.Count > 0 Then
                                insertSQL = StringTable.DecodeSlice55860Len552()
                                updateSQL = StringTable.DecodeSlice19854Len520()
                                ' The choice between insert and update first follows the same
                                ' isRefresh flag as the item phase.
                                If isRefresh Then
                                    commandSQL = insertSQL
                                Else
                                    commandSQL = updateSQL
                                End If

                                ' Ten parameters are declared, reusing several of the item
                                ' parameter names, and each is given a value on every row.
                                Using stockListCommand As New SqlCommand(commandSQL, conn)
                                    stockListCommand.Parameters.Add(StringTable.DecodeSlice8014Len16(), SqlDbType.NVarChar)
                                    stockListCommand.Parameters.Add(StringTable.ReadAt5136Length12(), SqlDbType.NVarChar)
                                    stockListCommand.Parameters.Add(StringTable.ReadAt4286Length20(), SqlDbType.Decimal)
                                    stockListCommand.Parameters.Add(StringTable.DecodeSlice3474Len24(), SqlDbType.NVarChar)
                                    stockListCommand.Parameters.Add(StringTable.DecodeSlice2144Len16(), SqlDbType.NVarChar)
                                    stockListCommand.Parameters.Add(StringTable.DecodeStringAt756Len10(), SqlDbType.NVarChar)
                                    stockListCommand.Parameters.Add(StringTable.DecodeStringAt438Len20(), SqlDbType.DateTime)
                                    stockListCommand.Parameters.Add(StringTable.DecodeStringAt7250Len12(), SqlDbType.NVarChar)
                                    stockListCommand.Parameters.Add(StringTable.DecodeSlice7334Len18(), SqlDbType.NVarChar)
                                    stockListCommand.Parameters.Add(StringTable.DecodeSlice7422Len10(), SqlDbType.Decimal)

                                    ' Enlisting the command is needed before any ExecuteNonQuery
                                    ' because the connection now has this new transaction open.
                                    stockListCommand.Transaction = tran
                                    For r As Integer = 0 To stockLists.Count - 1
                                        ' ItemNumber is assigned without a Nothing check, unlike
                                        ' the name fields that follow.
                                        stockListCommand.Parameters(StringTable.DecodeSlice8014Len16()).Value = stockLists(r).ItemNumber
                                        If stockLists(r).name IsNot Nothing Then
                                            stockListCommand.Parameters(StringTable.ReadAt5136Length12()).Value = stockLists(r).name
                                        Else
                                            stockListCommand.Parameters(StringTable.ReadAt5136Length12()).Value = DBNull.Value
                                        End If
                                        If stockLists(r).name2 IsNot Nothing Then
                                            stockListCommand.Parameters(StringTable.DecodeStringAt7250Len12()).Value = stockLists(r).name2
                                        Else
                                            ' Unlike the item phase, a missing name2 becomes
                                            ' DBNull rather than an empty string, and nothing is
                                            ' appended to it.
                                            stockListCommand.Parameters(StringTable.DecodeStringAt7250Len12()).Value = DBNull.Value
                                        End If
                                        stockListCommand.Parameters(StringTable.ReadAt4286Length20()).Value = stockLists(r).unitPrice
                                        If stockLists(r).taxGroupCode IsNot Nothing Then
                                            stockListCommand.Parameters(StringTable.DecodeSlice3474Len24()).Value = stockLists(r).taxGroupCode
                                        Else
                                            stockListCommand.Parameters(StringTable.DecodeSlice3474Len24()).Value = DBNull.Value
                                        End If
                                        If stockLists(r).baseUnitOfMeasure IsNot Nothing Then
                                            stockListCommand.Parameters(StringTable.DecodeSlice2144Len16()).Value = stockLists(r).baseUnitOfMeasure
                                        Else
                                            stockListCommand.Parameters(StringTable.DecodeSlice2144Len16()).Value = DBNull.Value
                                        End If
                                        ' The fixed source value for stock-list rows, distinct
                                        ' from the one used for items.
                                        stockListCommand.Parameters(StringTable.DecodeStringAt756Len10()).Value = StringTable.DecodeSlice28372Len16()
                                        ' systemModifiedAt fills the same DateTime parameter that
                                        ' items fill from lastModifiedDateTime.
                                        stockListCommand.Parameters(StringTable.DecodeStringAt438Len20()).Value = stockLists(r).systemModifiedAt
                                        If stockLists(r).searchName IsNot Nothing Then
                                            stockListCommand.Parameters(StringTable.DecodeSlice7334Len18()).Value = stockLists(r).searchName
                                        Else
                                            stockListCommand.Parameters(StringTable.DecodeSlice7334Len18()).Value = DBNull.Value
                                        End If
                                        stockListCommand.Parameters(StringTable.DecodeSlice7422Len10()).Value = stockLists(r).unitCost

                                        Try
                                            ' Same switching as for items: a 0-row first statement
                                            ' moves the command to the insert for this and all
                                            ' later rows; the changed CommandText is never reset.
                                            If stockListCommand.ExecuteNonQuery() = 0 Then
                                                stockListCommand.CommandText = insertSQL
                                                stockListCommand.ExecuteNonQuery()
                                            End If
                                        Catch ex As Exception
                                            ' Only errors containing the recognised message are
                                            ' retried with the update; a failure of that retry
                                            ' escapes to the outer catch, and the disposed
                                            ' transaction rolls the stock-list writes back.
                                            If ex.Message.Contains(StringTable.DecodeStringAt28962Len26()) Then
                                                stockListCommand.CommandText = updateSQL
                                                stockListCommand.ExecuteNonQuery()
                                            Else
                                                ' Other errors are logged and the row is skipped,
                                                ' with the loop continuing.
                                                LogError(StringTable.DecodeSlice58710Len22() & ex.Message, 1, False, "", "", 1, "", "", "")
                                            End If
                                        End Try
                                    Next
                                End Using
                            End If
                            ' Commit happens even when no stock lists were fetched, in which case
                            ' the transaction holds no writes.
                            tran.Commit()
                        End Using
                    End Using
                    ' Raised only when the stock-list phase reaches its end, after the client has
                    ' been disposed; the connection is still open here because the Finally runs
                    ' after this line.
                    RaiseEvent updateDatabaseToShopify(StringTable.ReadAt6502Length16(), conn)
                Catch ex As Exception
                    ' Any exception escaping either phase lands here, including a failed retry or
                    ' a failure in an event handler; an uncommitted transaction has already been
                    ' rolled back by its Using block.
                    LogError(StringTable.DecodeSlice58452Len22() & ex.Message, 1, False, "", "", 1, "", "", "")
                Finally
                    ' Close runs on every path out of the inner Try, including the early Returns
                    ' for a missing token or a failed request.
                    conn.Close()
                End Try
            Catch ex As Exception
                ' Errors logged here come from outside the inner Try, such as ConnectDB throwing
                ' instead of returning Nothing.
                LogError(StringTable.DecodeSlice57728Len22() & ex.Message, 1, False, "", "", 1, "", "", "")
            End Try
        End SyncLock

    End Sub


End Class
End Namespace
