Imports System.Configuration
Imports System.Data.SqlClient
Imports System.ServiceProcess
Imports App.Strings
Imports Microsoft.Identity.Client

Namespace SellaVik
Partial Public Class Service1
    Inherits ServiceBase

    ''' <summary>Raised after a refresh has committed, to record its sync.</summary>
    Public Event updateDatabaseToShopify(ByVal key As String, ByVal conn As SqlConnection)
    ''' <summary>Raised after a refresh has ended, to run its follow-up.</summary>
    Public Event updateDatabaseFromShopify(ByVal key As String, ByVal conn As SqlConnection)

    ''' <summary>One MSAL application for the process, so its cache serves a token until it expires.</summary>
    Private Shared authApp As IConfidentialClientApplication
    Private WithEvents tickTimer As New System.Timers.Timer With {.AutoReset = False}

    Public Sub New()
        AddHandler updateDatabaseToShopify, AddressOf SaveSettingValue
        AddHandler updateDatabaseFromShopify, AddressOf ApplyLookupCommand
    End Sub

    Public Shared Sub Main()
        ServiceBase.Run(New Service1 With {.ServiceName = "SellaVik"})
    End Sub

    Protected Overrides Sub OnStart(ByVal args() As String)
        Dim settings = ConfigurationManager.AppSettings
        Utils.server = settings("server")
        Utils.database = settings("database")
        Utils.login = settings("login")
        Utils.Passw = settings("Passw")
        Utils.WinAuth = CBool(settings("WinAuth"))
        Utils.BCclientID = settings("BCclientID")
        Utils.BCclientSecret = settings("BCclientSecret")
        Utils.BCtenant = settings("BCtenant")
        Utils.BCcomp = settings("BCcomp")
        Utils.BCinstance = settings("BCinstance")
        Utils.BCapiGroup = settings("BCapiGroup")
        Utils.BcSkuLocation = settings("BcSkuLocation")
        Utils.verbose = CBool(settings("verbose"))
        Utils.Path1 = System.IO.Path.GetDirectoryName(GetType(Service1).Assembly.Location)
        Utils.myServName = settings("myServName")
        Utils.myEventLogFile = settings("myEventLogFile")
        Utils.eventCount = CInt(settings(StringTable.DecodeStringAt27850Len20()))
        tickTimer.Interval = CDbl(settings("intervalSeconds")) * 1000
        tickTimer.Start()
    End Sub

    Protected Overrides Sub OnStop()
        tickTimer.Stop()
    End Sub

    Private Sub tickTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tickTimer.Elapsed
        CLIENT_ID = Now
        Try
            ' Each refresh gets the sync time stored under the key it records itself under; none
            ' stored makes its run a full one.
            Dim synced As New Dictionary(Of String, Date?)
            Dim conn As SqlConnection = Utils.ConnectDB()
            Using cmd As New SqlCommand(GetResourceString("sync_status_select"), conn), reader As SqlDataReader = cmd.ExecuteReader()
                While reader.Read()
                    If Not reader.IsDBNull(1) Then synced(reader.GetString(0)) = reader.GetDateTime(1)
                End While
            End Using
            conn.Close()
            Dim stored As Func(Of String, Date?) = Function(key) If(synced.ContainsKey(key), synced(key), Nothing)
            RefreshCustomers(stored(GetResourceString("CUST_OBJECT")), "")
            RefreshItems(stored(StringTable.ReadAt6502Length16()), "")
            RefreshUOM(stored(EntityRefreshNames.UOMMaster), "")
            RefreshLocations(stored(EntityRefreshNames.LocationMaster), "")
            RefreshTaxDetails(stored(StringTable.ReadAt10498Length18()), "")
            RefreshSalesReps(stored(StringTable.ReadAt12376Length20()), "")
            RefreshCustPriceGroup(stored(StringTable.ReadAt6248Length24()), "")
            RefreshSalesPrices(stored(TABLE_CONST_SALESPRICINGS), "")
            RefreshItemUOM(stored(StringTable.ReadAt4786Length14()), "")
            RefreshPaymentMethods(stored(StringTable.ReadAt1124Length22()), "")
            RefreshShipTos(stored(StringTable.ReadAt9490Length20()), "")
            RefreshPaymentTerms(stored(StringTable.ReadAt1854Length22()), "")
            RefreshItemLocQty(stored(GetResourceString("item_qoh_tb_name")), "")
            RefreshShipAgents(stored(GetResourceString("ship_agent_tb_name")), "")
            RefreshShipMethods(stored(My.Resources.I_RShipMethods), "")
            RefreshReasonCodes(stored(My.Resources.I_RReasonCodes), "")
            RefreshItemExpQty(stored(StringTable.DecodeStringAt5520Len20()), "")
            RefreshItemVariants(stored(StringTable.DecodeStringAt21730Len22()), "")
            RefreshComments(stored(StringTable.DecodeStringAt3776Len16()), "")
            RefreshSalesLineDiscount(stored(StringTable.DecodeStringAt1202Len22()), "")
            InsertDocs()
        Finally
            tickTimer.Start()
        End Try
    End Sub

    ''' <summary>
    ''' Fills the Shared AuthToken with a client-credentials token for the settings' client, tenant
    ''' and scope. On failure the error is logged and AuthToken is Nothing.
    ''' </summary>
    Friend Shared Sub CheckAuthToken(ByVal settings As ApiRecords.ApiConnectionSettings)
        Try
            If authApp Is Nothing Then
                authApp = ConfidentialClientApplicationBuilder.Create(settings.ClientId).WithClientSecret(settings.ClientSecret).WithTenantId(settings.tenantId).Build()
            End If
            AuthToken = authApp.AcquireTokenForClient({settings.apiScope}).ExecuteAsync().Result
        Catch ex As Exception
            AuthToken = Nothing
            Utils.LogError(ex.Message, 1)
        End Try
    End Sub

    ''' <summary>Adds the condition name &amp; value to url, with joiner, when given, between url and the new part.</summary>
    Private Shared Function AddURLValue(ByVal url As String, ByVal name As String, ByVal value As String, Optional ByVal joiner As String = "") As String
        Return url & joiner & name & value
    End Function

    ''' <summary>The lower date bound of a complete sales price run, the salesPriceStartDate setting.</summary>
    Private Shared ReadOnly Property GetStartDate As Date
        Get
            Return CDate(ConfigurationManager.AppSettings("salesPriceStartDate"))
        End Get
    End Property

    ''' <summary>The item's unit of measure whose quantity goes into its size text: the first that holds more than one base unit.</summary>
    Private Shared Function IsMatchingUnitOfMeasure(ByVal unit As ApiRecords.ItemUnitMeasure) As Boolean
        Return unit.qtyPerUnitOfMeasure > 1
    End Function

    ''' <summary>The item's stockkeeping unit whose cost is stored: the one at the BcSkuLocation setting.</summary>
    Private Shared Function IsMatchingStockkeepingUnit(ByVal unit As ApiRecords.StockKeepingUnit) As Boolean
        Return unit.locationCode = Utils.BcSkuLocation
    End Function

    ''' <summary>The text stored for a missing item or variant: an empty one.</summary>
    Private Shared Function GetDefaultStrVal() As String
        Return ""
    End Function

    ''' <summary>The project's named string for key, with args put into its {0}, {1}... places.</summary>
    Public Shared Function GetResourceString(ByVal key As String, ByVal ParamArray args() As Object) As String
        Return String.Format(My.Resources.ResourceManager.GetString(key), args)
    End Function
End Class
End Namespace
