' Copies shipment methods and reason codes from a remote web API into local SQL tables, then
' raises updateDatabaseToShopify so handlers can push the changes on. Each refresh runs under a
' named lock and opens its own connection. It picks a full or incremental refresh from lastSyncd
' and filter, then pages through the API with a skip equal to the rows already fetched, stopping
' at a short or empty page. It writes every fetched row inside one transaction, updating or
' inserting as needed, and commits before raising the event. Both routines read the shared
' AuthToken (set by CheckAuthToken) and PageSize, and any failure is logged rather than thrown.
Imports System.Data.SqlClient
Imports System.Net.Http
Imports Newtonsoft.Json
Imports SellaVik.Utils
Imports App.Strings.ApiRecords

Namespace SellaVik
Partial Public Class Service1

#Region "Refresh BC Shipment Methods"
    ''' <summary>
    ''' Refreshes the local shipment-method table; a missing lastSyncd or a non-empty filter forces
    ''' a full reload, otherwise only records modified since lastSyncd are fetched and written back
    ''' as updates.
    ''' </summary>
    Public Sub RefreshShipMethods(ByVal lastSyncd As Nullable(Of Date), ByVal filter As String)
        ' Callers that get the same lock object from LockManager run this refresh one at a time,
        ' so two refreshes cannot interleave their truncate and insert steps.
        SyncLock LockManager.GetLock(My.Resources.RefreshShipMethodsLock)
            Dim fullRefresh As Boolean = False
            Dim odataFilter As String = ""
            Try
                Dim commandSQL As String
                'get the conneciton
                Dim cn As SqlConnection = Utils.ConnectDB()
                ' No connection means no work; this Return leaves before the outer Finally, which
                ' would otherwise call Close on Nothing.
                If cn Is Nothing Then
                    Utils.LogError(My.Resources.MsgNoConnection, 1, False, "", "", 1, "", "", "")
                    Return
                End If
                'get rows from BC
                If (Not lastSyncd.HasValue) OrElse IsDBNull(lastSyncd) OrElse filter <> "" Then
                    fullRefresh = True
                    If Utils.verbose Then Utils.LogError(My.Resources.MsgNewRefresh, 4, False, "", "", 1, "", "", "")
                Else
                    ' Incremental mode limits the request to records whose modification time is
                    ' later than lastSyncd, formatted by Utils.FormatDate.
                    odataFilter = My.Resources.MsgBCModTimeFilter & Utils.FormatDate(lastSyncd, True, False, True)
                End If

                'filter  shipmentmethodcode
                If filter <> "" Then
                    ' A non-empty filter already forced a full refresh above, so odataFilter is
                    ' still empty here and the code filter is joined with MsgFilterAndCode.
                    odataFilter = CStr(odataFilter & IIf(odataFilter <> "", My.Resources.MsgFilterAdd & filter, My.Resources.MsgFilterAndCode & filter))
                End If

                Try
                    Try
                        'Get the record from BC
                        Dim apiSettings As ApiConnectionSettings = Utils.CreateApiConfig(My.Resources.MsgGetShipMethods & odataFilter)
                        Utils.SetQueryString(apiSettings, "")
                        ' A new client is created per refresh with a three-minute timeout; the
                        ' Finally below disposes it on every exit, including the early Returns.
                        Dim client As HttpClient = New HttpClient
                        Try
                            client.Timeout = TimeSpan.FromMinutes(3)
                            Dim rsp As HttpResponseMessage = Nothing
                            ' CheckAuthToken is expected to leave a usable token in the shared
                            ' AuthToken; if it stays Nothing the refresh quits, and the Finally
                            ' blocks still dispose the client and close the connection.
                            CheckAuthToken(apiSettings)
                            If AuthToken Is Nothing Then
                                Return
                            End If
                            client.DefaultRequestHeaders.Authorization = New System.Net.Http.Headers.AuthenticationHeaderValue(My.Resources.HttpAuthorizationBearer, AuthToken.AccessToken)
                            client.DefaultRequestHeaders.Accept.Add(New System.Net.Http.Headers.MediaTypeWithQualityHeaderValue(My.Resources.HttpJSON))
                            Dim requestUri As Uri
                            ' myShipMethods accumulates every page, and its Count doubles as the
                            ' skip offset for the next request.
                            Dim myShipMethods As New List(Of ShipmentMethod)
                            Dim rspBody As String
                            Dim bcShipMethods As New List(Of ShipmentMethod)
                            Do
                                ' Each pass asks for PageSize rows after skipping those already
                                ' collected. With PageSize 100, the third request skips 200.
                                Utils.SetQueryString(apiSettings, My.Resources.MsgShipMethodsRequest & PageSize & My.Resources.MsgBCSkip & myShipMethods.Count & odataFilter) 'call REST Method

                                requestUri = New Uri(apiSettings.getURI(""))
                                Try
                                    ' Because .Result blocks, failures arrive wrapped, so the
                                    ' outer message is matched for a timeout and the inner message
                                    ' confirms it. A timeout is logged only when both match, and
                                    ' any other error is logged with its base exception. Either
                                    ' way the refresh stops without touching the table.
                                    rsp = client.GetAsync(requestUri).Result
                                Catch ex As Exception
                                    If ex.Message.IndexOf(My.Resources.MsgTimeoutPattern) > -1 Then
                                        If ex.InnerException IsNot Nothing Then
                                            If ex.InnerException.Message.IndexOf(My.Resources.MsgInnerTimeoutPattern) > -1 Then
                                                Utils.LogError(My.Resources.MsgTimedOut, 1, False, "", "", 1, "", "", "")
                                            End If
                                        End If
                                    Else
                                        Utils.LogError(My.Resources.MsgBCShipMethodsError & ex.GetBaseException().Message, 1, False, "", "", 1, "", "", "")
                                    End If
                                    Return
                                End Try
                                ' Any non-success status ends the refresh before the transaction,
                                ' so the local table keeps its old rows.
                                If rsp.IsSuccessStatusCode Then

                                    rspBody = rsp.Content.ReadAsStringAsync.Result
                                    Try

                                        If rspBody <> "" Then
                                            ' The body goes through Utils.LoadJsonArray, is turned
                                            ' back into text and then deserialized into the list.
                                            ' A parse error lands in the catch below and ends the
                                            ' refresh.
                                            bcShipMethods = JsonConvert.DeserializeObject(Of List(Of ShipmentMethod))(Utils.LoadJsonArray(rspBody).ToString())
                                            If bcShipMethods.Count > 0 Then
                                                myShipMethods.AddRange(bcShipMethods)
                                            Else
                                                ' An empty page means the previous page held exactly
                                                ' the last rows, which happens when the total is an
                                                ' exact multiple of PageSize.
                                                Exit Do
                                            End If
                                        Else
                                            Utils.LogError(My.Resources.MsgBCShipMethodsError & rsp.ReasonPhrase, 1, False, "", "", 1, "", "", "")
                                            Return
                                        End If
                                    Catch ex As Exception
                                        Utils.LogError(My.Resources.MsgBCShipMethodsError & ex.Message, 1, False, "", "", 1, "", "", "")
                                        Return
                                    End Try
                                Else
                                    Utils.LogError(My.Resources.MsgBCShipMethodsError & rsp.ReasonPhrase, 1, False, "", "", 1, "", "", "")
                                    Return
                                End If
                            Loop While myShipMethods.Count > 0 AndAlso myShipMethods.Count Mod PageSize = 0
                            If Utils.verbose Then Utils.LogError(myShipMethods.Count & My.Resources.MsgGetShipMethodsCount, 4, False, "", "", 1, "", "", "")

                            'load list of Shipment Method in BC into the local table
                            Dim tran As SqlTransaction = cn.BeginTransaction()
                            Try
                                'if new refresh delete the old ones from the db
                                If fullRefresh Then
                                    ' A full refresh first empties the table with the truncate
                                    ' statement, then runs a second delete whose exceptions are
                                    ' swallowed so that it cannot stop the reload.
                                    Dim deleteCmd As New SqlCommand(My.Resources.SQLTruncShipMethods, cn)
                                    Try
                                        deleteCmd.Transaction = tran
                                        deleteCmd.ExecuteNonQuery()
                                    Finally
                                        If deleteCmd IsNot Nothing Then
                                            deleteCmd.Dispose()
                                        End If
                                    End Try

                                    Try
                                        Dim delShipMethodsCmd As New SqlCommand(My.Resources.SQLDelShipMethods, cn)
                                        Try
                                            delShipMethodsCmd.Transaction = tran
                                            delShipMethodsCmd.ExecuteNonQuery()
                                        Finally
                                            If delShipMethodsCmd IsNot Nothing Then
                                                delShipMethodsCmd.Dispose()
                                            End If
                                        End Try
                                    Catch ex As Exception
                                    End Try
                                End If

                                ' When nothing was fetched, no rows are written, but Commit still
                                ' runs, so a full refresh that returns zero rows leaves the table
                                ' empty.
                                If myShipMethods.Count > 0 Then
                                    Dim InsertSQL As String = My.Resources.SQLInsertShipMethods
                                    Dim updateSQL As String = My.Resources.SQLUpdateShipMethods
                                    ' A full refresh starts with the insert statement because the
                                    ' table was just cleared. An incremental refresh starts with
                                    ' the update, since most changed records should already exist.
                                    If fullRefresh Then
                                        commandSQL = InsertSQL
                                    Else
                                        commandSQL = updateSQL
                                    End If
                                    'put the data into the table
                                    Dim InsertCmd As New SqlCommand(commandSQL, cn)
                                    Try
                                        ' The parameters are added once and reused; each row only
                                        ' overwrites their values.
                                        InsertCmd.Parameters.Add(My.Resources.ColName_ColBCID, SqlDbType.UniqueIdentifier)
                                        InsertCmd.Parameters.Add(My.Resources.ColName_ColCode, SqlDbType.NVarChar)
                                        InsertCmd.Parameters.Add(My.Resources.ColName_ColDescription, SqlDbType.NVarChar)
                                        InsertCmd.Parameters.Add(My.Resources.ColName_ColBCModTime, SqlDbType.DateTime)
                                        InsertCmd.Transaction = tran
                                        For i As Integer = 0 To myShipMethods.Count - 1
                                            InsertCmd.Parameters(My.Resources.ColName_ColBCID).Value = myShipMethods(i).Id
                                            InsertCmd.Parameters(My.Resources.ColName_ColCode).Value = myShipMethods(i).Code
                                            ' A missing DisplayName is stored as a database NULL
                                            ' rather than passing Nothing as the parameter value.
                                            If myShipMethods(i).DisplayName IsNot Nothing Then
                                                InsertCmd.Parameters(My.Resources.ColName_ColDescription).Value = myShipMethods(i).DisplayName
                                            Else
                                                InsertCmd.Parameters(My.Resources.ColName_ColDescription).Value = DBNull.Value
                                            End If
                                            InsertCmd.Parameters(My.Resources.ColName_ColBCModTime).Value = myShipMethods(i).LastModifiedDateTime

                                            Try
                                                ' When the update matches no row, the record is new,
                                                ' so the same parameters are run again as an insert.
                                                ' CommandText is not restored afterwards, so later
                                                ' rows run whichever statement was last set.
                                                If InsertCmd.ExecuteNonQuery() = 0 Then
                                                    InsertCmd.CommandText = InsertSQL
                                                    InsertCmd.ExecuteNonQuery()

                                                End If
                                            Catch ex As Exception
                                                ' A duplicate-key error, detected by matching the
                                                ' RowDuplicate text, means the row already exists,
                                                ' so the command switches to the update and reruns.
                                                ' That rerun has no catch of its own, so its failure
                                                ' rolls back the whole transaction. Other errors are
                                                ' logged and the loop moves on to the next row.
                                                If ex.Message.Contains(My.Resources.RowDuplicate) Then
                                                    InsertCmd.CommandText = updateSQL
                                                    InsertCmd.ExecuteNonQuery()
                                                Else
                                                    Utils.LogError(My.Resources.MsgErrorUpdatingTempShipMethods & ex.Message, 1, False, "", "", 1, "", "", "")
                                                End If
                                            End Try
                                        Next
                                    Finally
                                        If InsertCmd IsNot Nothing Then
                                            InsertCmd.Dispose()
                                        End If
                                    End Try
                                End If

                                ' The event is raised only after the rows are committed, and
                                ' handlers receive the still-open connection, which is closed in
                                ' the outer Finally.
                                tran.Commit()

                                RaiseEvent updateDatabaseToShopify(My.Resources.I_RShipMethods, cn)
                                If Utils.verbose Then Utils.LogError(My.Resources.MsgShipMethodsRefreshed, 4, False, "", "", 1, "", "", "")
                            Finally
                                If tran IsNot Nothing Then
                                    tran.Dispose()
                                End If
                            End Try
                        Finally
                            If client IsNot Nothing Then
                                client.Dispose()
                            End If
                        End Try
                        RaiseEvent updateDatabaseToShopify(My.Resources.I_RShipMethods, cn)
                    Catch ex As Exception
                        Utils.LogError(My.Resources.MsgErrorRefreshingShipMethods & ex.Message, 1, False, "", "", 1, "", "", "")
                    End Try
                Finally
                    ' This closes the connection on every path after it was opened, including the
                    ' Returns for a missing token, request failures and bad responses.
                    cn.Close()
                End Try
            Catch ex As Exception
                ' This catches failures outside the inner handlers, such as an exception thrown by
                ' Utils.ConnectDB, and logs them so that no exception reaches the caller.
                Utils.LogError(My.Resources.MsgFailedShipMethodRefresh & ex.Message, 1, False, "", "", 1, "", "", "")
            End Try
        End SyncLock
    End Sub
#End Region
#Region "Refresh BC reason codes"
    ''' <summary>
    ''' Refreshes the local reason-code table with the same full or incremental rules, paging,
    ''' transaction and update-or-insert steps as RefreshShipMethods, using List(Of ItemGroup) as
    ''' the deserialization type.
    ''' </summary>
    Public Sub RefreshReasonCodes(ByVal lastSyncd As Nullable(Of Date), ByVal filter As String)
        ' Uses its own lock name, so repeated reason-code refreshes are serialized the same way
        ' shipment-method refreshes are.
        SyncLock LockManager.GetLock(My.Resources.RefreshReasonCodesLock)
            Dim fullRefresh As Boolean = False
            Dim odataFilter As String = ""
            Try
                Dim commandSQL As String
                'get the conneciton
                Dim cn As SqlConnection = Utils.ConnectDB()
                If cn Is Nothing Then
                    Utils.LogError(My.Resources.MsgNoConnection, 1, False, "", "", 1, "", "", "")
                    Return
                End If
                'get rows from BC
                If (Not lastSyncd.HasValue) OrElse IsDBNull(lastSyncd) OrElse filter <> "" Then
                    fullRefresh = True
                    If Utils.verbose Then Utils.LogError(My.Resources.MsgNewRefresh, 4, False, "", "", 1, "", "", "")
                Else
                    ' The incremental filter text comes from MsgBCfilterReasonCodes, followed by
                    ' lastSyncd formatted by Utils.FormatDate.
                    odataFilter = My.Resources.MsgBCfilterReasonCodes & Utils.FormatDate(lastSyncd, True, False, True)
                End If

                If filter <> "" Then
                    ' A filter already forced a full refresh, so odataFilter is empty at this
                    ' point and MsgFilterAndCode joins the code filter.
                    odataFilter = CStr(odataFilter & IIf(odataFilter <> "", My.Resources.MsgFilterAdd & filter, My.Resources.MsgFilterAndCode & filter))
                End If

                Try
                    Try
                        'Get the record from BC
                        Dim apiSettings As ApiConnectionSettings = Utils.CreateApiConfig(My.Resources.MsgGetReasonCodes & odataFilter)
                        Dim client As HttpClient = New HttpClient
                        Try
                            client.Timeout = TimeSpan.FromMinutes(3)
                            Dim rsp As HttpResponseMessage = Nothing
                            CheckAuthToken(apiSettings)
                            ' Without a token the method returns, and the Finally blocks still
                            ' dispose the client and close the connection.
                            If AuthToken Is Nothing Then
                                Return
                            End If
                            client.DefaultRequestHeaders.Authorization = New System.Net.Http.Headers.AuthenticationHeaderValue(My.Resources.HttpAuthorizationBearer, AuthToken.AccessToken)
                            client.DefaultRequestHeaders.Accept.Add(New System.Net.Http.Headers.MediaTypeWithQualityHeaderValue(My.Resources.HttpJSON))
                            Dim requestUri As Uri
                            Dim myReasonCodes As New List(Of ItemGroup)
                            Dim rspBody As String
                            Dim bcReasonCodes As New List(Of ItemGroup)
                            Do
                                ' The skip value is the number of reason codes collected so far,
                                ' so each request continues where the previous page ended.
                                Utils.SetQueryString(apiSettings, My.Resources.MsgReasonCodesRequest & PageSize & My.Resources.MsgBCSkip & myReasonCodes.Count & odataFilter) 'call REST Method

                                requestUri = New Uri(apiSettings.getURI(""))
                                Try
                                    ' Timeout failures log MsgReasonCodesTimedOut only when both
                                    ' the outer and inner messages match; every failure here ends
                                    ' the refresh before any database write.
                                    rsp = client.GetAsync(requestUri).Result
                                Catch ex As Exception
                                    If ex.Message.IndexOf(My.Resources.MsgTimeoutPattern) > -1 Then
                                        If ex.InnerException IsNot Nothing Then
                                            If ex.InnerException.Message.IndexOf(My.Resources.MsgInnerTimeoutPattern) > -1 Then
                                                Utils.LogError(My.Resources.MsgReasonCodesTimedOut, 1, False, "", "", 1, "", "", "")
                                            End If
                                        End If
                                    Else
                                        Utils.LogError(My.Resources.MsgBCReasonCodesError & ex.GetBaseException().Message, 1, False, "", "", 1, "", "", "")
                                    End If
                                    Return
                                End Try
                                If rsp.IsSuccessStatusCode Then

                                    rspBody = rsp.Content.ReadAsStringAsync.Result
                                    Try

                                        If rspBody <> "" Then
                                            ' A body that cannot be parsed throws into the catch
                                            ' below, which logs the error and returns without
                                            ' starting the transaction.
                                            bcReasonCodes = JsonConvert.DeserializeObject(Of List(Of ItemGroup))(Utils.LoadJsonArray(rspBody).ToString())
                                            If bcReasonCodes.Count > 0 Then
                                                myReasonCodes.AddRange(bcReasonCodes)
                                            Else
                                                Exit Do
                                            End If
                                        Else
                                            Utils.LogError(My.Resources.MsgBCReasonCodesError & rsp.ReasonPhrase, 1, False, "", "", 1, "", "", "")
                                            Return
                                        End If
                                    Catch ex As Exception
                                        Utils.LogError(My.Resources.MsgBCReasonCodesError & ex.Message, 1, False, "", "", 1, "", "", "")
                                        Return
                                    End Try
                                Else
                                    Utils.LogError(My.Resources.MsgBCReasonCodesError & rsp.ReasonPhrase, 1, False, "", "", 1, "", "", "")
                                    Return
                                End If
                            Loop While myReasonCodes.Count > 0 AndAlso myReasonCodes.Count Mod PageSize = 0
                            If Utils.verbose Then Utils.LogError(myReasonCodes.Count & My.Resources.MsgGetReasonCodesCount, 4, False, "", "", 1, "", "", "")

                            ' The truncate, the extra delete and all row writes commit or roll
                            ' back together.
                            Dim tran As SqlTransaction = cn.BeginTransaction()
                            Try
                                'if new refresh delete the old ones from the db
                                If fullRefresh Then
                                    Dim deleteCmd As New SqlCommand(My.Resources.SQLTruncReasonCodes, cn)

                                    Try
                                        deleteCmd.Transaction = tran
                                        deleteCmd.ExecuteNonQuery()
                                    Finally
                                        If deleteCmd IsNot Nothing Then
                                            deleteCmd.Dispose()
                                        End If
                                    End Try

                                    Try
                                        ' Errors from this second delete are discarded so that the
                                        ' reload can continue after the truncate.
                                        Dim delReasonCodesCmd As New SqlCommand(My.Resources.SQLDelReasonCodes, cn)
                                        Try
                                            delReasonCodesCmd.Transaction = tran
                                            delReasonCodesCmd.ExecuteNonQuery()
                                        Finally
                                            If delReasonCodesCmd IsNot Nothing Then
                                                delReasonCodesCmd.Dispose()
                                            End If
                                        End Try
                                    Catch ex As Exception
                                    End Try
                                End If


                                ' With zero rows fetched, only the deletes, if any, are committed.
                                If myReasonCodes.Count > 0 Then
                                    Dim InsertSQL As String = My.Resources.SQLInsertReasonCodes
                                    Dim updateSQL As String = My.Resources.SQLUpdateReasonCodes
                                    If fullRefresh Then
                                        commandSQL = InsertSQL
                                    Else
                                        commandSQL = updateSQL
                                    End If

                                    Dim InsertCmd As New SqlCommand(commandSQL, cn)
                                    Try
                                        InsertCmd.Parameters.Add(My.Resources.ColName_ColCode, SqlDbType.NVarChar)
                                        InsertCmd.Parameters.Add(My.Resources.ColName_ColDescription, SqlDbType.NVarChar)
                                        ' Six parameters are bound here, including a bit for the
                                        ' stock-level flag and a decimal for the discount value.
                                        InsertCmd.Parameters.Add(My.Resources.ColName_ColType, SqlDbType.NVarChar)
                                        InsertCmd.Parameters.Add(My.Resources.ColName_ColAffectsStockLevel, SqlDbType.Bit)
                                        InsertCmd.Parameters.Add(My.Resources.ColName_ColDefaultLocationCode, SqlDbType.NVarChar)
                                        InsertCmd.Parameters.Add(My.Resources.ColName_ColRcDiscount, SqlDbType.Decimal)
                                        InsertCmd.Transaction = tran
                                        For i As Integer = 0 To myReasonCodes.Count - 1
                                            InsertCmd.Parameters(My.Resources.ColName_ColCode).Value = myReasonCodes(i).Code
                                            InsertCmd.Parameters(My.Resources.ColName_ColType).Value = myReasonCodes(i).haType
                                            ' Description and DefaultLocationCode may be Nothing
                                            ' and are stored as NULL; the other values are
                                            ' assigned as they come.
                                            If myReasonCodes(i).Description IsNot Nothing Then
                                                InsertCmd.Parameters(My.Resources.ColName_ColDescription).Value = myReasonCodes(i).Description
                                            Else
                                                InsertCmd.Parameters(My.Resources.ColName_ColDescription).Value = DBNull.Value
                                            End If
                                            InsertCmd.Parameters(My.Resources.ColName_ColAffectsStockLevel).Value = myReasonCodes(i).haAffectStockLevel
                                            If myReasonCodes(i).DefaultLocationCode IsNot Nothing Then
                                                InsertCmd.Parameters(My.Resources.ColName_ColDefaultLocationCode).Value = myReasonCodes(i).DefaultLocationCode
                                            Else
                                                InsertCmd.Parameters(My.Resources.ColName_ColDefaultLocationCode).Value = DBNull.Value
                                            End If
                                            InsertCmd.Parameters(My.Resources.ColName_ColRcDiscount).Value = myReasonCodes(i).haRCDiscountVEL

                                            Try
                                                ' An update that matches no row falls back to an
                                                ' insert, and CommandText keeps the insert statement
                                                ' for the rows that follow.
                                                If InsertCmd.ExecuteNonQuery() = 0 Then
                                                    InsertCmd.CommandText = InsertSQL
                                                    InsertCmd.ExecuteNonQuery()

                                                End If
                                            Catch ex As Exception
                                                ' On a duplicate-key error the command switches to
                                                ' the update and reruns; if that rerun fails, the
                                                ' exception leaves the loop and the transaction
                                                ' rolls back.
                                                If ex.Message.Contains(My.Resources.RowDuplicate) Then
                                                    InsertCmd.CommandText = updateSQL
                                                    InsertCmd.ExecuteNonQuery()
                                                Else
                                                    Utils.LogError(My.Resources.MsgErrorUpdatingTempReasonCodes & ex.Message, 1, False, "", "", 1, "", "", "")
                                                End If
                                            End Try
                                        Next
                                    Finally
                                        If InsertCmd IsNot Nothing Then
                                            InsertCmd.Dispose()
                                        End If
                                    End Try
                                End If

                                ' The event carries the reason-code identifier and the open
                                ' connection, and is raised only after a successful Commit.
                                tran.Commit()
                                RaiseEvent updateDatabaseToShopify(My.Resources.I_RReasonCodes, cn)
                                If Utils.verbose Then Utils.LogError(My.Resources.MsgReasonCodesRefreshed, 4, False, "", "", 1, "", "", "")
                            Finally
                                If tran IsNot Nothing Then
                                    tran.Dispose()
                                End If
                            End Try
                        Finally
                            If client IsNot Nothing Then
                                client.Dispose()
                            End If
                        End Try
                        RaiseEvent updateDatabaseToShopify(My.Resources.I_RReasonCodes, cn)
                    Catch ex As Exception
                        Utils.LogError(My.Resources.MsgErrorRefreshingReasonCodes & ex.Message, 1, False, "", "", 1, "", "", "")
                    End Try
                Finally
                    ' Always closes the connection, including after early Returns from the paging
                    ' loop.
                    cn.Close()
                End Try
            Catch ex As Exception
                ' Logs failures not caught further in so that the refresh never throws to its
                ' caller.
                Utils.LogError(My.Resources.MsgFailedReasonCodesRefresh & ex.Message, 1, False, "", "", 1, "", "", "")
            End Try
        End SyncLock
    End Sub
#End Region
End Class
End Namespace
