Namespace SellaVik
    ''' <summary>Lock keys of the refreshes (their names are the keys).</summary>
    Public Enum ToDoer
        refreshUOM
        refreshLocations
    End Enum

    ''' <summary>API entity endpoints.</summary>
    Public Class ServiceConfigurations
        Public Const RefreshUOM As String = "unitsOfMeasure"
        Public Const RefreshLocations As String = "locations"
    End Class

    ''' <summary>Keys under which a refresh records its sync.</summary>
    Public Class EntityRefreshNames
        Public Const UOMMaster As String = "UOM"
        Public Const LocationMaster As String = "Location"
    End Class

    ''' <summary>SQL of the refreshes (src/schema.sql holds their tables).</summary>
    Public Class SqlStrings
        Public Class UOMMaster
            Public Const DelAllItems As String = "DELETE FROM UOM"
            Public Const DelAllSupps As String = "TRUNCATE TABLE UOM"
            Public Const InsertFull As String = "INSERT INTO UOM (UOMName, UPCCode, ModifiedOn) VALUES (@UOMName, @UPCCode, @ModifiedOn)"
            Public Const UpdateModified As String = "UPDATE UOM SET UPCCode = @UPCCode, ModifiedOn = @ModifiedOn WHERE UOMName = @UOMName"
        End Class

        Public Class LocationMaster
            Public Const DelAllItems As String = "DELETE FROM Location"
            Public Const DelAllSupps As String = "TRUNCATE TABLE Location"
            Public Const InsertFull As String = "INSERT INTO Location (LocationName, Company, ModifiedOn) VALUES (@LocationName, @Company, @ModifiedOn)"
            Public Const UpdateModified As String = "UPDATE Location SET Company = @Company, ModifiedOn = @ModifiedOn WHERE LocationName = @LocationName"
        End Class
    End Class

    Partial Public Class Service1
        ''' <summary>Text of a failed request's exception when the API cannot be reached.</summary>
        Private Const EXCEPTION_BASE_UNABLE_TO_CONNECT As String = "One or more errors occurred."
        ''' <summary>Text of its inner exception in that case.</summary>
        Private Const EXCEPTION_HIGHER_NO_CONNECTION As String = "An error occurred while sending the request."
        ''' <summary>Text SQL Server reports for a duplicate key.</summary>
        Private Const EXCEPTION_DESSUPP_SUPP_UNIQUE As String = "Cannot insert duplicate key"

        ' RefreshTaxDetails and RefreshSalesReps (Service1.4.vb)
        Private Const TAX_CODES_LKEY As String = "TaxCode"
        Private Const SALES_REPS_LKEY As String = "SalesRep"
        Private Const NO_CONNECTION_KEY As String = "No Database Connection"
        Private Const EMPTYING_TAX_CODES_KEY As String = "Refreshing All Tax Codes"
        Private Const EMPTYING_USERS_KEY As String = "Refreshing All Sales Reps"
        Private Const LAST_MODIFIED_AFTER As String = "&$filter=systemModifiedAt gt "
        Private Const SUSPENDED_FILTER As String = "&$filter="
        Private Const ONHOLD_FILTER As String = " and "
        Private Const AUTHORIZATION_KEY As String = "Bearer"
        Private Const JSON_KEY As String = "application/json"
        Private Const CHECKING_TAX As String = "$top="
        Private Const CHECKING_SALES_REPS As String = "$top="
        Private Const OFFSET_KEY As String = "&$skip="
        Private Const ERROR_TAX_DETAIL_TIMEOUT As String = "Tax code refresh timed out"
        Private Const ERROR_SALES_REPS_PAGE_TIMEOUT As String = "Sales rep refresh timed out"
        Private Const ERROR_REFRESHING_TAX_DETAILS_KEY As String = "Tax Code Refresh response is not valid - "
        Private Const ERROR_REFRESHING_USERS_KEY As String = "Sales Rep Refresh response is not valid - "
        Private Const DELETE_CONSIGNMENTS_SQL As String = "DELETE FROM TaxCode"
        Private Const DELETE_ROUTES_SQL As String = "TRUNCATE TABLE TaxCode"
        Private Const DELETE_SALES_REPS_SQL As String = "DELETE FROM SalesRep"
        Private Const DELETE_USERS_SQL As String = "TRUNCATE TABLE SalesRep"
        Private Const TAX_CODES_STAGE_TABLE As String = "INSERT INTO TaxCode (ID, Description, Rate, Status, LastSyncd) VALUES (@ID, @Description, @Rate, @Status, @LastSyncd)"
        Private Const TAX_CODES_TABLE As String = "UPDATE TaxCode SET Description = @Description, Rate = @Rate, Status = @Status, LastSyncd = @LastSyncd WHERE ID = @ID"
        Private Const USERS_STAGE_TABLE As String = "INSERT INTO SalesRep (SystemUserId, Email, Modified) VALUES (@SystemUserId, @Email, @Modified)"
        Private Const USERS_TABLE As String = "UPDATE SalesRep SET Email = @Email, Modified = @Modified WHERE SystemUserId = @SystemUserId"
        Private Const ID_KEY As String = "@ID"
        Private Const DESCRIPTION_KEY As String = "@Description"
        Private Const RATE_KEY As String = "@Rate"
        Private Const STATE_STATUS As String = "@Status"
        Private Const LAST_SYNCD_KEY As String = "@LastSyncd"
        Private Const SYSTEM_USER_ID_KEY As String = "@SystemUserId"
        Private Const EMAIL_KEY As String = "@Email"
        Private Const RECORD_ALREADY_EXISTS_KEY As String = "Cannot insert duplicate key"
        Private Const ERROR_INSERTING_RECORD_KEY As String = "Could not store a tax code - "
        Private Const ERROR_INSERTING_USER_KEY As String = "Could not store a sales rep - "
        Private Const REFRESHED_TAX_CODES_KEY As String = "Finished Refreshing Tax Codes from the internet"
        Private Const REFRESHED_SALES_REPS_KEY As String = "Finished Refreshing Sales Reps from the internet"
        Private Const ERROR_REFRESHING_TAX_DETAILS As String = "Tax code refresh failed - "
        Private Const ERROR_REFRESHING_SALES_REPS As String = "Sales rep refresh failed - "
        Private Const TAX_CODES_LAST_SYNCD_KEY As String = "Tax code refresh error - "
        Private Const ERROR_GETTING_SYNCD_METADATA_FOR_USERS_KEY As String = "Sales rep refresh error - "

        ''' <summary>The time SaveSettingValue records as a table's last sync: now.</summary>
        Private ReadOnly Property CLIENT_ID As Date
            Get
                Return Now
            End Get
        End Property
    End Class
End Namespace
