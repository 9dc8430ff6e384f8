' Pulls item unit-of-measure records and payment-method records from a paged web API and copies
' them into the SQL database, one method per record kind, both built the same way. Each method
' holds a named lock, opens a connection through Utils.ConnectDB, and picks a full or an
' incremental refresh. It then pages through the API with an HttpClient that carries an
' authorization header built from AuthToken, stopping at a short or empty page. Only after every
' page has been read does it open a transaction, optionally run the full-refresh statements, write
' each record with an update-or-insert fallback, commit, and raise the class's database-update
' event with the open connection. Any API or parse failure logs through Utils.LogError and returns
' before the database is touched.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Net.Http
Imports App.Strings

Namespace SellaVik
Partial Public Class Service1

#Region "Constants/Properties"

#End Region

#Region "Public Functions"

#Region "DalrolioUserTablesAppLocal"

    ''' <summary>
    ''' When lastSyncd is Nothing or filter is non-empty, every record is requested and the
    ''' full-refresh path runs; otherwise only records changed since lastSyncd are requested. The
    ''' filter text is appended to the query unchanged.
    ''' </summary>
    Public Sub RefreshItemUOM(lastSyncd As DateTime?, filter As String)

        ' The object returned by LockManager.GetLock for this method's key is held for the whole
        ' run, HTTP paging and database writes included, so one run can hold it across several
        ' request timeouts.
        SyncLock LockManager.GetLock(StringTable.ReadAt42444Length28())

            Dim bFullRefresh As Boolean = False
            Dim odataFilter As String = ""

            Try
                Dim sqlUsed As String
                Dim sqlInsert As String
                Dim sqlUpdate As String
                ' Opened here but used only after all pages are fetched. Every return from the
                ' inner Try below passes through its Finally, which closes this connection.
                Dim connection As System.Data.SqlClient.SqlConnection = Utils.ConnectDB()

                ' This return comes before the inner Try, so Close is never called on a Nothing
                ' connection.
                If connection Is Nothing Then
                    Utils.LogError(StringTable.DecodeStringAt46684Len66(), 1, False, "", "", 1, "", "", "")
                    Exit Sub
                End If

                ' Example: with lastSyncd Nothing and filter empty, the run is a full refresh with
                ' no filter text. With lastSyncd set and filter empty, the run is incremental, and
                ' odataFilter is a fixed fragment followed by the date from Utils.FormatDate.
                If lastSyncd Is Nothing OrElse IsDBNull(lastSyncd) OrElse filter <> "" Then
                    bFullRefresh = True
                    If Utils.verbose = True Then
                        Utils.LogError(StringTable.ReadAt41866Length84(), 4, False, "", "", 1, "", "", "")
                    End If
                Else
                    odataFilter = StringTable.DecodeStringAt15992Len58() & Utils.FormatDate(lastSyncd, True, False, True)
                End If

                ' A non-empty filter has already forced a full refresh, so odataFilter is still
                ' empty here and the second fragment always introduces the filter.
                If filter <> "" Then
                    odataFilter = odataFilter & IIf(odataFilter <> "", StringTable.DecodeStringAt5230Len10() & filter, StringTable.DecodeStringAt2192Len18() & filter)
                End If

                Try

                    ' The endpoint text plus odataFilter goes into the settings. The loop then
                    ' sets the query string on each pass with the page size, the running record
                    ' count and the same odataFilter.
                    Dim apiConfig As ApiRecords.ApiConnectionSettings = Utils.CreateApiConfig(StringTable.ReadAt38540Length80() & odataFilter)

                    Using client As New HttpClient()

                        ' Applies to each GetAsync call separately. A timed-out request surfaces
                        ' as an exception and ends the run through the send-failure branch.
                        client.Timeout = TimeSpan.FromMinutes(3)

                        Dim response As HttpResponseMessage = Nothing

                        ' If AuthToken is still Nothing after CheckAuthToken, the method returns
                        ' without logging here. Using disposes the client, and the Finally closes
                        ' the connection.
                        CheckAuthToken(apiConfig)
                        If AuthToken Is Nothing Then Exit Sub

                        client.DefaultRequestHeaders.Authorization = New Headers.AuthenticationHeaderValue(StringTable.DecodeStringAt22456Len12(), AuthToken.AccessToken)
                        client.DefaultRequestHeaders.Accept.Add(New Headers.MediaTypeWithQualityHeaderValue(StringTable.DecodeStringAt35654Len32()))
                        Dim requestUri As Uri
                        Dim resultItemUOMs As New List(Of ApiRecords.ItemUnitMeasure)
                        Dim responseMessage As String

                        ' Reused across pages. Each deserialized page replaces it, and its items
                        ' are then copied into resultItemUOMs.
                        Dim resultItemUOMsTemp As New List(Of ApiRecords.ItemUnitMeasure)

                        ' Paging continues while the total is a positive multiple of PageSize,
                        ' because a full page means more may follow. Example with PageSize 100:
                        ' pages of 100 and then 37 give totals of 100 and 137. Since 137 Mod 100
                        ' is 37, the loop stops after two requests.
                        Do

                            ' The running total resultItemUOMs.Count follows PageSize in the
                            ' query, so each request asks for the page after the records already
                            ' collected. Example with PageSize 100: successive requests carry 0,
                            ' 100, 200.
                            Utils.SetQueryString(apiConfig, StringTable.ReadAt38540Length92() & PageSize & StringTable.DecodeStringAt31140Len14() & resultItemUOMs.Count & odataFilter)
                            requestUri = New Uri(apiConfig.getURI(""))
                            'send the request
                            Try
                                ' Result blocks the thread until the request finishes. A failure
                                ' arrives wrapped in an exception whose inner exception holds the
                                ' cause, which is why the handler below inspects InnerException
                                ' and GetBaseException.
                                response = client.GetAsync(requestUri).Result
                            Catch ex As Exception

                                ' Any send failure is logged and ends the run before the database
                                ' is touched. This one message combination has an entry of its own.
                                If ex.Message.IndexOf(StringTable.DecodeStringAt30570Len54()) > -1 AndAlso ex.InnerException IsNot Nothing AndAlso ex.InnerException.Message.IndexOf(StringTable.DecodeStringAt28886Len38()) > -1 Then
                                    Utils.LogError(StringTable.ReadAt34358Length124(), 1, False, "", "", 1, "", "", "")
                                Else
                                    Utils.LogError(StringTable.ReadAt31800Length24() & ex.GetBaseException().Message, 1, False, "", "", 1, "", "", "")
                                End If

                                Exit Sub
                            End Try

                            ' A non-success status, an empty body or a body that fails to parse
                            ' each logs and returns. Records gathered from earlier pages are
                            ' dropped, and the database stays unchanged.
                            If response.IsSuccessStatusCode Then

                                responseMessage = response.Content.ReadAsStringAsync().Result

                                Try
                                    If responseMessage <> "" Then
                                        ' Utils.LoadJsonArray extracts the record array from the
                                        ' response text, which is turned back into a string for
                                        ' JsonConvert.
                                        resultItemUOMsTemp = JsonConvert.DeserializeObject(Of List(Of ApiRecords.ItemUnitMeasure))(Utils.LoadJsonArray(responseMessage).ToString())

                                        ' An empty page ends paging even when resultItemUOMs
                                        ' already holds records. This happens when the total is an
                                        ' exact multiple of PageSize and the next request returns
                                        ' nothing.
                                        If resultItemUOMsTemp.Count > 0 Then
                                            resultItemUOMs.AddRange(resultItemUOMsTemp)
                                        Else
                                            Exit Do
                                        End If

                                    Else
                                        Utils.LogError(StringTable.ReadAt31800Length24() & response.ReasonPhrase, 1, False, "", "", 1, "", "", "")
                                        Exit Sub
                                    End If
                                Catch ex As Exception
                                    'Something was wrong with the response.
                                    Utils.LogError(StringTable.ReadAt31800Length24() & ex.Message, 1, False, "", "", 1, "", "", "")
                                    Exit Sub
                                End Try
                            Else
                                Utils.LogError(StringTable.ReadAt31800Length24() & response.ReasonPhrase, 1, False, "", "", 1, "", "", "")
                                Exit Sub
                            End If
                        Loop While resultItemUOMs.Count > 0 AndAlso resultItemUOMs.Count Mod PageSize = 0

                        If Utils.verbose = True Then
                            Utils.LogError(resultItemUOMs.Count & StringTable.ReadAt31064Length76(), 4, False, "", "", 1, "", "", "")
                        End If

                        ' All writes share one transaction. Disposing an uncommitted
                        ' SqlTransaction rolls it back, so any exception that escapes before
                        ' Commit leaves no rows written.
                        Using transactionLocal As System.Data.SqlClient.SqlTransaction = connection.BeginTransaction()

                            'Empty the tables if this was a full database refresh
                            If bFullRefresh Then

                                ' An exception from this statement is not caught here. It reaches
                                ' the outer handler, and the whole refresh is rolled back.
                                Using sqlCommand As New System.Data.SqlClient.SqlCommand(StringTable.ReadAt28462Length44(), connection)
                                    sqlCommand.Transaction = transactionLocal
                                    sqlCommand.ExecuteNonQuery()
                                End Using

                                ' A failure of this second statement is swallowed, so the rows are
                                ' still written when it errors.
                                Try
                                    Using sqlCommand1 As New System.Data.SqlClient.SqlCommand(StringTable.ReadAt27166Length174(), connection)
                                        sqlCommand1.Transaction = transactionLocal
                                        sqlCommand1.ExecuteNonQuery()
                                    End Using
                                Catch ex As Exception
                                End Try

                            End If

                            'Add/Update the rows
                            If resultItemUOMs.Count > 0 Then
                                ' Both statements are loaded even though only one starts, because
                                ' the row loop may switch between them.
                                sqlInsert = StringTable.ReadAt20738Length360()
                                sqlUpdate = StringTable.ReadAt4772Length336()

                                ' A full refresh starts with sqlInsert because the table was just
                                ' emptied. An incremental run starts with sqlUpdate.
                                If bFullRefresh Then
                                    sqlUsed = sqlInsert
                                Else
                                    sqlUsed = sqlUpdate
                                End If

                                ' One command object serves every row. Only the parameter values
                                ' change per row, and CommandText changes when a retry switches
                                ' statements.
                                Using sqlCommand2 As New System.Data.SqlClient.SqlCommand(sqlUsed, connection)

                                    ' Parameters are declared once by name and looked up by the
                                    ' same names in the loop, so the order of assignment below
                                    ' need not match the order here.
                                    sqlCommand2.Parameters.Add(StringTable.DecodeStringAt386Len10(), SqlDbType.NVarChar)
                                    sqlCommand2.Parameters.Add(StringTable.DecodeStringAt638Len6(), SqlDbType.NVarChar)
                                    sqlCommand2.Parameters.Add(StringTable.ReadAt4824Length12(), SqlDbType.Decimal)
                                    sqlCommand2.Parameters.Add(StringTable.ReadAt4854Length14(), SqlDbType.Decimal)
                                    sqlCommand2.Parameters.Add(StringTable.ReadAt4928Length12(), SqlDbType.Decimal)
                                    sqlCommand2.Parameters.Add(StringTable.ReadAt4958Length14(), SqlDbType.Decimal)
                                    sqlCommand2.Parameters.Add(StringTable.ReadAt5022Length14(), SqlDbType.Decimal)
                                    sqlCommand2.Parameters.Add(StringTable.ReadAt4990Length14(), SqlDbType.Decimal)

                                    sqlCommand2.Transaction = transactionLocal

                                    For i As Integer = 0 To resultItemUOMs.Count - 1

                                        ' The decimal measures are passed exactly as deserialized
                                        ' from the API.
                                        sqlCommand2.Parameters(StringTable.DecodeStringAt638Len6()).Value = resultItemUOMs(i).ItemNo
                                        sqlCommand2.Parameters(StringTable.DecodeStringAt386Len10()).Value = resultItemUOMs(i).Code
                                        sqlCommand2.Parameters(StringTable.ReadAt4824Length12()).Value = resultItemUOMs(i).QtyPerUnitOfMeasure
                                        sqlCommand2.Parameters(StringTable.ReadAt4854Length14()).Value = resultItemUOMs(i).Length
                                        sqlCommand2.Parameters(StringTable.ReadAt4928Length12()).Value = resultItemUOMs(i).Width
                                        sqlCommand2.Parameters(StringTable.ReadAt4958Length14()).Value = resultItemUOMs(i).Height
                                        sqlCommand2.Parameters(StringTable.ReadAt5022Length14()).Value = resultItemUOMs(i).Weight
                                        sqlCommand2.Parameters(StringTable.ReadAt4990Length14()).Value = resultItemUOMs(i).Cubage

                                        Try
                                            ' If the first statement touches no row, the row is
                                            ' sent again with sqlInsert. The new CommandText
                                            ' stays in effect for every later row.
                                            If sqlCommand2.ExecuteNonQuery() = 0 Then
                                                sqlCommand2.CommandText = sqlInsert
                                                sqlCommand2.ExecuteNonQuery()
                                            End If

                                        Catch ex As Exception

                                            ' A message containing the fixed text reruns the row
                                            ' as an update outside any Try. An error there escapes
                                            ' the loop and rolls back every row. Any other error
                                            ' is logged, and only that row is skipped.
                                            If ex.Message.Contains(StringTable.DecodeStringAt28962Len26()) Then
                                                sqlCommand2.CommandText = sqlUpdate
                                                sqlCommand2.ExecuteNonQuery()
                                            Else
                                                Utils.LogError(StringTable.ReadAt44746Length24() & ex.Message, 1, False, "", "", 1, "", "", "")
                                            End If

                                        End Try

                                    Next
                                End Using
                            End If

                            ' Reached after every row has been tried, including rows that were
                            ' logged and skipped. Those skipped rows are not tried again.
                            transactionLocal.Commit()

                            ' Raised after the commit, with the still-open connection, so handlers
                            ' run against the committed rows.
                            RaiseEvent updateDatabaseToShopify(StringTable.ReadAt4786Length14(), connection)

                            If Utils.verbose = True Then
                                Utils.LogError(StringTable.ReadAt52758Length56(), 4, False, "", "", 1, "", "", "")
                            End If

                        End Using

                    End Using

                    RaiseEvent updateDatabaseToShopify(StringTable.ReadAt4786Length14(), connection)

                Catch ex As Exception
                    ' Catches errors from building the API settings, from CheckAuthToken, and from
                    ' statements that escaped the row loop. By the time this runs, any open
                    ' transaction has already been disposed and rolled back.
                    Utils.LogError(StringTable.ReadAt50894Length24() & ex.Message, 1, False, "", "", 1, "", "", "")
                Finally
                    ' Runs on every exit after the connection check, including the early returns
                    ' inside the paging loop.
                    connection.Close()
                End Try
            Catch ex As Exception

                ' Catches what the inner handler does not, such as an exception thrown by
                ' Utils.ConnectDB or by Close.
                Utils.LogError(StringTable.ReadAt50262Length24() & ex.Message, 1, False, "", "", 1, "", "", "")
            End Try

        End SyncLock
    End Sub

    ''' <summary>
    ''' Follows the same flow and rules as RefreshItemUOM, with its own lock key, endpoint, log
    ''' texts and statements. The fetched records are deserialized as ApiRecords.CustomerRecord.
    ''' </summary>
    Public Sub RefreshPaymentMethods(lastSyncd As DateTime?, filter As String)

        ' Uses its own key, so holding this lock does not by itself block RefreshItemUOM unless
        ' GetLock returns the same object for both keys.
        SyncLock LockManager.GetLock(StringTable.ReadAt49812Length42())

            Dim bFullRefresh As Boolean = False
            Dim odataFilter As String = ""

            Try
                Dim sqlUsed As String
                Dim sqlInsert As String
                Dim sqlUpdate As String
                Dim connection As System.Data.SqlClient.SqlConnection = Utils.ConnectDB()

                If connection Is Nothing Then
                    Utils.LogError(StringTable.DecodeStringAt46684Len66(), 1, False, "", "", 1, "", "", "")
                    Exit Sub
                End If

                ' Same rule as above: a non-empty filter forces a full refresh even when lastSyncd
                ' is set.
                If lastSyncd Is Nothing OrElse IsDBNull(lastSyncd) OrElse filter <> "" Then
                    bFullRefresh = True
                    If Utils.verbose = True Then
                        Utils.LogError(StringTable.ReadAt47038Length92(), 4, False, "", "", 1, "", "", "")
                    End If
                Else
                    odataFilter = StringTable.DecodeStringAt15992Len58() & Utils.FormatDate(lastSyncd, True, False, True)
                End If

                If filter <> "" Then
                    ' Like RefreshItemUOM, odataFilter is always empty here, because a non-empty
                    ' filter has already forced a full refresh.
                    odataFilter = odataFilter & IIf(odataFilter <> "", StringTable.DecodeStringAt5230Len10() & filter, StringTable.DecodeStringAt2192Len18() & filter)
                End If

                Try

                    ' The endpoint text plus odataFilter goes into the settings. The loop
                    ' reapplies odataFilter on every page.
                    Dim apiConfig As ApiRecords.ApiConnectionSettings = Utils.CreateApiConfig(StringTable.ReadAt28390Length72() & odataFilter)

                    Using client As New HttpClient()

                        client.Timeout = TimeSpan.FromMinutes(3)

                        Dim response As HttpResponseMessage = Nothing

                        CheckAuthToken(apiConfig)
                        If AuthToken Is Nothing Then Exit Sub

                        client.DefaultRequestHeaders.Authorization = New Headers.AuthenticationHeaderValue(StringTable.DecodeStringAt22456Len12(), AuthToken.AccessToken)
                        client.DefaultRequestHeaders.Accept.Add(New Headers.MediaTypeWithQualityHeaderValue(StringTable.DecodeStringAt35654Len32()))
                        Dim requestUri As Uri
                        ' Only Code, DisplayName, haIsCredit, haIsChecking and SystemModifiedAt
                        ' from each record reach the database.
                        Dim resultPaymentMethods As New List(Of ApiRecords.CustomerRecord)
                        Dim responseMessage As String

                        Dim resultPaymentMethodsTemp As New List(Of ApiRecords.CustomerRecord)

                        ' Paging stops on an empty page or when the total stops being a multiple
                        ' of PageSize. Example with PageSize 50: pages of 50, 50 and 12 give 100
                        ' and then 112, which ends the loop.
                        Do

                            ' The offset is the number of records already collected, so page n
                            ' asks for records after (n - 1) times PageSize when earlier pages
                            ' were full.
                            Utils.SetQueryString(apiConfig, StringTable.ReadAt32950Length84() & PageSize & StringTable.DecodeStringAt31140Len14() & resultPaymentMethods.Count & odataFilter)
                            requestUri = New Uri(apiConfig.getURI(""))
                            'send the request
                            Try
                                response = client.GetAsync(requestUri).Result
                            Catch ex As Exception

                                If ex.Message.IndexOf(StringTable.DecodeStringAt30570Len54()) > -1 AndAlso ex.InnerException IsNot Nothing AndAlso ex.InnerException.Message.IndexOf(StringTable.DecodeStringAt28886Len38()) > -1 Then
                                    Utils.LogError(StringTable.ReadAt41340Length114(), 1, False, "", "", 1, "", "", "")
                                Else
                                    Utils.LogError(StringTable.ReadAt50492Length22() & ex.GetBaseException().Message, 1, False, "", "", 1, "", "", "")
                                End If

                                ' Any send failure is logged and ends the run with no database
                                ' change. The matched message pair has an entry of its own.
                                Exit Sub
                            End Try

                            ' As in RefreshItemUOM, every failure branch below returns before the
                            ' transaction opens, so earlier pages never reach the database.
                            If response.IsSuccessStatusCode Then

                                responseMessage = response.Content.ReadAsStringAsync().Result

                                Try
                                    If responseMessage <> "" Then
                                        resultPaymentMethodsTemp = JsonConvert.DeserializeObject(Of List(Of ApiRecords.CustomerRecord))(Utils.LoadJsonArray(responseMessage).ToString())

                                        If resultPaymentMethodsTemp.Count > 0 Then
                                            resultPaymentMethods.AddRange(resultPaymentMethodsTemp)
                                        Else
                                            Exit Do
                                        End If

                                    Else
                                        Utils.LogError(StringTable.ReadAt50492Length22() & response.ReasonPhrase, 1, False, "", "", 1, "", "", "")
                                        Exit Sub
                                    End If
                                Catch ex As Exception
                                    'Something was wrong with the response.
                                    Utils.LogError(StringTable.ReadAt50492Length22() & ex.Message, 1, False, "", "", 1, "", "", "")
                                    Exit Sub
                                End Try
                            Else
                                Utils.LogError(StringTable.ReadAt50492Length22() & response.ReasonPhrase, 1, False, "", "", 1, "", "", "")
                                Exit Sub
                            End If
                        Loop While resultPaymentMethods.Count > 0 AndAlso resultPaymentMethods.Count Mod PageSize = 0

                        If Utils.verbose = True Then
                            Utils.LogError(resultPaymentMethods.Count & StringTable.ReadAt37778Length78(), 4, False, "", "", 1, "", "", "")
                        End If

                        ' One transaction covers the full-refresh statements and every row. An
                        ' exception that escapes before Commit leaves the tables as they were.
                        Using transactionLocal As System.Data.SqlClient.SqlTransaction = connection.BeginTransaction()

                            'Empty the tables if this was a full database refresh
                            If bFullRefresh Then

                                Using sqlCommand As New System.Data.SqlClient.SqlCommand(StringTable.ReadAt5610Length52(), connection)
                                    sqlCommand.Transaction = transactionLocal
                                    sqlCommand.ExecuteNonQuery()
                                End Using

                                Try
                                    ' A failure here is swallowed, and the refresh continues with
                                    ' the rows.
                                    Using sqlCommand1 As New System.Data.SqlClient.SqlCommand(StringTable.ReadAt33230Length182(), connection)
                                        sqlCommand1.Transaction = transactionLocal
                                        sqlCommand1.ExecuteNonQuery()
                                    End Using
                                Catch ex As Exception
                                End Try

                            End If

                            'Add/Update the rows
                            If resultPaymentMethods.Count > 0 Then
                                sqlInsert = StringTable.ReadAt28516Length334()
                                sqlUpdate = StringTable.ReadAt14708Length310()

                                If bFullRefresh Then
                                    sqlUsed = sqlInsert
                                Else
                                    sqlUsed = sqlUpdate
                                End If

                                ' The statement chosen here is only the starting one. Retries in
                                ' the loop may change CommandText for the remaining rows.
                                Using sqlCommand2 As New System.Data.SqlClient.SqlCommand(sqlUsed, connection)

                                    ' Five named parameters with fixed types: two text, one
                                    ' date-time and two bit flags. Their values are filled per
                                    ' record in the loop.
                                    sqlCommand2.Parameters.Add(StringTable.ReadAt15002Length16(), SqlDbType.NVarChar)
                                    sqlCommand2.Parameters.Add(StringTable.DecodeStringAt1048Len10(), SqlDbType.NVarChar)
                                    sqlCommand2.Parameters.Add(StringTable.DecodeStringAt438Len20(), SqlDbType.DateTime)
                                    sqlCommand2.Parameters.Add(StringTable.ReadAt14946Length18(), SqlDbType.Bit)
                                    sqlCommand2.Parameters.Add(StringTable.ReadAt2346Length16(), SqlDbType.Bit)

                                    sqlCommand2.Transaction = transactionLocal

                                    For i As Integer = 0 To resultPaymentMethods.Count - 1

                                        sqlCommand2.Parameters(StringTable.ReadAt15002Length16()).Value = resultPaymentMethods(i).Code

                                        ' DBNull.Value is what ADO.NET sends as SQL NULL. A
                                        ' missing display name is stored as NULL instead of
                                        ' leaving the parameter without a value.
                                        If resultPaymentMethods(i).DisplayName IsNot Nothing Then
                                            sqlCommand2.Parameters(StringTable.DecodeStringAt1048Len10()).Value = resultPaymentMethods(i).DisplayName
                                        Else
                                            sqlCommand2.Parameters(StringTable.DecodeStringAt1048Len10()).Value = DBNull.Value
                                        End If

                                        ' The two flags fill the Bit parameters, and
                                        ' SystemModifiedAt fills the DateTime parameter, each as
                                        ' deserialized.
                                        sqlCommand2.Parameters(StringTable.ReadAt14946Length18()).Value = resultPaymentMethods(i).haIsCredit
                                        sqlCommand2.Parameters(StringTable.ReadAt2346Length16()).Value = resultPaymentMethods(i).haIsChecking
                                        sqlCommand2.Parameters(StringTable.DecodeStringAt438Len20()).Value = resultPaymentMethods(i).SystemModifiedAt

                                        Try
                                            ' Same retry rule as RefreshItemUOM. Zero rows
                                            ' affected switches to sqlInsert, and a matching
                                            ' error message switches to sqlUpdate. The switched
                                            ' CommandText stays in effect for the remaining rows.
                                            If sqlCommand2.ExecuteNonQuery() = 0 Then
                                                sqlCommand2.CommandText = sqlInsert
                                                sqlCommand2.ExecuteNonQuery()
                                            End If

                                        Catch ex As Exception

                                            ' Only a message containing the fixed text leads to an
                                            ' update retry. That retry sits outside any Try, so
                                            ' its failure rolls back all rows. Any other error is
                                            ' logged, and only that row is skipped.
                                            If ex.Message.Contains(StringTable.DecodeStringAt28962Len26()) Then
                                                sqlCommand2.CommandText = sqlUpdate
                                                sqlCommand2.ExecuteNonQuery()
                                            Else
                                                Utils.LogError(StringTable.ReadAt2122Length22() & ex.Message, 1, False, "", "", 1, "", "", "")
                                            End If

                                        End Try

                                    Next
                                End Using
                            End If

                            ' Commits every row that succeeded, including when some rows were
                            ' logged and skipped.
                            transactionLocal.Commit()

                            ' Raised after the commit with the open connection, under this
                            ' method's own key text.
                            RaiseEvent updateDatabaseToShopify(StringTable.ReadAt1124Length22(), connection)

                            If Utils.verbose = True Then
                                Utils.LogError(StringTable.ReadAt51760Length64(), 4, False, "", "", 1, "", "", "")
                            End If

                        End Using

                    End Using

                    RaiseEvent updateDatabaseToShopify(StringTable.ReadAt1124Length22(), connection)

                Catch ex As Exception
                    ' Reached by errors from settings, CheckAuthToken, or statements that escaped
                    ' the row loop, after any open transaction has been rolled back.
                    Utils.LogError(StringTable.ReadAt44418Length22() & ex.Message, 1, False, "", "", 1, "", "", "")
                Finally
                    ' Closes the connection on every path after the connection check, including
                    ' early returns from the paging loop.
                    connection.Close()
                End Try
            Catch ex As Exception

                ' Catches failures the inner handler does not, such as an exception from
                ' Utils.ConnectDB or from Close.
                Utils.LogError(StringTable.ReadAt57456Length22() & ex.Message, 1, False, "", "", 1, "", "", "")
            End Try

        End SyncLock
    End Sub

#End Region

#End Region

End Class
End Namespace
