Namespace SellaVik
    ''' <summary>Lock keys of the refreshes (their names are the keys).</summary>
    Public Enum ToDoer
        ''' <summary>
        ''' Members take implicit values from 0 in declaration order, so refreshUOM is 0 and
        ''' refreshLocations 1. A key taken with ToString is the member's name, so renaming a member
        ''' changes its lock key, while reordering changes only its number.
        ''' </summary>
        refreshUOM
        ''' <summary>
        ''' Each member has a counterpart in ServiceConfigurations whose name differs only in its
        ''' first letter's case, and that counterpart holds the endpoint.
        ''' </summary>
        refreshLocations
    End Enum

    ''' <summary>Lock keys of the price refreshes.</summary>
    Public Class LockNames
        ''' <summary>
        ''' LockManager.GetLock returns one object per exact text, and its ConcurrentDictionary
        ''' compares strings case-sensitively. Any code passing "CustPriceGroup" shares this lock;
        ''' "custpricegroup" would get a different object.
        ''' </summary>
        Public Const REFRESH_CUSTPRICEGROUP_LOCK As String = "CustPriceGroup"
        ''' <summary>
        ''' Its text equals TABLE_CONST_SALESPRICINGS, so passing either constant to GetLock yields
        ''' the same lock object.
        ''' </summary>
        Public Const REFRESH_SALESPRICE_LOCK As String = "SalesPrice"
    End Class

    ''' <summary>API entity endpoints.</summary>
    Public Class ServiceConfigurations
        ''' <summary>
        ''' Each value is an API entity set name, in the form Utils.CreateApiConfig takes as its
        ''' endpoint argument.
        ''' </summary>
        Public Const RefreshUOM As String = "unitsOfMeasure"
        Public Const RefreshLocations As String = "locations"
    End Class

    ''' <summary>Keys under which a refresh records its sync.</summary>
    Public Class EntityRefreshNames
        ''' <summary>
        ''' These keys differ from the endpoint texts. A recorded sync is found under UOM or
        ''' Location, not under unitsOfMeasure or locations.
        ''' </summary>
        Public Const UOMMaster As String = "UOM"
        Public Const LocationMaster As String = "Location"
    End Class

    ''' <summary>SQL of the refreshes (src/schema.sql holds their tables).</summary>
    Public Class SqlStrings
        Public Class UOMMaster
            ''' <summary>
            ''' DELETE removes rows one by one and still works when a foreign key references UOM.
            ''' TRUNCATE TABLE is refused in that case, and it resets any identity seed.
            ''' </summary>
            Public Const DeleteAll As String = "DELETE FROM UOM"
            Public Const TruncateAll As String = "TRUNCATE TABLE UOM"
            ''' <summary>
            ''' SqlCommand needs all three parameters present. A Nothing value must be sent as
            ''' DBNull.Value, or ExecuteNonQuery fails because the parameter was not supplied.
            ''' </summary>
            Public Const InsertFull As String = "INSERT INTO UOM (UOMName, UPCCode, ModifiedOn) VALUES (@UOMName, @UPCCode, @ModifiedOn)"
            ''' <summary>
            ''' Matches on UOMName only and reports zero affected rows when no row has that name.
            ''' The update-first loops in Service1 treat that zero as the cue to run the insert.
            ''' </summary>
            Public Const UpdateModified As String = "UPDATE UOM SET UPCCode = @UPCCode, ModifiedOn = @ModifiedOn WHERE UOMName = @UOMName"
        End Class

        ''' <summary>
        ''' The same four statements as UOMMaster, with LocationName as the key and Company in place
        ''' of UPCCode.
        ''' </summary>
        Public Class LocationMaster
            Public Const DeleteAll As String = "DELETE FROM Location"
            Public Const TruncateAll As String = "TRUNCATE TABLE Location"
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
        Private Const EXCEPTION_DUPLICATE_KEY As String = "Cannot insert duplicate key"

        ' RefreshTaxDetails and RefreshSalesReps (Service1.TaxCodesAndSalesReps.vb)
        Private Const TAX_CODES_LKEY As String = "TaxCode"
        ''' <summary>
        ''' Both lock keys equal their table names. Because GetLock keys on exact text, these
        ''' serialize only with callers that pass the same words.
        ''' </summary>
        Private Const SALES_REPS_LKEY As String = "SalesRep"
        Private Const NO_CONNECTION_KEY As String = "No Database Connection"
        Private Const EMPTYING_TAX_CODES_KEY As String = "Refreshing All Tax Codes"
        Private Const EMPTYING_USERS_KEY As String = "Refreshing All Sales Reps"
        ''' <summary>
        ''' Starts with an ampersand because it is appended after other query options. The formatted
        ''' date follows the trailing space, giving "&amp;$filter=systemModifiedAt gt &lt;date&gt;".
        ''' </summary>
        Private Const LAST_MODIFIED_AFTER As String = "&$filter=systemModifiedAt gt "
        ''' <summary>
        ''' A caller's extra filter is joined with FILTER_AND when the date condition is already
        ''' present, and otherwise opens with FILTER_START. A filter "x" gives
        ''' "&amp;$filter=systemModifiedAt gt &lt;date&gt; and x" or just "&amp;$filter=x".
        ''' </summary>
        Private Const FILTER_START As String = "&$filter="
        Private Const FILTER_AND As String = " and "
        Private Const AUTHORIZATION_KEY As String = "Bearer"
        Private Const JSON_KEY As String = "application/json"
        ''' <summary>
        ''' Has no leading ampersand, so it goes first, with OFFSET_KEY and any filter appended
        ''' after it. With a page size of 500, the third page asks for "$top=500&amp;$skip=1000".
        ''' </summary>
        Private Const TOP_KEY As String = "$top="
        Private Const OFFSET_KEY As String = "&$skip="
        Private Const ERROR_TAX_DETAIL_TIMEOUT As String = "Tax code refresh timed out"
        Private Const ERROR_SALES_REPS_PAGE_TIMEOUT As String = "Sales rep refresh timed out"
        ''' <summary>
        ''' The trailing " - " leaves room for the reason phrase or exception message that is
        ''' appended after it.
        ''' </summary>
        Private Const ERROR_REFRESHING_TAX_DETAILS_KEY As String = "Tax Code Refresh response is not valid - "
        Private Const ERROR_REFRESHING_USERS_KEY As String = "Sales Rep Refresh response is not valid - "
        ''' <summary>
        ''' Both statements empty TaxCode. TRUNCATE is refused if a foreign key references the
        ''' table, where DELETE still works.
        ''' </summary>
        Private Const DELETE_TAX_CODES_SQL As String = "DELETE FROM TaxCode"
        Private Const TRUNCATE_TAX_CODES_SQL As String = "TRUNCATE TABLE TaxCode"
        Private Const DELETE_SALES_REPS_SQL As String = "DELETE FROM SalesRep"
        ''' <summary>
        ''' Despite its name, this truncates SalesRep; DELETE_SALES_REPS_SQL holds the DELETE form.
        ''' </summary>
        Private Const DELETE_USERS_SQL As String = "TRUNCATE TABLE SalesRep"
        ''' <summary>
        ''' The update's WHERE on ID affects zero rows for a new code. One set of five parameters,
        ''' named by the *_KEY constants below, serves both statements.
        ''' </summary>
        Private Const INSERT_TAX_CODE_SQL As String = "INSERT INTO TaxCode (ID, Description, Rate, Status, LastSyncd) VALUES (@ID, @Description, @Rate, @Status, @LastSyncd)"
        Private Const UPDATE_TAX_CODE_SQL As String = "UPDATE TaxCode SET Description = @Description, Rate = @Rate, Status = @Status, LastSyncd = @LastSyncd WHERE ID = @ID"
        ''' <summary>
        ''' Keyed by SystemUserId. Email and Modified are the only columns the update rewrites.
        ''' </summary>
        Private Const INSERT_SALES_REP_SQL As String = "INSERT INTO SalesRep (SystemUserId, Email, Modified) VALUES (@SystemUserId, @Email, @Modified)"
        Private Const UPDATE_SALES_REP_SQL As String = "UPDATE SalesRep SET Email = @Email, Modified = @Modified WHERE SystemUserId = @SystemUserId"
        Private Const ID_KEY As String = "@ID"
        Private Const DESCRIPTION_KEY As String = "@Description"
        Private Const RATE_KEY As String = "@Rate"
        Private Const STATUS_KEY As String = "@Status"
        Private Const LAST_SYNCD_KEY As String = "@LastSyncd"
        Private Const SYSTEM_USER_ID_KEY As String = "@SystemUserId"
        Private Const EMAIL_KEY As String = "@Email"
        ''' <summary>
        ''' Same text as EXCEPTION_DUPLICATE_KEY. SQL Server's unique-index message begins "Cannot
        ''' insert duplicate key row", so a Contains check matches it, but only while the server
        ''' reports messages in English.
        ''' </summary>
        Private Const RECORD_ALREADY_EXISTS_KEY As String = "Cannot insert duplicate key"
        Private Const ERROR_INSERTING_RECORD_KEY As String = "Could not store a tax code - "
        Private Const ERROR_INSERTING_USER_KEY As String = "Could not store a sales rep - "
        Private Const REFRESHED_TAX_CODES_KEY As String = "Finished Refreshing Tax Codes from the internet"
        Private Const REFRESHED_SALES_REPS_KEY As String = "Finished Refreshing Sales Reps from the internet"
        Private Const ERROR_REFRESHING_TAX_DETAILS As String = "Tax code refresh failed - "
        Private Const ERROR_REFRESHING_SALES_REPS As String = "Sales rep refresh failed - "
        Private Const ERROR_TAX_CODES_KEY As String = "Tax code refresh error - "
        Private Const ERROR_SALES_REPS_KEY As String = "Sales rep refresh error - "

        ' RefreshCustPriceGroup and RefreshSalesPrices (Service1.PriceGroupsAndSalesPrices.vb)
        Private Const TEXT_APP_ERROR As String = "Error: "
        Private Const TEXT_APP_INFO As String = "Info: "
        Private Const TEXT_APP_WARNING As String = "Warning: "
        Private Const ERROR_STRING_CANNOT_SAVE_TO_SQL As String = "No Database Connection"
        Private Const INFO_STRING_CUSTPRICEGROUP_COMPLETERESYNC As String = "Refreshing All Customer Price Groups"
        Private Const INFO_STRING_SALESPRICE_COMPLETERESYNC As String = "Refreshing All Sales Prices"
        Private Const ERROR_WEBSERVICE_OPTION_NO_RESYNCVS As String = "Unable to refresh from internet - no or bad connection"
        Private Const ERROR_STRING_WEBSERVICE_ERROR As String = "Refresh response is not valid - "
        ''' <summary>
        ''' Both begin with a space because the record count goes in front, as in "120 Sales Prices
        ''' retrieved from the internet".
        ''' </summary>
        Private Const INFO_STRING_CUSTOMER_PRICE_GROUP As String = " Customer Price Groups retrieved from the internet"
        Private Const INFO_STRING_SALES_PRICINGS As String = " Sales Prices retrieved from the internet"
        Private Const ERROR_STRING_DB_ERROR As String = "Could not store a row - "
        Private Const INFO_STRING_COMMIT_CUSTPRICEGROUP As String = "Finished Refreshing Customer Price Groups from the internet"
        Private Const INFO_STRING_COMMIT_SALES_PRICING As String = "Finished Refreshing Sales Prices from the internet"
        Private Const WARNING_STRING_UNABLE_TO_REFRESH_CUSTPRICEGROUP As String = "Customer price group refresh failed - "
        Private Const WARNING_STRING_UNABLE_TO_REFRESH_SALES_PRICE As String = "Sales price refresh failed - "
        Private Const ERROR_STRING_UNABLE_TO_REFRESH_CUSTPRICEGROUP As String = "Customer price group refresh error - "
        Private Const ERROR_STRING_UNABLE_TO_REFRESH_SALES_PRICING As String = "Sales price refresh error - "
        Private Const URL_CUSTOMER_PRICE_GROUP As String = "customerPriceGroups"
        Private Const URL_SALES_PRICE As String = "salesPrices"
        Private Const TEXT_SLASH_CHARACTER As String = "/"
        ''' <summary>What follows the entity set and the slash: nothing.</summary>
        Private Const SERVICE_AUTHORISATION As String = ""
        ''' <summary>
        ''' TEXT_S_MODIFIED_FIELDNAME followed by TEXT_GREATER_THAN spells the same text as
        ''' LAST_MODIFIED_AFTER. So does TEXT_MODIFIED_URL followed by URL_FILTER.
        ''' </summary>
        Private Const TEXT_S_MODIFIED_FIELDNAME As String = "&$filter=systemModifiedAt"
        Private Const TEXT_GREATER_THAN As String = " gt "
        Private Const TEXT_MODIFIED_URL As String = "&$filter="
        Private Const URL_FILTER As String = "systemModifiedAt gt "
        ''' <summary>The space that joins the start date's condition to the filter's start.</summary>
        Private Const URL_JOIN_AND_CHARACTER As String = " "
        ''' <summary>
        ''' Same texts as AUTHORIZATION_KEY and JSON_KEY: the Bearer scheme name and the JSON media
        ''' type.
        ''' </summary>
        Private Const CONST_PARAMETER_NAME_BEARER_AUTHORISATION As String = "Bearer"
        Private Const CONST_PARAMETER_NAME_ODATA_TYPE As String = "application/json"
        ''' <summary>
        ''' SQL Server's wording for a primary key violation, which differs from the duplicate-key
        ''' text reported by unique indexes. Checking for both covers a key enforced either way.
        ''' </summary>
        Private Const CONST_ERROR_STRING_VIOLATION_OF_PRIMARY_KEY As String = "Violation of PRIMARY KEY constraint"
        ''' <summary>
        ''' The same two ways of emptying a table as above, here for CustPriceGroup.
        ''' </summary>
        Private Const SQL_CLEAR_IW_CUSTOMERPRICEGROUP As String = "DELETE FROM CustPriceGroup"
        Private Const SQL_SP_CLEAR_AVAILABLECUSTOMERPRICEGROUPS As String = "TRUNCATE TABLE CustPriceGroup"
        ''' <summary>
        ''' Five columns keyed by CustomerPriceGroupId. The update sets the other four, so one
        ''' parameter set serves both statements.
        ''' </summary>
        Private Const SQL_SP_INSERT_AVAILABLECUSTOMERPRICEGROUPS As String = "INSERT INTO CustPriceGroup (CustomerPriceGroupId, DisplayValue, PublicValue, Favourite, IsDefault) VALUES (@CustomerPriceGroupId, @DisplayValue, @PublicValue, @Favourite, @IsDefault)"
        Private Const SQL_SP_UPDATE_AVAILABLECUSTOMERPRICEGROUPS As String = "UPDATE CustPriceGroup SET DisplayValue = @DisplayValue, PublicValue = @PublicValue, Favourite = @Favourite, IsDefault = @IsDefault WHERE CustomerPriceGroupId = @CustomerPriceGroupId"
        Private Const SQL_CLEAR_IW_SALESPRICING As String = "DELETE FROM SalesPrice"
        Private Const SQL_CLEAR_SALESPRICE As String = "DELETE FROM SalesPrice WHERE Article = @Article AND SellingUnit = @SellingUnit AND ValidFromDate = @ValidFromDate AND AccountNum = @AccountNum AND Currency = @Currency AND Note = @PriceUnit AND UnitId = @UnitId"
        ''' <summary>
        ''' Fifteen columns. The update matches on Article, ValidFromDate, Note, AccountNum,
        ''' SellingUnit, Currency and UnitId and sets the other eight, so one parameter set serves
        ''' both statements.
        ''' </summary>
        Private Const SQL_SP_INSERT_SALESPRICE As String = "INSERT INTO SalesPrice (Article, ValidFromDate, Price, ValidFromTime, Note, Modified, Created, Imported, Exported, AccountNum, SellingUnit, Currency, UnitId, Favourite, ExternalItemId) VALUES (@Article, @ValidFromDate, @Price, @ValidFromTime, @Note, @Modified, @Created, @Imported, @Exported, @AccountNum, @SellingUnit, @Currency, @UnitId, @Favourite, @ExternalItemId)"
        Private Const SQL_SP_UPDATE_SALESPRICE As String = "UPDATE SalesPrice SET Price = @Price, ValidFromTime = @ValidFromTime, Modified = @Modified, Created = @Created, Imported = @Imported, Exported = @Exported, Favourite = @Favourite, ExternalItemId = @ExternalItemId WHERE Article = @Article AND ValidFromDate = @ValidFromDate AND Note = @Note AND AccountNum = @AccountNum AND SellingUnit = @SellingUnit AND Currency = @Currency AND UnitId = @UnitId"
        Private Const TEXT_PARAMETER_NAME_PARAM_CUSTOMERPRICEGROUPID As String = "@CustomerPriceGroupId"
        Private Const TEXT_PARAMETER_NAME_DISPLAYVALUE As String = "@DisplayValue"
        Private Const TEXT_PARAMETER_NAME_PARAM_PUBLICVALUE As String = "@PublicValue"
        Private Const TEXT_PARAMETER_NAME_PARAM_FAVOURITE As String = "@Favourite"
        Private Const TEXT_PARAMETER_NAME_PARAM_ISDEFAULT As String = "@IsDefault"
        Private Const TEXT_PARAMETER_NAME_PARAM_ARTICLE As String = "@Article"
        Private Const TEXT_PARAMETER_NAME_PARAM_VALIDFROMDATE As String = "@ValidFromDate"
        Private Const TEXT_PARAMETER_NAME_PARAM_NOTE As String = "@Note"
        Private Const TEXT_PARAMETER_NAME_PARAM_ACCOUNTNUM As String = "@AccountNum"
        Private Const TEXT_PARAMETER_NAME_PARAM_CURRENCY As String = "@Currency"
        Private Const TEXT_PARAMETER_NAME_PARAM_UNITID As String = "@UnitId"
        ''' <summary>
        ''' Of the statements here, only SQL_CLEAR_SALESPRICE uses this parameter.
        ''' </summary>
        Private Const TEXT_PARAMETER_NAME_PARAM_PRICEUNIT As String = "@PriceUnit"
        Private Const TEXT_PARAMETER_NAME_PARAM_EXTERNALITEMID As String = "@ExternalItemId"
        Private Const TEXT_PARAMETER_NAME_PARAM_PRICE As String = "@Price"
        Private Const TEXT_PARAMETER_NAME_PARAM_SELLINGUNIT As String = "@SellingUnit"
        Private Const TEXT_PARAMETER_NAME_PARAM_VALIDFROMTIME As String = "@ValidFromTime"
        Private Const TEXT_PARAMETER_NAME_PARAM_MODIFIED As String = "@Modified"
        Private Const TEXT_PARAMETER_NAME_PARAM_CREATED As String = "@Created"
        Private Const TEXT_PARAMETER_NAME_PARAM_IMPORTED As String = "@Imported"
        Private Const TEXT_PARAMETER_NAME_PARAM_EXPORTED As String = "@Exported"
        ''' <summary>The date the API sends for "no date".</summary>
        Private Const CONST_DATE_1970_1_1 As String = "1970-01-01"
        ''' <summary>The earliest date SQL Server's datetime holds.</summary>
        Private Const CONST_MINIMUM_SQL_DATE As String = "1753-01-01"
        ''' <summary>
        ''' Same text as REFRESH_SALESPRICE_LOCK and as the table name in the SalesPrice statements.
        ''' </summary>
        Private Const TABLE_CONST_SALESPRICINGS As String = "SalesPrice"

        ''' <summary>The time SaveSettingValue records as a table's last sync: the start of the running tick.</summary>
        Private Property CLIENT_ID As Date
    End Class
End Namespace
