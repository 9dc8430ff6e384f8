'------------------------------------------------------------------------------
' Strongly typed access to Resources.resx, the project's named strings.
'------------------------------------------------------------------------------

Namespace My.Resources
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property ColName_ColAffectsStockLevel() As String
            Get
                Return ResourceManager.GetString("ColName_ColAffectsStockLevel")
            End Get
        End Property

        Friend ReadOnly Property ColName_ColBCID() As String
            Get
                Return ResourceManager.GetString("ColName_ColBCID")
            End Get
        End Property

        Friend ReadOnly Property ColName_ColBCModTime() As String
            Get
                Return ResourceManager.GetString("ColName_ColBCModTime")
            End Get
        End Property

        Friend ReadOnly Property ColName_ColCode() As String
            Get
                Return ResourceManager.GetString("ColName_ColCode")
            End Get
        End Property

        Friend ReadOnly Property ColName_ColDefaultLocationCode() As String
            Get
                Return ResourceManager.GetString("ColName_ColDefaultLocationCode")
            End Get
        End Property

        Friend ReadOnly Property ColName_ColDescription() As String
            Get
                Return ResourceManager.GetString("ColName_ColDescription")
            End Get
        End Property

        Friend ReadOnly Property ColName_ColRcDiscount() As String
            Get
                Return ResourceManager.GetString("ColName_ColRcDiscount")
            End Get
        End Property

        Friend ReadOnly Property ColName_ColType() As String
            Get
                Return ResourceManager.GetString("ColName_ColType")
            End Get
        End Property

        Friend ReadOnly Property HttpAuthorizationBearer() As String
            Get
                Return ResourceManager.GetString("HttpAuthorizationBearer")
            End Get
        End Property

        Friend ReadOnly Property HttpJSON() As String
            Get
                Return ResourceManager.GetString("HttpJSON")
            End Get
        End Property

        Friend ReadOnly Property I_RReasonCodes() As String
            Get
                Return ResourceManager.GetString("I_RReasonCodes")
            End Get
        End Property

        Friend ReadOnly Property I_RShipMethods() As String
            Get
                Return ResourceManager.GetString("I_RShipMethods")
            End Get
        End Property

        Friend ReadOnly Property MsgBCShipMethodsError() As String
            Get
                Return ResourceManager.GetString("MsgBCShipMethodsError")
            End Get
        End Property

        Friend ReadOnly Property MsgBCModTimeFilter() As String
            Get
                Return ResourceManager.GetString("MsgBCModTimeFilter")
            End Get
        End Property

        Friend ReadOnly Property MsgBCReasonCodesError() As String
            Get
                Return ResourceManager.GetString("MsgBCReasonCodesError")
            End Get
        End Property

        Friend ReadOnly Property MsgBCSkip() As String
            Get
                Return ResourceManager.GetString("MsgBCSkip")
            End Get
        End Property

        Friend ReadOnly Property MsgBCfilterReasonCodes() As String
            Get
                Return ResourceManager.GetString("MsgBCfilterReasonCodes")
            End Get
        End Property

        Friend ReadOnly Property MsgErrorRefreshingReasonCodes() As String
            Get
                Return ResourceManager.GetString("MsgErrorRefreshingReasonCodes")
            End Get
        End Property

        Friend ReadOnly Property MsgErrorRefreshingShipMethods() As String
            Get
                Return ResourceManager.GetString("MsgErrorRefreshingShipMethods")
            End Get
        End Property

        Friend ReadOnly Property MsgErrorUpdatingTempReasonCodes() As String
            Get
                Return ResourceManager.GetString("MsgErrorUpdatingTempReasonCodes")
            End Get
        End Property

        Friend ReadOnly Property MsgErrorUpdatingTempShipMethods() As String
            Get
                Return ResourceManager.GetString("MsgErrorUpdatingTempShipMethods")
            End Get
        End Property

        Friend ReadOnly Property MsgFailedReasonCodesRefresh() As String
            Get
                Return ResourceManager.GetString("MsgFailedReasonCodesRefresh")
            End Get
        End Property

        Friend ReadOnly Property MsgFailedShipMethodRefresh() As String
            Get
                Return ResourceManager.GetString("MsgFailedShipMethodRefresh")
            End Get
        End Property

        Friend ReadOnly Property MsgFilterAdd() As String
            Get
                Return ResourceManager.GetString("MsgFilterAdd")
            End Get
        End Property

        Friend ReadOnly Property MsgFilterAndCode() As String
            Get
                Return ResourceManager.GetString("MsgFilterAndCode")
            End Get
        End Property

        Friend ReadOnly Property MsgGetReasonCodes() As String
            Get
                Return ResourceManager.GetString("MsgGetReasonCodes")
            End Get
        End Property

        Friend ReadOnly Property MsgGetReasonCodesCount() As String
            Get
                Return ResourceManager.GetString("MsgGetReasonCodesCount")
            End Get
        End Property

        Friend ReadOnly Property MsgGetShipMethods() As String
            Get
                Return ResourceManager.GetString("MsgGetShipMethods")
            End Get
        End Property

        Friend ReadOnly Property MsgGetShipMethodsCount() As String
            Get
                Return ResourceManager.GetString("MsgGetShipMethodsCount")
            End Get
        End Property

        Friend ReadOnly Property MsgInnerTimeoutPattern() As String
            Get
                Return ResourceManager.GetString("MsgInnerTimeoutPattern")
            End Get
        End Property

        Friend ReadOnly Property MsgNewRefresh() As String
            Get
                Return ResourceManager.GetString("MsgNewRefresh")
            End Get
        End Property

        Friend ReadOnly Property MsgNoConnection() As String
            Get
                Return ResourceManager.GetString("MsgNoConnection")
            End Get
        End Property

        Friend ReadOnly Property MsgReasonCodesRefreshed() As String
            Get
                Return ResourceManager.GetString("MsgReasonCodesRefreshed")
            End Get
        End Property

        Friend ReadOnly Property MsgReasonCodesRequest() As String
            Get
                Return ResourceManager.GetString("MsgReasonCodesRequest")
            End Get
        End Property

        Friend ReadOnly Property MsgReasonCodesTimedOut() As String
            Get
                Return ResourceManager.GetString("MsgReasonCodesTimedOut")
            End Get
        End Property

        Friend ReadOnly Property MsgShipMethodsRefreshed() As String
            Get
                Return ResourceManager.GetString("MsgShipMethodsRefreshed")
            End Get
        End Property

        Friend ReadOnly Property MsgShipMethodsRequest() As String
            Get
                Return ResourceManager.GetString("MsgShipMethodsRequest")
            End Get
        End Property

        Friend ReadOnly Property MsgTimedOut() As String
            Get
                Return ResourceManager.GetString("MsgTimedOut")
            End Get
        End Property

        Friend ReadOnly Property MsgTimeoutPattern() As String
            Get
                Return ResourceManager.GetString("MsgTimeoutPattern")
            End Get
        End Property

        Friend ReadOnly Property RefreshReasonCodesLock() As String
            Get
                Return ResourceManager.GetString("RefreshReasonCodesLock")
            End Get
        End Property

        Friend ReadOnly Property RefreshShipMethodsLock() As String
            Get
                Return ResourceManager.GetString("RefreshShipMethodsLock")
            End Get
        End Property

        Friend ReadOnly Property RowDuplicate() As String
            Get
                Return ResourceManager.GetString("RowDuplicate")
            End Get
        End Property

        Friend ReadOnly Property SQLDelReasonCodes() As String
            Get
                Return ResourceManager.GetString("SQLDelReasonCodes")
            End Get
        End Property

        Friend ReadOnly Property SQLDelShipMethods() As String
            Get
                Return ResourceManager.GetString("SQLDelShipMethods")
            End Get
        End Property

        Friend ReadOnly Property SQLInsertReasonCodes() As String
            Get
                Return ResourceManager.GetString("SQLInsertReasonCodes")
            End Get
        End Property

        Friend ReadOnly Property SQLInsertShipMethods() As String
            Get
                Return ResourceManager.GetString("SQLInsertShipMethods")
            End Get
        End Property

        Friend ReadOnly Property SQLTruncReasonCodes() As String
            Get
                Return ResourceManager.GetString("SQLTruncReasonCodes")
            End Get
        End Property

        Friend ReadOnly Property SQLTruncShipMethods() As String
            Get
                Return ResourceManager.GetString("SQLTruncShipMethods")
            End Get
        End Property

        Friend ReadOnly Property SQLUpdateReasonCodes() As String
            Get
                Return ResourceManager.GetString("SQLUpdateReasonCodes")
            End Get
        End Property

        Friend ReadOnly Property SQLUpdateShipMethods() As String
            Get
                Return ResourceManager.GetString("SQLUpdateShipMethods")
            End Get
        End Property
    End Module
End Namespace
