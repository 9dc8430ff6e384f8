Imports System.Data.SqlClient
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json
Imports SellaVik.Utils
Imports App.Strings

Namespace SellaVik
Partial Public Class Service1
#Enable Warning BC42302 ' XML comment tag 'param' is not valid.

    ''' <summary>
    ''' Pulls items and then stock lists from the ERP and writes them to SQL Server under a named
    ''' lock, so two runs never overlap. Passing no date, or a non-empty filter, makes it a full
    ''' refresh.
    ''' </summary>
    Public Sub RefreshItems(lastSyncd As Date?, filter As String)

        'RACE CONDITION!!! need to avoid two instances of this proc running at same time
        SyncLock LockManager.GetLock(StringTable.DecodeSlice46924Len24())
            Try
                Dim conn As SqlConnection
                conn = ConnectDB()
                ' Without a connection the run logs and stops before any API call, so no token is
                ' requested.
                If conn Is Nothing Then
                    LogError(StringTable.DecodeStringAt46684Len66(), 1, False, "", "", 1, "", "", "")
                    Return
                End If

                Dim isRefresh As Boolean = False
                Dim whereClause As String = ""
                Dim whereClauseStockLists As String = ""
                ' With no last sync date, or with a filter, the run counts as a full refresh. The
                ' date condition is then left out and only the filter restricts the query.
                If lastSyncd Is Nothing OrElse IsDBNull(lastSyncd) OrElse filter <> "" Then
                    isRefresh = True
                    If verbose Then LogError(StringTable.DecodeSlice11246Len86(), 4, False, "", "", 1, "", "", "")
                Else
                    ' An incremental run limits both the item query and the stock-list query to
                    ' changes since lastSyncd.
                    whereClause = StringTable.DecodeStringAt42552Len66() & FormatDate(lastSyncd, True, False, True)
                    whereClauseStockLists = StringTable.DecodeStringAt15992Len58() & FormatDate(lastSyncd, True, False, True)
                End If
                If filter <> "" Then
                    ' The text joining the filter depends on whether a date condition is already
                    ' in the clause.
                    whereClause &= IIf(whereClause <> "", StringTable.DecodeStringAt5230Len10() & filter, StringTable.DecodeStringAt2192Len18() & filter)
                    whereClauseStockLists &= IIf(whereClauseStockLists <> "", StringTable.DecodeStringAt5230Len10() & filter, StringTable.DecodeStringAt2192Len18() & filter)
                End If

                ' Every failure inside this block is logged in the catch below, and the Finally
                ' closes the connection on all paths, including each early Return.
                Try
                    Dim updateCommand2 As String
                    Dim updateCommand As String
                    Dim updateCommand1 As String

                    'create command URL
                    Dim command As ApiRecords.ApiConnectionSettings = CreateApiConfig(StringTable.DecodeSlice8030Len208() & whereClause)

                    Using client As New HttpClient()
                        ' Each page request may take up to three minutes before it fails with a
                        ' timeout.
                        client.Timeout = TimeSpan.FromMinutes(3)
                        Dim response As HttpResponseMessage = Nothing

                        ' AcquireToken is expected to set AuthToken. If it stays Nothing,
                        ' the run ends before any write and the Finally closes the connection.
                        CheckAuthToken(command)
                        If AuthToken Is Nothing Then Return

                        ' The token is placed on the client once, so every page of this loop
                        ' reuses it. It is not renewed while paging.
                        client.DefaultRequestHeaders.Authorization = New AuthenticationHeaderValue(StringTable.DecodeStringAt22456Len12(), AuthToken.AccessToken)
                        client.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue(StringTable.DecodeStringAt35654Len32()))

                        Dim spListHierarchiesToStore As New List(Of ApiRecords.Item)
                        Dim tempListOfHierarchies As New List(Of ApiRecords.Item)
                        Dim body As String
                        ' Paging stops when the running total is not a positive multiple of 500.
                        ' For example, pages of 500, 500 and 120 give totals of 500, 1000 and
                        ' 1120, so the loop ends after the third request. If the total lands
                        ' exactly on a multiple of 500, one more request is made and an empty page
                        ' ends the loop through Exit Do.
                        Do
                            ' The log text carries the page size 500 and the number of rows read
                            ' so far.
                            SetQueryString(command, StringTable.DecodeSlice8030Len220() & 500 & StringTable.DecodeStringAt31140Len14() & spListHierarchiesToStore.Count & whereClause)
                            Dim tempUri As New Uri(command.getURI(""))

                            Try
                                response = client.GetAsync(tempUri).Result
                            Catch ex As Exception
                                ' GetAsync(...).Result wraps failures in an AggregateException, so
                                ' the message and the inner exception are checked together. This
                                ' combination has a log entry of its own; any other request
                                ' failure is logged with its reason.
                                If ex.Message.IndexOf(StringTable.DecodeStringAt30570Len54()) > -1 AndAlso ex.InnerException IsNot Nothing AndAlso ex.InnerException.Message.IndexOf(StringTable.DecodeStringAt28886Len38()) > -1 Then
                                    LogError(StringTable.DecodeSlice50616Len96(), 1, False, "", "", 1, "", "", "")
                                Else
                                    LogError(StringTable.DecodeSlice56760Len22() & ex.GetBaseException().Message, 1, False, "", "", 1, "", "", "")
                                End If
                                ' Returning here discards the rows read so far, so nothing of this
                                ' run is written. The Finally below still closes the connection.
                                Return
                            End Try

                            'get the result from the Async GetAsync call
                            If response.IsSuccessStatusCode Then
                                body = response.Content.ReadAsStringAsync().Result
                                Try
                                    If body <> "" Then
                                        tempListOfHierarchies = JsonConvert.DeserializeObject(Of List(Of ApiRecords.Item))(LoadJsonArray(body).ToString())

                                        If tempListOfHierarchies.Count > 0 Then
                                            spListHierarchiesToStore.AddRange(tempListOfHierarchies)
                                        Else
                                            ' An empty page ends paging. Rows gathered from
                                            ' earlier pages are still written.
                                            Exit Do                 'return empty if unexpected body
                                        End If
                                    Else
                                        LogError(StringTable.DecodeSlice58214Len22() & response.ReasonPhrase, 1, False, "", "", 1, "", "", "")
                                        Return
                                    End If
                                Catch ex As Exception
                                    ' A body that fails to parse is logged and, like an empty body,
                                    ' ends the run before any database write.
                                    LogError(StringTable.DecodeSlice56760Len22() & ex.Message, 1, False, "", "", 1, "", "", "")
                                    Return
                                End Try
                            Else
                                ' A non-success status ends the run before any database write. The
                                ' sync status is not refreshed, so the next run starts from the
                                ' same point.
                                LogError(StringTable.DecodeSlice58214Len22() & response.ReasonPhrase, 1, False, "", "", 1, "", "", "")
                                Return
                            End If
                        Loop While spListHierarchiesToStore.Count > 0 AndAlso spListHierarchiesToStore.Count Mod 500 = 0           'nothing returned or last batch returned less than 500 - DONE calling the service!

                        If verbose Then LogError(spListHierarchiesToStore.Count & StringTable.DecodeSlice55232Len72(), 4, False, "", "", 1, "", "", "")

                        ' All item writes share one transaction. Commit happens only after the
                        ' last row. If an exception escapes before it, disposing the transaction
                        ' rolls back every row of this run.
                        Using tran As SqlTransaction = conn.BeginTransaction()
                            ' A full refresh first runs these statements inside the same
                            ' transaction, so they roll back with the rows if the run fails.
                            ' Errors from the second statement are caught and the refresh
                            ' continues.
                            If isRefresh Then
                                Using command1 As New SqlCommand(StringTable.DecodeSlice54194Len46(), conn)
                                    command1.Transaction = tran
                                    command1.ExecuteNonQuery()
                                End Using

                                Try
                                    Using command2 As New SqlCommand(StringTable.DecodeSlice15238Len176(), conn)
                                        command2.Transaction = tran
                                        command2.ExecuteNonQuery()
                                    End Using
                                Catch ex As Exception
                                End Try
                            End If

                            ' In refresh mode the first statement tried is updateCommand,
                            ' otherwise updateCommand1. The 0-row and error branches below decide
                            ' what runs after it.
                            If spListHierarchiesToStore.Count > 0 Then
                                updateCommand = StringTable.DecodeSlice47906Len1618()
                                updateCommand1 = StringTable.DecodeSlice6488Len1542()
                                If isRefresh Then
                                    updateCommand2 = updateCommand
                                Else
                                    updateCommand2 = updateCommand1
                                End If

                                ' The parameters are created once and only their values change per
                                ' row. Every parameter must be assigned on every pass, or a row
                                ' would go out with the previous row's value.
                                Using upsertCommand As New SqlCommand(updateCommand2, conn)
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

                                    upsertCommand.Transaction = tran
                                    For r As Integer = 0 To spListHierarchiesToStore.Count - 1
                                        upsertCommand.Parameters(StringTable.DecodeSlice8014Len16()).Value = spListHierarchiesToStore(r).number

                                        ' The sales unit falls back to the base unit. The
                                        ' base-unit parameter further down uses the opposite
                                        ' order.
                                        If spListHierarchiesToStore(r).salesUnitOfMeasure IsNot Nothing Then
                                            upsertCommand.Parameters(StringTable.DecodeSlice6546Len14()).Value = spListHierarchiesToStore(r).salesUnitOfMeasure
                                        ElseIf spListHierarchiesToStore(r).baseUnitOfMeasureCode IsNot Nothing Then
                                            upsertCommand.Parameters(StringTable.DecodeSlice6546Len14()).Value = spListHierarchiesToStore(r).baseUnitOfMeasureCode
                                        Else
                                            upsertCommand.Parameters(StringTable.DecodeSlice6546Len14()).Value = DBNull.Value
                                        End If
                                        ' This parameter is always DBNull for item rows.
                                        upsertCommand.Parameters(StringTable.DecodeSlice6390Len26()).Value = DBNull.Value
                                        If spListHierarchiesToStore(r).displayName IsNot Nothing Then
                                            upsertCommand.Parameters(StringTable.ReadAt5136Length12()).Value = spListHierarchiesToStore(r).displayName
                                        Else
                                            upsertCommand.Parameters(StringTable.ReadAt5136Length12()).Value = DBNull.Value
                                        End If
                                        ' Only the first brand is used. A missing or empty brand
                                        ' name is stored as an empty string, not DBNull, so the
                                        ' concatenation below always works on a string.
                                        If spListHierarchiesToStore(r).brandsVEL IsNot Nothing AndAlso spListHierarchiesToStore(r).brandsVEL.Count > 0 AndAlso spListHierarchiesToStore(r).brandsVEL(0).brandName2 IsNot Nothing AndAlso spListHierarchiesToStore(r).brandsVEL(0).brandName2 <> "" Then
                                            upsertCommand.Parameters(StringTable.DecodeStringAt7250Len12()).Value = spListHierarchiesToStore(r).brandsVEL(0).brandName2
                                        Else
                                            upsertCommand.Parameters(StringTable.DecodeStringAt7250Len12()).Value = ""
                                        End If

                                        ' description2 is appended to the brand name, with the
                                        ' separator only when a brand name is already there. With
                                        ' brand "Acme" and description2 "Red" the result is Acme,
                                        ' separator, Red. With no brand it is just "Red".
                                        If spListHierarchiesToStore(r).description2 IsNot Nothing AndAlso spListHierarchiesToStore(r).description2 <> "" Then
                                            If upsertCommand.Parameters(StringTable.DecodeStringAt7250Len12()).Value <> "" Then
                                                With upsertCommand.Parameters(StringTable.DecodeStringAt7250Len12())
                                                    .Value = .Value & StringTable.DecodeSlice51162Len6()
                                                End With
                                            End If
                                            With upsertCommand.Parameters(StringTable.DecodeStringAt7250Len12())
                                                .Value = .Value & spListHierarchiesToStore(r).description2
                                            End With
                                        End If

                                        ' Size starts as sizeDescription or an empty string. The
                                        ' quantity of the first matching unit of measure is then
                                        ' appended, after the separator when size is not empty.
                                        If spListHierarchiesToStore(r).sizeDescriptionVEL IsNot Nothing Then
                                            upsertCommand.Parameters(StringTable.DecodeSlice7296Len12()).Value = spListHierarchiesToStore(r).sizeDescriptionVEL
                                        Else
                                            upsertCommand.Parameters(StringTable.DecodeSlice7296Len12()).Value = ""
                                        End If

                                        If spListHierarchiesToStore(r).itemUnitofMeasuresvel IsNot Nothing AndAlso spListHierarchiesToStore(r).itemUnitofMeasuresvel.Count > 0 Then
                                            Dim uomIndex As Integer = spListHierarchiesToStore(r).itemUnitofMeasuresvel.FindIndex(AddressOf IsMatchingUnitOfMeasure)
                                            If uomIndex > -1 Then
                                                If upsertCommand.Parameters(StringTable.DecodeSlice7296Len12()).Value <> "" Then
                                                    With upsertCommand.Parameters(StringTable.DecodeSlice7296Len12())
                                                        .Value = .Value & StringTable.DecodeSlice51162Len6()
                                                    End With
                                                End If
                                                With upsertCommand.Parameters(StringTable.DecodeSlice7296Len12())
                                                    .Value = .Value & (StringTable.DecodeSlice50972Len8() & spListHierarchiesToStore(r).itemUnitofMeasuresvel(uomIndex).qtyPerUnitOfMeasure)
                                                End With
                                            End If
                                        End If

                                        If spListHierarchiesToStore(r).generalProductPostingGroupCode IsNot Nothing Then
                                            upsertCommand.Parameters(StringTable.DecodeSlice7686Len24()).Value = spListHierarchiesToStore(r).generalProductPostingGroupCode
                                        Else
                                            upsertCommand.Parameters(StringTable.DecodeSlice7686Len24()).Value = DBNull.Value
                                        End If

                                        If spListHierarchiesToStore(r).brandsVEL IsNot Nothing AndAlso spListHierarchiesToStore(r).brandsVEL.Count > 0 AndAlso spListHierarchiesToStore(r).brandsVEL(0).description IsNot Nothing AndAlso spListHierarchiesToStore(r).brandsVEL(0).description <> "" Then
                                            upsertCommand.Parameters(StringTable.DecodeSlice7738Len10()).Value = spListHierarchiesToStore(r).brandsVEL(0).description
                                        Else
                                            upsertCommand.Parameters(StringTable.DecodeSlice7738Len10()).Value = DBNull.Value
                                        End If

                                        Try
                                            ' The category is cut to its first 50 characters, so a
                                            ' 63-character value keeps 50. A null description
                                            ' throws here and is stored as an empty string.
                                            If spListHierarchiesToStore(r).itemCategoryDescription.Length > 50 Then
                                                upsertCommand.Parameters(StringTable.DecodeSlice7602Len10()).Value = spListHierarchiesToStore(r).itemCategoryDescription.Substring(0, 50)
                                            Else
                                                upsertCommand.Parameters(StringTable.DecodeSlice7602Len10()).Value = spListHierarchiesToStore(r).itemCategoryDescription
                                            End If
                                        Catch ex As Exception
                                            upsertCommand.Parameters(StringTable.DecodeSlice7602Len10()).Value = ""
                                        End Try

                                        upsertCommand.Parameters(StringTable.ReadAt4286Length20()).Value = spListHierarchiesToStore(r).unitPrice
                                        upsertCommand.Parameters(StringTable.DecodeSlice4286Len22()).Value = spListHierarchiesToStore(r).bottomPriceVEL
                                        upsertCommand.Parameters(StringTable.ReadAt5726Length14()).Value = spListHierarchiesToStore(r).inventory
                                        upsertCommand.Parameters(StringTable.DecodeSlice7958Len22()).Value = spListHierarchiesToStore(r).salesBlocked

                                        ' Cost is taken from the first stock-keeping unit that
                                        ' matches. No units, or no match, stores DBNull. The
                                        ' item's own unitCost goes to a separate parameter further
                                        ' down.
                                        If spListHierarchiesToStore(r).stockkeepingUnitsvel IsNot Nothing AndAlso spListHierarchiesToStore(r).stockkeepingUnitsvel.Count > 0 Then
                                            Dim skuIndex As Integer = spListHierarchiesToStore(r).stockkeepingUnitsvel.FindIndex(AddressOf IsMatchingStockkeepingUnit)
                                            If skuIndex = -1 Then
                                                upsertCommand.Parameters(StringTable.DecodeSlice7768Len12()).Value = DBNull.Value
                                            Else
                                                upsertCommand.Parameters(StringTable.DecodeSlice7768Len12()).Value = spListHierarchiesToStore(r).stockkeepingUnitsvel(skuIndex).unitCost
                                            End If
                                        Else
                                            upsertCommand.Parameters(StringTable.DecodeSlice7768Len12()).Value = DBNull.Value
                                        End If
                                        ' These parameters are sent as fixed values on every row,
                                        ' whatever the API returned.
                                        upsertCommand.Parameters(StringTable.DecodeSlice7812Len24()).Value = 0

                                        If spListHierarchiesToStore(r).itemTrackingCode IsNot Nothing Then
                                            upsertCommand.Parameters(StringTable.DecodeSlice6790Len16()).Value = spListHierarchiesToStore(r).itemTrackingCode
                                        Else
                                            upsertCommand.Parameters(StringTable.DecodeSlice6790Len16()).Value = DBNull.Value
                                        End If
                                        If spListHierarchiesToStore(r).taxGroupCode IsNot Nothing Then
                                            upsertCommand.Parameters(StringTable.DecodeSlice3474Len24()).Value = spListHierarchiesToStore(r).taxGroupCode
                                        Else
                                            upsertCommand.Parameters(StringTable.DecodeSlice3474Len24()).Value = DBNull.Value
                                        End If
                                        ' Sent as a fixed value for every item row.
                                        upsertCommand.Parameters(StringTable.DecodeStringAt620Len14()).Value = 1

                                        If spListHierarchiesToStore(r).baseUnitOfMeasureCode IsNot Nothing Then
                                            upsertCommand.Parameters(StringTable.DecodeSlice2144Len16()).Value = spListHierarchiesToStore(r).baseUnitOfMeasureCode
                                        ElseIf spListHierarchiesToStore(r).salesUnitOfMeasure IsNot Nothing Then
                                            upsertCommand.Parameters(StringTable.DecodeSlice2144Len16()).Value = spListHierarchiesToStore(r).salesUnitOfMeasure
                                        Else
                                            upsertCommand.Parameters(StringTable.DecodeSlice2144Len16()).Value = DBNull.Value
                                        End If
                                        If spListHierarchiesToStore(r).haImageFileNameVEL IsNot Nothing Then
                                            upsertCommand.Parameters(StringTable.DecodeSlice1736Len12()).Value = spListHierarchiesToStore(r).haImageFileNameVEL
                                        Else
                                            upsertCommand.Parameters(StringTable.DecodeSlice1736Len12()).Value = DBNull.Value
                                        End If
                                        If spListHierarchiesToStore(r).salesOrderRemarkVEL IsNot Nothing Then
                                            upsertCommand.Parameters(StringTable.DecodeSlice7864Len20()).Value = spListHierarchiesToStore(r).salesOrderRemarkVEL
                                        Else
                                            upsertCommand.Parameters(StringTable.DecodeSlice7864Len20()).Value = DBNull.Value
                                        End If
                                        If spListHierarchiesToStore(r).storageTypeVEL IsNot Nothing Then
                                            upsertCommand.Parameters(StringTable.DecodeSlice7916Len16()).Value = spListHierarchiesToStore(r).storageTypeVEL
                                        Else
                                            upsertCommand.Parameters(StringTable.DecodeSlice7916Len16()).Value = DBNull.Value
                                        End If
                                        If spListHierarchiesToStore(r).haSpecDocFileNameVEL IsNot Nothing Then
                                            upsertCommand.Parameters(StringTable.DecodeSlice7024Len10()).Value = spListHierarchiesToStore(r).haSpecDocFileNameVEL
                                        Else
                                            upsertCommand.Parameters(StringTable.DecodeSlice7024Len10()).Value = DBNull.Value
                                        End If
                                        ' Every item row carries the same source value.
                                        upsertCommand.Parameters(StringTable.DecodeStringAt756Len10()).Value = StringTable.DecodeDefaultSource()
                                        upsertCommand.Parameters(StringTable.DecodeSlice7060Len18()).Value = 1
                                        upsertCommand.Parameters(StringTable.DecodeStringAt7102Len16()).Value = ""
                                        upsertCommand.Parameters(StringTable.DecodeStringAt438Len20()).Value = spListHierarchiesToStore(r).lastModifiedDateTime
                                        If spListHierarchiesToStore(r).searchDescription IsNot Nothing Then
                                            upsertCommand.Parameters(StringTable.DecodeSlice7334Len18()).Value = spListHierarchiesToStore(r).searchDescription
                                        Else
                                            upsertCommand.Parameters(StringTable.DecodeSlice7334Len18()).Value = DBNull.Value
                                        End If
                                        If spListHierarchiesToStore(r).locationCode IsNot Nothing Then
                                            upsertCommand.Parameters(StringTable.DecodeSlice7382Len22()).Value = spListHierarchiesToStore(r).locationCode
                                        Else
                                            upsertCommand.Parameters(StringTable.DecodeSlice7382Len22()).Value = DBNull.Value
                                        End If
                                        ' Several cost-related parameters are sent as fixed zeros
                                        ' for every row.
                                        upsertCommand.Parameters(StringTable.DecodeSlice7422Len10()).Value = spListHierarchiesToStore(r).unitCost
                                        upsertCommand.Parameters(StringTable.DecodeSlice7512Len16()).Value = 0
                                        upsertCommand.Parameters(StringTable.DecodeSlice7560Len14()).Value = 0
                                        upsertCommand.Parameters(StringTable.DecodeSlice7460Len20()).Value = 0

                                        Try
                                            ' ExecuteNonQuery returns the number of rows affected,
                                            ' so 0 means the first statement touched no row and
                                            ' updateCommand is run next. CommandText is not put
                                            ' back, so every later row in this loop starts from
                                            ' the text set here or in the catch.
                                            If upsertCommand.ExecuteNonQuery() = 0 Then
                                                upsertCommand.CommandText = updateCommand
                                                upsertCommand.ExecuteNonQuery()
                                            End If
                                        Catch ex As Exception
                                            ' Only an error whose message contains this text is
                                            ' retried, with updateCommand1. The retry is outside
                                            ' any Try, so if it throws, the whole run lands in the
                                            ' outer catch and the uncommitted item transaction is
                                            ' rolled back when disposed. Any other error is
                                            ' logged, the row is skipped and the loop moves on.
                                            If ex.Message.Contains(StringTable.DecodeStringAt28962Len26()) Then
                                                upsertCommand.CommandText = updateCommand1
                                                upsertCommand.ExecuteNonQuery()
                                            Else
                                                LogError(StringTable.DecodeSlice59188Len22() & ex.Message, 1, False, "", "", 1, "", "", "")
                                            End If
                                        End Try
                                    Next
                                End Using
                            End If
                            ' The sync status is refreshed only after the item rows commit, so a
                            ' run that fails before this leaves the previous sync time in place.
                            tran.Commit()
                            RaiseEvent updateDatabaseToShopify(StringTable.ReadAt6502Length16(), conn)
                            If verbose Then LogError(StringTable.DecodeSlice50054Len58(), 4, False, "", "", 1, "", "", "")
                        End Using
                    End Using

                    'create command URL
                    command = CreateApiConfig(StringTable.DecodeSlice40362Len62() & whereClauseStockLists)

                    ' This second phase starts only after the item rows are committed. A failure
                    ' from here on leaves those items and their status update in place.
                    Using client8 As New HttpClient()
                        client8.Timeout = TimeSpan.FromMinutes(3)
                        Dim response8 As HttpResponseMessage = Nothing

                        ' A token is requested again for the second phase, so a token that expired
                        ' during the item phase is not reused here.
                        CheckAuthToken(command)
                        If AuthToken Is Nothing Then Return

                        client8.DefaultRequestHeaders.Authorization = New AuthenticationHeaderValue(StringTable.DecodeStringAt22456Len12(), AuthToken.AccessToken)
                        client8.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue(StringTable.DecodeStringAt35654Len32()))

                        Dim spListHierarchiesToStore8 As New List(Of ApiRecords.Item2)
                        Dim body8 As String
                        Dim tempListOfHierarchies8 As New List(Of ApiRecords.Item2)
                        Do
                            SetQueryString(command, StringTable.DecodeSlice44868Len74() & 500 & StringTable.DecodeStringAt31140Len14() & spListHierarchiesToStore8.Count & whereClauseStockLists)
                            Dim tempUri8 As New Uri(command.getURI(""))

                            Try
                                response8 = client8.GetAsync(tempUri8).Result
                            Catch ex8 As Exception
                                If ex8.Message.IndexOf(StringTable.DecodeStringAt30570Len54()) > -1 AndAlso ex8.InnerException IsNot Nothing AndAlso ex8.InnerException.Message.IndexOf(StringTable.DecodeStringAt28886Len38()) > -1 Then
                                    LogError(StringTable.DecodeSlice14604Len104(), 1, False, "", "", 1, "", "", "")
                                Else
                                    LogError(StringTable.DecodeSlice40790Len22() & ex8.GetBaseException().Message, 1, False, "", "", 1, "", "", "")
                                End If
                                Return
                            End Try

                            'get the result from the Async GetAsync call
                            If response8.IsSuccessStatusCode Then
                                body8 = response8.Content.ReadAsStringAsync().Result
                                Try
                                    If body8 <> "" Then
                                        tempListOfHierarchies8 = JsonConvert.DeserializeObject(Of List(Of ApiRecords.Item2))(LoadJsonArray(body8).ToString())

                                        If tempListOfHierarchies8.Count > 0 Then
                                            spListHierarchiesToStore8.AddRange(tempListOfHierarchies8)
                                        Else
                                            Exit Do                 'return empty if unexpected body
                                        End If
                                    Else
                                        LogError(StringTable.DecodeSlice24574Len22() & response8.ReasonPhrase, 1, False, "", "", 1, "", "", "")
                                        Return
                                    End If
                                Catch ex8 As Exception
                                    LogError(StringTable.DecodeSlice40790Len22() & ex8.Message, 1, False, "", "", 1, "", "", "")
                                    Return
                                End Try
                            Else
                                LogError(StringTable.DecodeSlice24574Len22() & response8.ReasonPhrase, 1, False, "", "", 1, "", "", "")
                                Return
                            End If
                        Loop While spListHierarchiesToStore8.Count > 0 AndAlso spListHierarchiesToStore8.Count Mod 500 = 0           'nothing returned or last batch returned less than 500 - DONE calling the service!

                        If verbose Then LogError(spListHierarchiesToStore8.Count & StringTable.DecodeSlice39548Len80(), 4, False, "", "", 1, "", "", "")

                        ' Stock-list rows get their own transaction. Unlike the item phase, no
                        ' statements run before the rows even on a full refresh.
                        Using tran8 As SqlTransaction = conn.BeginTransaction()
                            If spListHierarchiesToStore8.Count > 0 Then
                                updateCommand = StringTable.DecodeSlice55860Len552()
                                updateCommand1 = StringTable.DecodeSlice19854Len520()
                                If isRefresh Then
                                    updateCommand2 = updateCommand
                                Else
                                    updateCommand2 = updateCommand1
                                End If

                                Using upsertCommand888 As New SqlCommand(updateCommand2, conn)
                                    upsertCommand888.Parameters.Add(StringTable.DecodeSlice8014Len16(), SqlDbType.NVarChar)
                                    upsertCommand888.Parameters.Add(StringTable.ReadAt5136Length12(), SqlDbType.NVarChar)
                                    upsertCommand888.Parameters.Add(StringTable.ReadAt4286Length20(), SqlDbType.Decimal)
                                    upsertCommand888.Parameters.Add(StringTable.DecodeSlice3474Len24(), SqlDbType.NVarChar)
                                    upsertCommand888.Parameters.Add(StringTable.DecodeSlice2144Len16(), SqlDbType.NVarChar)
                                    upsertCommand888.Parameters.Add(StringTable.DecodeStringAt756Len10(), SqlDbType.NVarChar)
                                    upsertCommand888.Parameters.Add(StringTable.DecodeStringAt438Len20(), SqlDbType.DateTime)
                                    upsertCommand888.Parameters.Add(StringTable.DecodeStringAt7250Len12(), SqlDbType.NVarChar)
                                    upsertCommand888.Parameters.Add(StringTable.DecodeSlice7334Len18(), SqlDbType.NVarChar)
                                    upsertCommand888.Parameters.Add(StringTable.DecodeSlice7422Len10(), SqlDbType.Decimal)

                                    upsertCommand888.Transaction = tran8
                                    For r As Integer = 0 To spListHierarchiesToStore8.Count - 1
                                        upsertCommand888.Parameters(StringTable.DecodeSlice8014Len16()).Value = spListHierarchiesToStore8(r).ItemNumber
                                        If spListHierarchiesToStore8(r).name IsNot Nothing Then
                                            upsertCommand888.Parameters(StringTable.ReadAt5136Length12()).Value = spListHierarchiesToStore8(r).name
                                        Else
                                            upsertCommand888.Parameters(StringTable.ReadAt5136Length12()).Value = DBNull.Value
                                        End If
                                        ' Missing stock-list names are stored as DBNull, whereas
                                        ' the item phase stores an empty brand as an empty string.
                                        If spListHierarchiesToStore8(r).name2 IsNot Nothing Then
                                            upsertCommand888.Parameters(StringTable.DecodeStringAt7250Len12()).Value = spListHierarchiesToStore8(r).name2
                                        Else
                                            upsertCommand888.Parameters(StringTable.DecodeStringAt7250Len12()).Value = DBNull.Value
                                        End If
                                        upsertCommand888.Parameters(StringTable.ReadAt4286Length20()).Value = spListHierarchiesToStore8(r).unitPrice
                                        If spListHierarchiesToStore8(r).taxGroupCode IsNot Nothing Then
                                            upsertCommand888.Parameters(StringTable.DecodeSlice3474Len24()).Value = spListHierarchiesToStore8(r).taxGroupCode
                                        Else
                                            upsertCommand888.Parameters(StringTable.DecodeSlice3474Len24()).Value = DBNull.Value
                                        End If
                                        If spListHierarchiesToStore8(r).baseUnitOfMeasure IsNot Nothing Then
                                            upsertCommand888.Parameters(StringTable.DecodeSlice2144Len16()).Value = spListHierarchiesToStore8(r).baseUnitOfMeasure
                                        Else
                                            upsertCommand888.Parameters(StringTable.DecodeSlice2144Len16()).Value = DBNull.Value
                                        End If
                                        ' Stock-list rows take their source value from a different
                                        ' table entry than item rows.
                                        upsertCommand888.Parameters(StringTable.DecodeStringAt756Len10()).Value = StringTable.DecodeSlice28372Len16()
                                        upsertCommand888.Parameters(StringTable.DecodeStringAt438Len20()).Value = spListHierarchiesToStore8(r).systemModifiedAt
                                        If spListHierarchiesToStore8(r).searchName IsNot Nothing Then
                                            upsertCommand888.Parameters(StringTable.DecodeSlice7334Len18()).Value = spListHierarchiesToStore8(r).searchName
                                        Else
                                            upsertCommand888.Parameters(StringTable.DecodeSlice7334Len18()).Value = DBNull.Value
                                        End If
                                        upsertCommand888.Parameters(StringTable.DecodeSlice7422Len10()).Value = spListHierarchiesToStore8(r).unitCost

                                        Try
                                            If upsertCommand888.ExecuteNonQuery() = 0 Then
                                                upsertCommand888.CommandText = updateCommand
                                                upsertCommand888.ExecuteNonQuery()
                                            End If
                                        Catch ex As Exception
                                            ' Same retry rule as the item phase. A failing retry
                                            ' aborts the run and rolls back the stock-list
                                            ' transaction only, because the item rows were already
                                            ' committed.
                                            If ex.Message.Contains(StringTable.DecodeStringAt28962Len26()) Then
                                                upsertCommand888.CommandText = updateCommand1
                                                upsertCommand888.ExecuteNonQuery()
                                            Else
                                                LogError(StringTable.DecodeSlice58710Len22() & ex.Message, 1, False, "", "", 1, "", "", "")
                                            End If
                                        End Try
                                    Next
                                End Using
                            End If
                            tran8.Commit()
                        End Using
                    End Using
                    ' Reached only when the stock-list phase ran to the end. An early Return skips
                    ' this second status refresh.
                    RaiseEvent updateDatabaseToShopify(StringTable.ReadAt6502Length16(), conn)
                Catch ex As Exception
                    LogError(StringTable.DecodeSlice58452Len22() & ex.Message, 1, False, "", "", 1, "", "", "")
                Finally
                    ' Runs on every exit path, including the Returns above, so the connection
                    ' never outlives the lock.
                    conn.Close()
                End Try
            Catch ex As Exception
                ' Catches failures from opening the connection, which happen before the inner Try
                ' and its Finally.
                LogError(StringTable.DecodeSlice57728Len22() & ex.Message, 1, False, "", "", 1, "", "", "")
            End Try
        End SyncLock

    End Sub
#Enable Warning BC42302 ' XML comment tag 'param' is not valid.


End Class
End Namespace
