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

        ''' <summary>The time SaveSettingValue records as a table's last sync: now.</summary>
        Private ReadOnly Property CLIENT_ID As Date
            Get
                Return Now
            End Get
        End Property
    End Class
End Namespace
