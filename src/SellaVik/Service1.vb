Imports App.Strings
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Net.Http.Headers

Namespace SellaVik
Partial Public Class Service1
    ''' <summary>
    ''' Shared by every instance, so one token serves all runs. It is read only after CheckAuthToken
    ''' has been called.
    ''' </summary>
    Public Shared AuthToken As Microsoft.Identity.Client.AuthenticationResult
    ''' <summary>
    ''' SyncLock takes a monitor lock on this shared object and never waits on the Mutex itself.
    ''' Runs are therefore serialized across all instances in this process only.
    ''' </summary>
    Private Shared [SyncLock] As New System.Threading.Mutex
    Public BC_sync As Boolean
    Public syncFieldUpdated As Boolean

    ''' <summary>
    ''' Copies customers from the API into SQL. A missing or MinValue lastSyncd, or any filter,
    ''' clears the customer tables and reloads them. Otherwise only customers changed since
    ''' lastSyncd are fetched and upserted. All pages are gathered before any database write.
    ''' </summary>
    Public Sub RefreshCustomers(ByVal lastSyncd As Date?, ByVal filter As String)
        SyncLock [SyncLock]
            Dim fullSync As Boolean = False
            Dim customerFilter As String = ""
            Try
                Dim SQLconn As System.Data.SqlClient.SqlConnection = Utils.ConnectDB()
                ' BeginTransaction later needs an open connection, so ConnectDB must hand one
                ' back already open. Nothing ends the run before any request is made.
                If SQLconn Is Nothing Then
                    Utils.LogError(GetResourceString("NOSQLCONN"), 1)
                    Exit Sub
                End If
                ' Any non-empty filter takes the full-reload path, so the clearing statements run
                ' for filtered calls too. customerFilter therefore stays empty when the filter is
                ' added below.
                If lastSyncd Is Nothing OrElse lastSyncd = System.DateTime.MinValue OrElse filter <> "" Then
                    fullSync = True
                    If Utils.verbose = True Then Utils.LogError(GetResourceString("FULLSYNCRUN"), 4)
                Else
                    ' Incremental runs fetch only customers modified since lastSyncd. This text
                    ' goes into the endpoint and into each page request.
                    customerFilter = GetResourceString("CUSTMODIFIEDFILTER", Utils.FormatDate(lastSyncd, True, False, True))
                End If
                If filter <> "" Then
                    ' IIf evaluates both resource calls before it chooses one.
                    customerFilter = customerFilter & IIf(customerFilter <> "", GetResourceString("CUSTFILTERAND", filter), GetResourceString("CUSTFILTER", filter))
                End If
                Try
                    Try
                        Dim apiSettings As ApiRecords.ApiConnectionSettings = Utils.CreateApiConfig(GetResourceString("CUSTAPIENDPOINT", customerFilter))
                        Dim webClient = New HttpClient
                        Try
                            ' The timeout check in the request's Catch block matches the text
                            ' 00:03:00, so that text and this value must change together.
                            webClient.Timeout = TimeSpan.FromMinutes(3)
                            Dim requestMessage As HttpResponseMessage = Nothing
                            ' If the shared AuthToken is Nothing after this call, the run ends
                            ' without a log entry. The Finally blocks still dispose the client and
                            ' close the connection, but the from-Shopify event is not raised.
                            CheckAuthToken(apiSettings)
                            If AuthToken Is Nothing Then
                                Exit Sub
                            End If
                            webClient.DefaultRequestHeaders.Authorization = New AuthenticationHeaderValue(GetResourceString("AUTHSCHEME"), AuthToken.AccessToken)
                            webClient.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue(GetResourceString("JSONMEDIATYPE")))
                            ' Holds every page fetched so far. Its Count is both the next skip
                            ' offset and the number of records written below.
                            Dim NAVCustomerList As List(Of ApiRecords.Customer) = New List(Of ApiRecords.Customer)
                            Dim JSONCust As String
                            Dim NAVCustomers As List(Of ApiRecords.Customer) = New List(Of ApiRecords.Customer)
                            Do
                                ' The skip offset is the number of records already gathered, so
                                ' the third request skips 1000 when PageSize is 500.
                                ' customerFilter is also appended to every page's query string.
                                Utils.SetQueryString(apiSettings, GetResourceString("CUSTEXPANDTOP") & PageSize & GetResourceString("CUSTPAGESKIP") & NAVCustomerList.Count & customerFilter)
                                Dim Url As Uri = New Uri(apiSettings.getURI(""))
                                Try
                                    requestMessage = webClient.GetAsync(Url).Result
                                Catch ex As Exception
                                    ' This timeout text has a log entry of its own. Any other
                                    ' request failure is logged with its reason.
                                    If ex.Message.IndexOf("A task was canceled.") > -1 AndAlso ex.InnerException IsNot Nothing AndAlso ex.InnerException.Message.IndexOf("The request operation did not complete within the allotted timeout of 00:03:00.") > -1 Then
                                        Utils.LogError("Retrieve timed out", 1)
                                    Else
                                        Utils.LogError(GetResourceString("READCUSTERROR", ex.GetBaseException().Message), 1)
                                    End If
                                    ' Leaving here happens before the transaction starts. A failed
                                    ' page discards all pages already fetched and nothing is
                                    ' written.
                                    Exit Sub
                                End Try
                                If requestMessage.IsSuccessStatusCode Then
                                    JSONCust = requestMessage.Content.ReadAsStringAsync().Result
                                    Try
                                        ' An empty body, or a body that fails to parse, is logged
                                        ' and ends the run with nothing written, as a failed
                                        ' request does.
                                        If JSONCust <> "" Then
                                            NAVCustomers = JsonConvert.DeserializeObject(Of List(Of ApiRecords.Customer))(Utils.LoadJsonArray(JSONCust).ToString())
                                            ' An empty page means the previous page was the last
                                            ' one. A run with no records at all also ends here.
                                            If NAVCustomers.Count > 0 Then
                                                NAVCustomerList.AddRange(NAVCustomers)
                                            Else
                                                Exit Do
                                            End If
                                        Else
                                            Utils.LogError(GetResourceString("REQUESTERROR", requestMessage.ReasonPhrase), 1)
                                            Exit Sub
                                        End If
                                    Catch ex As Exception
                                        Utils.LogError(GetResourceString("READCUSTERROR", ex.Message), 1)
                                        Exit Sub
                                    End Try
                                Else
                                    Utils.LogError(GetResourceString("REQUESTERROR", requestMessage.ReasonPhrase), 1)
                                    ' A non-success status likewise discards the pages fetched so
                                    ' far and writes nothing.
                                    Exit Sub
                                End If
                            Loop While NAVCustomerList.Count > 0 AndAlso NAVCustomerList.Count Mod PageSize = 0
                            If Utils.verbose Then Utils.LogError(NAVCustomerList.Count & GetResourceString("RECORDSRETRIEVED"), 4)
                            ' Clearing and writing share one transaction. An exception that
                            ' escapes before Commit leaves the transaction uncommitted when it is
                            ' disposed. Disposing it then rolls it back and keeps the previous
                            ' data, including rows the clearing step removed.
                            Dim SQLTrans As System.Data.SqlClient.SqlTransaction = SQLconn.BeginTransaction()
                            Try
                                Dim commandSQL As String
                                Dim insertSQL As String
                                Dim updateSQL As String

                                If fullSync Then
                                    ' This clearing statement has no Catch of its own. A failure
                                    ' here escapes to the outer handler and the transaction is
                                    ' rolled back.
                                    Dim mySqlCmd = New System.Data.SqlClient.SqlCommand(GetResourceString("SQLTRUNCCUSTDEFAULT"), SQLconn)
                                    Try
                                        mySqlCmd.Transaction = SQLTrans
                                        mySqlCmd.ExecuteNonQuery()
                                    Finally
                                        If Not mySqlCmd Is Nothing Then
                                            mySqlCmd.Dispose()
                                        End If
                                    End Try

                                    ' A failure of the second clearing statement is ignored and
                                    ' the reload goes on.
                                    Try
                                        Dim mySqlCmd2 = New System.Data.SqlClient.SqlCommand(GetResourceString("SQLTRUNCCUSTCONTACT"), SQLconn)
                                        Try
                                            mySqlCmd2.Transaction = SQLTrans
                                            mySqlCmd2.ExecuteNonQuery()
                                        Finally
                                            If Not mySqlCmd2 Is Nothing Then
                                                mySqlCmd2.Dispose()
                                            End If
                                        End Try
                                    Catch ex As Exception
                                    End Try
                                End If

                                ' With nothing fetched, a full reload still commits the cleared
                                ' tables and still raises both update events.
                                If NAVCustomerList.Count > 0 Then

                                    insertSQL = GetResourceString("INSERTSQL_CUSTOMER")
                                    updateSQL = GetResourceString("UPDATESQL_CUSTOMER")
                                    ' A full reload starts with the insert text on the cleared
                                    ' table. An incremental run starts with the update text and
                                    ' falls back to insert for customers not yet stored.
                                    If fullSync Then
                                        commandSQL = insertSQL
                                    Else
                                        commandSQL = updateSQL
                                    End If

                                    ' One command object serves every record and its CommandText
                                    ' is never reset, so a record may start with whichever text
                                    ' the previous fallback left. The two fallbacks below still
                                    ' make either starting text act as an upsert: an update that
                                    ' touches no row is retried as an insert, and an insert that
                                    ' hits the existing index is retried as an update.
                                    Dim mySqlCmd = New System.Data.SqlClient.SqlCommand(commandSQL, SQLconn)
                                    Try
                                        ' Parameters are created once and only their values change
                                        ' per record. Every parameter added here must be assigned
                                        ' on every pass of the loop, or the previous record's
                                        ' value is written again.
                                        mySqlCmd.Parameters.Add(GetResourceString("SQLCUSTNAME"), System.Data.SqlDbType.NVarChar)
                                        mySqlCmd.Parameters.Add(GetResourceString("SQLFIELDCONTACT"), System.Data.SqlDbType.NVarChar)
                                        mySqlCmd.Parameters.Add(GetResourceString("SQLFIELDMAINPHONE"), System.Data.SqlDbType.NVarChar)
                                        mySqlCmd.Parameters.Add(GetResourceString("SQLFIELDOTHERPHONE"), System.Data.SqlDbType.NVarChar)
                                        mySqlCmd.Parameters.Add(GetResourceString("SQLFIELDEMAIL1"), System.Data.SqlDbType.NVarChar)
                                        mySqlCmd.Parameters.Add(GetResourceString("SQLFIELDEMAIL2"), System.Data.SqlDbType.NVarChar)
                                        mySqlCmd.Parameters.Add(GetResourceString("SQLFIELDCOUNTRY"), System.Data.SqlDbType.NVarChar)
                                        mySqlCmd.Parameters.Add(GetResourceString("SQLFIELDEMAIL3"), System.Data.SqlDbType.NVarChar)
                                        mySqlCmd.Parameters.Add(GetResourceString("SQLFIELDADDRESS"), System.Data.SqlDbType.NVarChar)
                                        mySqlCmd.Parameters.Add(GetResourceString("SQLFIELDCITY"), System.Data.SqlDbType.NVarChar)
                                        mySqlCmd.Parameters.Add(GetResourceString("SQLFIELDSTATE"), System.Data.SqlDbType.NVarChar)
                                        mySqlCmd.Parameters.Add(GetResourceString("SQLFIELDZIP"), System.Data.SqlDbType.NVarChar)
                                        mySqlCmd.Parameters.Add(GetResourceString("SQLFIELDFAX"), System.Data.SqlDbType.NVarChar)
                                        mySqlCmd.Parameters.Add(GetResourceString("SQLFIELDTAXID"), System.Data.SqlDbType.NVarChar)
                                        mySqlCmd.Parameters.Add(GetResourceString("SQLFIELDLIMIT"), System.Data.SqlDbType.Decimal)
                                        mySqlCmd.Parameters.Add(GetResourceString("SQLFIELDCUSTDISCPERC"), System.Data.SqlDbType.Decimal)
                                        mySqlCmd.Parameters.Add(GetResourceString("SQLFIELDTAXLIABILITY"), System.Data.SqlDbType.Bit)
                                        mySqlCmd.Parameters.Add(GetResourceString("SQLFIELDCURRENCY"), System.Data.SqlDbType.NVarChar)
                                        mySqlCmd.Parameters.Add(GetResourceString("SQLFIELDLASTDATEMODIFIED"), System.Data.SqlDbType.DateTime)
                                        mySqlCmd.Parameters.Add(GetResourceString("SQLFIELDPAYMENTTERMS"), System.Data.SqlDbType.NVarChar)
                                        mySqlCmd.Parameters.Add(GetResourceString("SQLFIELDWEBSITE"), System.Data.SqlDbType.NVarChar)
                                        mySqlCmd.Parameters.Add(GetResourceString("SQLFIELDTAXREGNO"), System.Data.SqlDbType.NVarChar)
                                        mySqlCmd.Parameters.Add(GetResourceString("SQLFIELDINCLUDEINSHOPIFY"), System.Data.SqlDbType.Bit)
                                        mySqlCmd.Parameters.Add(GetResourceString("SQLFIELDPAYMENTMETH"), System.Data.SqlDbType.NVarChar)
                                        mySqlCmd.Parameters.Add(GetResourceString("SQLFIELDSHIPMETHOD"), System.Data.SqlDbType.NVarChar)
                                        mySqlCmd.Parameters.Add(GetResourceString("SQLFIELDFOLDERLINK"), System.Data.SqlDbType.NVarChar)
                                        mySqlCmd.Parameters.Add(GetResourceString("SQLFIELDGROUP"), System.Data.SqlDbType.NVarChar)
                                        mySqlCmd.Parameters.Add(GetResourceString("SQLFIELDSELLERCODE"), System.Data.SqlDbType.NVarChar)
                                        mySqlCmd.Parameters.Add(GetResourceString("SQLFIELDBLOCKED"), System.Data.SqlDbType.Bit)
                                        mySqlCmd.Parameters.Add(GetResourceString("SQLFIELDPRICESINCLVAT"), System.Data.SqlDbType.Bit)

                                        mySqlCmd.Transaction = SQLTrans

                                        For currentRec = 0 To NAVCustomerList.Count - 1
                                            mySqlCmd.Parameters(GetResourceString("SQLCUSTNAME")).Value = NAVCustomerList(currentRec).displayName
                                            ' ADO.NET treats a parameter whose Value is Nothing as
                                            ' not supplied, so missing text fields are sent as
                                            ' DBNull.Value instead.
                                            If NAVCustomerList(currentRec).contact IsNot Nothing Then
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDCONTACT")).Value = NAVCustomerList(currentRec).contact
                                            Else
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDCONTACT")).Value = DBNull.Value
                                            End If
                                            If NAVCustomerList(currentRec).phoneNumber IsNot Nothing Then
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDMAINPHONE")).Value = NAVCustomerList(currentRec).phoneNumber
                                            Else
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDMAINPHONE")).Value = DBNull.Value
                                            End If
                                            If NAVCustomerList(currentRec).otherPhone IsNot Nothing Then
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDOTHERPHONE")).Value = NAVCustomerList(currentRec).otherPhone
                                            Else
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDOTHERPHONE")).Value = DBNull.Value
                                            End If
                                            If NAVCustomerList(currentRec).email IsNot Nothing Then
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDEMAIL1")).Value = NAVCustomerList(currentRec).email
                                            Else
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDEMAIL1")).Value = DBNull.Value
                                            End If
                                            If NAVCustomerList(currentRec).email2 IsNot Nothing Then
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDEMAIL2")).Value = NAVCustomerList(currentRec).email2
                                            Else
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDEMAIL2")).Value = DBNull.Value
                                            End If
                                            If NAVCustomerList(currentRec).country IsNot Nothing Then
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDCOUNTRY")).Value = NAVCustomerList(currentRec).country
                                            Else
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDCOUNTRY")).Value = DBNull.Value
                                            End If
                                            If NAVCustomerList(currentRec).faxNo IsNot Nothing Then
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDFAX")).Value = NAVCustomerList(currentRec).faxNo
                                            Else
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDFAX")).Value = DBNull.Value
                                            End If
                                            If NAVCustomerList(currentRec).contactsInformation IsNot Nothing AndAlso NAVCustomerList(currentRec).contactsInformation.Count > 0 Then
                                                If NAVCustomerList(currentRec).contactsInformation.FindIndex(Function(e) e.contactAlternateEmail IsNot Nothing) > -1 Then
                                                    mySqlCmd.Parameters(GetResourceString("SQLFIELDEMAIL3")).Value = NAVCustomerList(currentRec).contactsInformation.Find(Function(e) e.contactAlternateEmail IsNot Nothing).contactAlternateEmail
                                                Else
                                                    mySqlCmd.Parameters(GetResourceString("SQLFIELDEMAIL3")).Value = DBNull.Value
                                                End If
                                            Else
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDEMAIL3")).Value = DBNull.Value
                                            End If
                                            If NAVCustomerList(currentRec).addressLine1 IsNot Nothing Then
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDADDRESS")).Value = NAVCustomerList(currentRec).addressLine1
                                            Else
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDADDRESS")).Value = DBNull.Value
                                            End If
                                            If NAVCustomerList(currentRec).city IsNot Nothing Then
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDCITY")).Value = NAVCustomerList(currentRec).city
                                            Else
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDCITY")).Value = DBNull.Value
                                            End If
                                            If NAVCustomerList(currentRec).state IsNot Nothing Then
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDSTATE")).Value = NAVCustomerList(currentRec).state
                                            Else
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDSTATE")).Value = DBNull.Value
                                            End If
                                            If NAVCustomerList(currentRec).postalCode IsNot Nothing Then
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDZIP")).Value = NAVCustomerList(currentRec).postalCode
                                            Else
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDZIP")).Value = DBNull.Value
                                            End If
                                            ' The folder link is always written as null.
                                            mySqlCmd.Parameters(GetResourceString("SQLFIELDFOLDERLINK")).Value = DBNull.Value
                                            ' The same taxID fills both the tax ID and the tax
                                            ' registration number parameters.
                                            If NAVCustomerList(currentRec).taxID IsNot Nothing Then
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDTAXID")).Value = NAVCustomerList(currentRec).taxID
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDTAXREGNO")).Value = NAVCustomerList(currentRec).taxID
                                            Else
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDTAXID")).Value = DBNull.Value
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDTAXREGNO")).Value = DBNull.Value
                                            End If
                                            mySqlCmd.Parameters(GetResourceString("SQLFIELDLIMIT")).Value = NAVCustomerList(currentRec).creditLimit
                                            mySqlCmd.Parameters(GetResourceString("SQLFIELDCUSTDISCPERC")).Value = NAVCustomerList(currentRec).customerDiscountPerc
                                            mySqlCmd.Parameters(GetResourceString("SQLFIELDTAXLIABILITY")).Value = NAVCustomerList(currentRec).taxLiable
                                            If NAVCustomerList(currentRec).currencyCode IsNot Nothing Then
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDCURRENCY")).Value = NAVCustomerList(currentRec).currencyCode
                                            Else
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDCURRENCY")).Value = DBNull.Value
                                            End If
                                            mySqlCmd.Parameters(GetResourceString("SQLFIELDLASTDATEMODIFIED")).Value = NAVCustomerList(currentRec).lastModifiedDateTime
                                            If NAVCustomerList(currentRec).paymentTerm IsNot Nothing AndAlso NAVCustomerList(currentRec).paymentTerm.code IsNot Nothing Then
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDPAYMENTTERMS")).Value = NAVCustomerList(currentRec).paymentTerm.code
                                            Else
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDPAYMENTTERMS")).Value = DBNull.Value
                                            End If
                                            mySqlCmd.Parameters(GetResourceString("SQLFIELDINCLUDEINSHOPIFY")).Value = NAVCustomerList(currentRec).defaultValueOfInclInShopify = GetResourceString("YESSTR")
                                            If NAVCustomerList(currentRec).webSite IsNot Nothing Then
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDWEBSITE")).Value = NAVCustomerList(currentRec).webSite
                                            Else
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDWEBSITE")).Value = DBNull.Value
                                            End If
                                            If NAVCustomerList(currentRec).paymentMethod IsNot Nothing Then
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDPAYMENTMETH")).Value = NAVCustomerList(currentRec).paymentMethod
                                            Else
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDPAYMENTMETH")).Value = DBNull.Value
                                            End If
                                            If NAVCustomerList(currentRec).shipmentMethod IsNot Nothing Then
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDSHIPMETHOD")).Value = NAVCustomerList(currentRec).shipmentMethod
                                            Else
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDSHIPMETHOD")).Value = DBNull.Value
                                            End If
                                            If NAVCustomerList(currentRec).customerPriceGroup IsNot Nothing Then
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDGROUP")).Value = NAVCustomerList(currentRec).customerPriceGroup
                                            Else
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDGROUP")).Value = DBNull.Value
                                            End If
                                            If NAVCustomerList(currentRec).salespersonCode IsNot Nothing Then
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDSELLERCODE")).Value = NAVCustomerList(currentRec).salespersonCode
                                            Else
                                                mySqlCmd.Parameters(GetResourceString("SQLFIELDSELLERCODE")).Value = DBNull.Value
                                            End If
                                            mySqlCmd.Parameters(GetResourceString("SQLFIELDBLOCKED")).Value = Trim(NAVCustomerList(currentRec).blocked) <> ""
                                            mySqlCmd.Parameters(GetResourceString("SQLFIELDPRICESINCLVAT")).Value = NAVCustomerList(currentRec).pricesIncludingVAT

                                            Try
                                                ' ExecuteNonQuery returns the number of rows
                                                ' affected, so zero means the current text matched
                                                ' no row.
                                                If mySqlCmd.ExecuteNonQuery() = 0 Then
                                                    mySqlCmd.CommandText = insertSQL
                                                    mySqlCmd.ExecuteNonQuery()
                                                End If
                                            Catch ex As Exception
                                                ' Only a duplicate-index message switches to the
                                                ' update text. Any other error is logged and the
                                                ' loop moves on, so that record is left out while
                                                ' the rest still commit. An error raised by the
                                                ' retry itself escapes the loop and rolls the whole
                                                ' run back.
                                                If ex.Message.Contains(GetResourceString("CUSTINDEXEXISTS")) Then
                                                    mySqlCmd.CommandText = updateSQL
                                                    mySqlCmd.ExecuteNonQuery()
                                                Else
                                                    Utils.LogError(GetResourceString("UPDATECUSTERROR", ex.Message), 1)
                                                End If
                                            End Try
                                        Next
                                    Finally
                                        If Not mySqlCmd Is Nothing Then
                                            mySqlCmd.Dispose()
                                        End If
                                    End Try
                                End If
                                SQLTrans.Commit()
                                ' Raised only after a successful commit, while the connection is
                                ' still open. RaiseEvent is synchronous, so handlers finish before
                                ' the connection is closed.
                                RaiseEvent updateDatabaseToShopify(GetResourceString("CUST_OBJECT"), SQLconn)
                                If Utils.verbose Then Utils.LogError(GetResourceString("CUSTREPLICATED"), 4)
                            Finally
                                If Not SQLTrans Is Nothing Then
                                    SQLTrans.Dispose()
                                End If
                            End Try
                        Finally
                            If Not webClient Is Nothing Then
                                webClient.Dispose()
                            End If
                        End Try
                        ' Reached only when the API and database steps threw nothing and no early
                        ' Exit Sub was taken. It always follows the to-Shopify event.
                        RaiseEvent updateDatabaseFromShopify(GetResourceString("CUST_OBJECT"), SQLconn)
                    Catch ex As Exception
                        Utils.LogError(GetResourceString("UPDATECUSTERROR", ex.Message), 1)
                    End Try
                Finally
                    ' Runs on every path, including the early Exit Sub calls, and only after both
                    ' events have returned.
                    SQLconn.Close()
                End Try
            Catch ex As Exception
                ' Catches failures from getting the connection, building the filter text and
                ' closing the connection.
                Utils.LogError(GetResourceString("READCUSTERROR", ex.Message), 1)
            End Try
        End SyncLock
    End Sub
End Class
End Namespace
