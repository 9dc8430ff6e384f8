Imports System.Data.SqlClient
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Text
Imports App.Strings
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Namespace SellaVik
    ''' <summary>
    ''' Sends the documents waiting in the handheld tables to the API, and takes or releases the
    ''' company's sync lock held in the API's sync settings.
    ''' </summary>
    Public Class DataFlowManager

        ''' <summary>
        ''' Sends each pending handheld document, with its lines, as the matching API document built
        ''' by DocumentBody. A document whose attempts reached the limit is skipped; one with no lines
        ''' is marked failed in HandDocHeader; a sent one gets the API's number, the time and the sent
        ''' status there; a failure is logged to SQL with the document, and the document stays pending
        ''' for the next run.
        ''' </summary>
        Public Shared Sub InsertDocumentsToCache(ByVal service As Service1)
            Dim conn As SqlConnection = Utils.ConnectDB()
            Try
                Dim docs As New DataTable
                Using da As New SqlDataAdapter(Service1.GetResourceString("HANDDOC_PENDING"), conn)
                    da.Fill(docs)
                End Using
                If docs.Rows.Count = 0 Then Return
                Service1.CheckAuthToken(Utils.CreateApiConfig(""))
                If Service1.AuthToken Is Nothing Then Return

                For Each doc As DataRow In docs.Rows
                    Dim docno As String = CStr(doc("DocNo")), user As String = CStr(doc("UserName")), doctype As String = CStr(doc("DocType"))
                    If Utils.AttemptLimitReached(docno, user, conn) Then Continue For

                    Dim body As String = ""
                    Try
                        Dim lineRows As New DataTable
                        Using da As New SqlDataAdapter(Service1.GetResourceString("HANDDOC_LINES"), conn)
                            da.SelectCommand.Parameters.AddWithValue("@DocNo", docno)
                            da.SelectCommand.Parameters.AddWithValue("@UserName", user)
                            da.Fill(lineRows)
                        End Using
                        If lineRows.Rows.Count = 0 Then
                            MarkDocument(docno, user, Service1.GetResourceString("HANDDOC_FAILED"), Nothing, conn)
                            Continue For
                        End If

                        body = DocumentBody(doc, lineRows)
                        Using client As New HttpClient()
                            client.DefaultRequestHeaders.Authorization = New AuthenticationHeaderValue("Bearer", Service1.AuthToken.AccessToken)
                            Dim response As HttpResponseMessage = client.PostAsync(Utils.CreateApiConfig(Service1.GetResourceString("DOCENDPOINT_" & doctype)).getURI(""), New StringContent(body, Encoding.UTF8, "application/json")).Result
                            Dim text As String = response.Content.ReadAsStringAsync().Result
                            If Not response.IsSuccessStatusCode Then Throw New HttpRequestException(response.ReasonPhrase & " - " & text)
                            MarkDocument(docno, user, Service1.GetResourceString("HANDDOC_SENT"), CStr(JObject.Parse(text)("number")), conn)
                        End Using
                    Catch ex As Exception
                        Utils.LogError(Service1.GetResourceString("HANDDOC_ERROR", docno, ex.Message), 1, True, docno, "", 0, user, doctype, body)
                    End Try
                Next
            Catch ex As Exception
                Utils.LogError(Service1.GetResourceString("HANDDOC_ERROR", "", ex.Message), 1)
            Finally
                conn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' The JSON of a HandDocHeader row with its HandDocLine rows, as the API document of its type.
        ''' Only the fields set here are flagged, so only they are sent; a NULL column is left unset.
        ''' </summary>
        Friend Shared Function DocumentBody(ByVal doc As DataRow, ByVal lineRows As DataTable) As String
            Dim header As Object, lineType As Type, linesName, dateName As String
            Select Case CStr(doc("DocType"))
                Case Service1.GetResourceString("DOCTYPE_ORDER")
                    header = New ApiRecords.SalesOrder : lineType = GetType(ApiRecords.SalesOrderLine) : linesName = "salesOrderLinesvel" : dateName = "orderDate"
                Case Service1.GetResourceString("DOCTYPE_INVOICE")
                    header = New ApiRecords.SalesInvoice : lineType = GetType(ApiRecords.InvoiceLineRecord) : linesName = "salesInvoiceLinesvel" : dateName = "invoiceDate"
                Case Service1.GetResourceString("DOCTYPE_CREDITMEMO")
                    header = New ApiRecords.SalesCreditMemo : lineType = GetType(ApiRecords.SalesLine) : linesName = "salesCreditMemoLinesvel" : dateName = "creditMemoDate"
                Case Else
                    header = New ApiRecords.SalesOrderHeader : lineType = GetType(ApiRecords.SalesOrderLine2) : linesName = "salesQuoteLinesvel" : dateName = "documentDate"
            End Select
            SetFlagged(header, "customerNumber", doc("CustomerNo"))
            SetFlagged(header, "externalDocumentNumber", doc("ExternalDocNo"))
            If Not IsDBNull(doc("DocDate")) Then SetFlagged(header, dateName, Utils.FormatDate(doc("DocDate"), False, False))
            SetFlagged(header, "haSyncStampVEl", doc("DocNo"))

            Dim lines As IList = CType(Activator.CreateInstance(GetType(List(Of )).MakeGenericType(lineType)), IList)
            For Each row As DataRow In lineRows.Rows
                Dim line As Object = Activator.CreateInstance(lineType)
                SetFlagged(line, "sequence", CInt(row("LineNumber")))
                SetFlagged(line, "lineType", Service1.GetResourceString("LINETYPE_ITEM"))
                SetFlagged(line, "lineObjectNumber", row("ItemNo"))
                SetFlagged(line, "unitOfMeasureCode", row("UnitOfMeasure"))
                SetFlagged(line, "quantity", CDec(row("Quantity")))
                SetFlagged(line, "unitPrice", CDec(row("UnitPrice")))
                lines.Add(line)
            Next
            SetFlagged(header, linesName, lines)
            Return JsonConvert.SerializeObject(header)
        End Function

        ''' <summary>Sets a HandDocHeader row's status and, for a sent one, the API's number and the time it was sent.</summary>
        Private Shared Sub MarkDocument(ByVal docno As String, ByVal user As String, ByVal status As String, ByVal number As String, ByVal conn As SqlConnection)
            Using cmd As New SqlCommand(Service1.GetResourceString("HANDDOC_MARK"), conn)
                cmd.Parameters.AddWithValue("@Status", status)
                cmd.Parameters.AddWithValue("@ERPDocNo", If(number, CObj(DBNull.Value)))
                cmd.Parameters.AddWithValue("@SentAt", If(number Is Nothing, CObj(DBNull.Value), Now))
                cmd.Parameters.AddWithValue("@DocNo", docno)
                cmd.Parameters.AddWithValue("@UserName", user)
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        ''' <summary>
        ''' Takes (acquire True) or releases (acquire False) the company's sync lock, the haSyncUserVEL
        ''' field of the API's sync settings, for this machine. Only that field is sent. Returns True
        ''' when this machine holds the lock or has released it; False when another holds it or the
        ''' call fails. Sets the service's BC_sync (the lock is held) and syncFieldUpdated (the field
        ''' was written).
        ''' </summary>
        Public Shared Function Lock(ByVal service As Service1, ByVal acquire As Boolean) As Boolean
            service.syncFieldUpdated = False
            Try
                Dim settings As ApiRecords.ApiConnectionSettings = Utils.CreateApiConfig(Service1.GetResourceString("SYNCSETTINGS_ENDPOINT"))
                Service1.CheckAuthToken(settings)
                If Service1.AuthToken Is Nothing Then Return False
                Using client As New HttpClient()
                    client.DefaultRequestHeaders.Authorization = New AuthenticationHeaderValue("Bearer", Service1.AuthToken.AccessToken)
                    Dim current As ApiRecords.SyncSettings = JsonConvert.DeserializeObject(Of List(Of ApiRecords.SyncSettings))(Utils.LoadJsonArray(client.GetStringAsync(settings.getURI("")).Result).ToString())(0)
                    Dim holder As String = Environment.MachineName
                    If current.haSyncUserVEL <> "" AndAlso current.haSyncUserVEL <> holder Then
                        service.BC_sync = False
                        Return False
                    End If
                    If current.haSyncUserVEL = If(acquire, holder, "") Then
                        service.BC_sync = acquire
                        Return True
                    End If

                    current.Initialize()
                    current.haSyncUserVEL = If(acquire, holder, "")
                    current.haSyncUserVELSpecified = True
                    settings.apiEndpoint = Service1.GetResourceString("SYNCSETTINGS_RECORD", current.id)
                    Dim request As New HttpRequestMessage(New HttpMethod("PATCH"), settings.getURI("")) With {.Content = New StringContent(JsonConvert.SerializeObject(current), Encoding.UTF8, "application/json")}
                    request.Headers.IfMatch.Add(EntityTagHeaderValue.Any)
                    If Not client.SendAsync(request).Result.IsSuccessStatusCode Then Return False
                    service.syncFieldUpdated = True
                    service.BC_sync = acquire
                    Return True
                End Using
            Catch ex As Exception
                Utils.LogError(ex.Message, 1)
                Return False
            End Try
        End Function

        ''' <summary>Sets a record's field and its Specified flag, where it has one, so the field is sent; a NULL is left unset.</summary>
        Private Shared Sub SetFlagged(ByVal record As Object, ByVal name As String, ByVal value As Object)
            If IsDBNull(value) Then Return
            record.GetType().GetProperty(name).SetValue(record, value)
            Dim flag = record.GetType().GetProperty(name & "Specified")
            If flag IsNot Nothing Then flag.SetValue(record, True)
        End Sub
    End Class
End Namespace
