' Declares plain record types for master data: stock-keeping units, item descriptions, brands,
' payment terms, contacts, customers, tax details, units of measure and per-location stock. Each
' class holds only public auto-implemented properties, with no constructors, logic or validation.
' Unset numbers therefore stay 0, strings stay Nothing and dates stay DateTime.MinValue. No type
' refers to another, so they share no state and need no call order.
Imports System.Runtime.InteropServices
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Data.SqlClient
Imports Microsoft.Identity.Client

Namespace App.Strings
Partial Module ApiRecords

    ''' <summary>
    ''' Nothing checks the planning quantities against each other, so a reorderPoint above
    ''' maximumInventory, or a zero lotSize or orderMultiple, is kept as given. Any code that
    ''' divides by these values must guard against zero itself.
    ''' </summary>
    Public Class StockKeepingUnit
        Public Property itemNo As String
        Public Property locationCode As String
        Public Property variantCode As String
        Public Property reorderPoint As Decimal
        Public Property maximumInventory As Decimal
        Public Property reorderQuantity As Decimal
        Public Property lotSize As Decimal
        Public Property minimumOrderQuantity As Decimal
        Public Property maximumOrderQuantity As Decimal
        Public Property safetyStockQuantity As Decimal
        Public Property orderMultiple As Decimal
        Public Property transferFromCode As String
        Public Property systemModifiedAt As DateTime
        Public Property unitCost As Decimal

    End Class

    ''' <summary>
    ''' The item key here is itemNumber, while StockKeepingUnit, ItemUnitMeasure and
    ''' ItemLocationStock use itemNo. Code that joins these records must map the two names
    ''' explicitly.
    ''' </summary>
    Public Class ItemDescription
        Public Property itemNumber As String
        Public Property code As String
        Public Property description As String
        Public Property description2 As String

    End Class

    Public Class Brand
        Public Property brandID As String
        Public Property brandName2 As String
        Public Property code As String
        Public Property description As String
        Public Property systemModifiedAt As DateTime
    End Class


    ''' <summary>
    ''' PaymentTerm and DirectoryRecord have the same four properties but are distinct types. A
    ''' value of one cannot be passed where the other is expected without copying its fields across.
    ''' </summary>
    Public Class PaymentTerm
        Public Property id As Guid
        Public Property code As String
        Public Property displayName As String
        Public Property lastModifiedDateTime As DateTime
    End Class

    ''' <summary>
    ''' Unlike most records here, Contact has no modification timestamp, so any filtering by change
    ''' time cannot include it.
    ''' </summary>
    Public Class Contact
        Public Property contactNumber As String
        Public Property contactName As String
        Public Property contactType As String
        Public Property relatedType As String
        Public Property contactAlternateEmail As String
    End Class

    Public Class DirectoryRecord
        Public Property id As Guid
        Public Property code As String
        Public Property displayName As String
        Public Property lastModifiedDateTime As DateTime
    End Class
    ''' <summary>
    ''' CodeNameEntry, CodeNameRecord and CodeNameCatalog are identical in shape but are not
    ''' assignable to one another.
    ''' </summary>
    Public Class CodeNameEntry
        Public Property code As String
        Public Property name As String
        Public Property systemModifiedAt As DateTime
    End Class

    Public Class CodeNameRecord
        Public Property code As String
        Public Property name As String
        Public Property systemModifiedAt As DateTime
    End Class

    Public Class TaxDetail
        Public Property taxJurisdictionCode As String
        Public Property taxGroupCode As String
        Public Property taxType As String
        Public Property effectiveDate As DateTime
        Public Property taxBelowMaximum As Decimal
        Public Property systemModifiedAt As DateTime
    End Class

    ''' <summary>
    ''' The dimension fields are independent values. For example, setting length 2, width 3 and
    ''' height 4 leaves cubage unchanged rather than making it 24.
    ''' </summary>
    Public Class ItemUnitMeasure
        Public Property itemNo As String
        Public Property code As String
        Public Property qtyPerUnitOfMeasure As Decimal

        ' --- Dimension Fields (for ItemUnitsOfMeasure) ---
        Public Property length As Decimal
        Public Property width As Decimal
        Public Property height As Decimal
        Public Property cubage As Decimal
        Public Property weight As Decimal

        ' --- Pallet Configuration Fields ---
        Public Property hiNoOfLayersVEL As Decimal
        Public Property tiQtyPerLayerVEL As Decimal
        Public Property systemModifiedAt As DateTime
    End Class

    Public Class CodeNameCatalog
        Public Property code As String
        Public Property name As String
        Public Property systemModifiedAt As DateTime
    End Class

    ''' <summary>
    ''' Both customerNo and code are stored, and nothing here checks that either one is present.
    ''' </summary>
    Public Class CustomerCard
        Public Property customerNo As String
        Public Property code As String
        Public Property name As String
        Public Property address As String
        Public Property address2 As String
        Public Property city As String
        Public Property county As String
        Public Property postCode As String
        Public Property contact As String
        Public Property phoneNo As String
        Public Property faxNo As String
        Public Property eMail As String
        Public Property shipmentMethodCode As String
        Public Property shippingAgentCode As String
        Public Property systemModifiedAt As DateTime
    End Class

    ''' <summary>
    ''' The quantity fields are not derived from one another. Changing quantity or qtyOnSO does not
    ''' update remainingQuantity or the fields ending in 10.
    ''' </summary>
    Public Class ItemLocationStock
        Public Property itemNo As String
        Public Property locationCode As String
        Public Property quantity As Decimal
        Public Property remainingQuantity As Decimal
        Public Property qtyOnSO As Decimal
        Public Property qtyOnPO As Decimal
        Public Property availableInventory10 As Decimal
        Public Property onHandInventory10 As Decimal
        Public Property intransitInventory10 As Decimal
        Public Property offsiteInventory10 As Decimal
        Public Property qtyonSalesOrder10 As Decimal
        Public Property qtyonPurchOrder10 As Decimal
        Public Property onHoldInventory10 As Decimal
        ''' <summary>
        ''' This record names its timestamp lastModified, whereas most others use systemModifiedAt,
        ''' so code that reads timestamps across all records cannot rely on a single property name.
        ''' </summary>
        Public Property lastModified As DateTime
    End Class

End Module
End Namespace
