' Holds plain record classes that Newtonsoft.Json fills from API payloads. Properties bind to JSON
' keys by name, except the "no", "type" and "date" keys, which are renamed through JsonProperty
' because those names would be unclear or clash with VB keywords. PurchasePrice also carries two
' shared predicates that judge a price's validity window against the current local date, so they
' can be passed directly as filters over price lists.
Imports Newtonsoft.Json

Namespace App.Strings
Partial Module ApiRecords
    Public Class Item2
        ''' <summary>
        ''' Maps the JSON key "no" onto ItemNumber, so the payload key and the VB property name
        ''' differ on purpose.
        ''' </summary>
        <JsonProperty("no")>
        Public Property ItemNumber As String
        ''' <summary>
        ''' Maps the JSON key "type" onto ItemType, because Type is a VB keyword.
        ''' </summary>
        <JsonProperty("type")>
        Public Property ItemType As String
        Public Property name As String
        Public Property name2 As String
        Public Property searchName As String
        Public Property baseUnitOfMeasure As String
        ''' <summary>
        ''' Cost and price are Decimal so monetary values keep exact fractional cents with no binary
        ''' rounding.
        ''' </summary>
        Public Property unitCost As Decimal
        Public Property unitPrice As Decimal
        Public Property blocked As Boolean
        Public Property taxGroupCode As String
        Public Property systemModifiedAt As DateTime
    End Class
    Public Class ShipmentMethod
        Public Property id As Guid
        Public Property code As String
        Public Property displayName As String
        Public Property lastModifiedDateTime As DateTime
    End Class
    Public Class PriceGroup
        Public Property code As String
        Public Property priceIncludesVAT As Boolean
        Public Property allowInvoiceDisc As Boolean
        Public Property description As String
        Public Property allowLineDisc As Boolean
        Public Property systemModifiedAt As DateTime
        Public Property haLockItemSalesVEL As Boolean
        Public Property posted As Boolean
        Public Property favourite As Boolean
        Public Property isdefault As Boolean
    End Class
    Public Class SalesPrice
        Public Property itemNo As String
        Public Property salesCode As String
        Public Property unitPrice As Decimal
        Public Property currencyCode As String
        ''' <summary>
        ''' An ending date missing from the payload stays at DateTime.MinValue, and
        ''' PurchasePrice.currentPricing relies on that value to mean "no end".
        ''' </summary>
        Public Property startingDate As DateTime
        Public Property endingDate As DateTime
        Public Property priceIncludesVAT As Boolean
        Public Property allowInvoiceDisc As Boolean
        Public Property salesType As String
        Public Property minimumQuantity As Decimal
        Public Property unitOfMeasureCode As String
        Public Property variantCode As String
        Public Property allowLineDisc As Boolean
        Public Property systemModifiedAt As DateTime
    End Class
    Public Class PurchasePrice
        Public Property productNo As String
        Public Property sourceNo As String
        Public Property unitPrice As Decimal
        Public Property currencyCode As String
        Public Property startingDate As DateTime
        Public Property endingDate As DateTime
        Public Property amountType As String
        Public Property priceIncludesVAT As Boolean
        Public Property allowInvoiceDisc As Boolean
        Public Property sourceType As String
        Public Property minimumQuantity As Decimal
        Public Property unitOfMeasureCode As String
        Public Property variantCode As String
        Public Property allowLineDisc As Boolean
        Public Property systemModifiedAt As DateTime
        Public Property created As DateTime
        Public Property externalitemid As String
        Public Property imported As Boolean
        Public Property exported As Boolean
        Public Property favourite As Boolean

        ''' <summary>True while the price has not ended (no ending date, or one from today on).</summary>
        Public Shared Function currentPricing(p As PurchasePrice) As Boolean
            ' MinValue marks an open-ended price. Because Today is midnight, an ending date of
            ' today at any hour still counts, while yesterday's returns False. The starting date
            ' is not checked, so a future price also reports as current.
            Return p.endingDate = DateTime.MinValue OrElse p.endingDate >= Today
        End Function

        ''' <summary>True when the price starts after today.</summary>
        Public Shared Function futurePricing(p As PurchasePrice) As Boolean
            ' Strict comparison against midnight: a start of today at 00:00 is not future, but a
            ' start later today carrying a time part would be.
            Return p.startingDate > Today
        End Function
    End Class
    Public Class PurchaseInvoice
        Public Property id As String
        Public Property number As String
        Public Property orderNumber As String
        Public Property lastModifiedDateTime As DateTime
        ''' <summary>
        ''' Stays Nothing when the payload omits the lines key, so callers should test for Nothing
        ''' before iterating.
        ''' </summary>
        Public Property purchaseInvoiceLinesvel As List(Of PurchaseInvoiceLine)
    End Class
    Public Class PurchaseInvoiceLine
        Public Property sequence As Integer
        Public Property lineType As String
        Public Property lineObjectNumber As String
        Public Property unitOfMeasureCode As String
        ''' <summary>
        ''' Integer quantity, unlike the Decimal quantities on the price records.
        ''' </summary>
        Public Property quantity As Integer
        Public Property expectedReceiptDate As DateTime
        Public Property locationCode As String
    End Class
    Public Class CommentLine
        Public Property tableName As String
        ''' <summary>
        ''' The JSON "no" key carries the document number this comment line belongs to.
        ''' </summary>
        <JsonProperty("no")>
        Public Property DocumentNo As String
        Public Property lineNo As Integer
        ''' <summary>
        ''' Date is the VB alias of DateTime. The JSON "date" key is renamed because Date is a
        ''' keyword.
        ''' </summary>
        <JsonProperty("date")>
        Public Property DocumentDate As Date
        Public Property comment As String
        Public Property systemModifiedAt As DateTime
    End Class
    Public Class SalesLineDiscount
        Public Property systemId As Guid
        Public Property code As String
        Public Property salesType As String
        Public Property salesCode As String
        ''' <summary>
        ''' The JSON "type" key becomes DiscountType, keeping it apart from salesType just above.
        ''' </summary>
        <JsonProperty("type")>
        Public Property DiscountType As String
        Public Property currencyCode As String
        Public Property unitOfMeasureCode As String
        ''' <summary>
        ''' Held as a Decimal, like the monetary fields, so no binary rounding creeps in.
        ''' </summary>
        Public Property lineDiscount As Decimal
        Public Property minimumQuantity As Decimal
        Public Property variantCode As String
        Public Property startingDate As DateTime
        Public Property endingDate As DateTime
        Public Property haswIDVEL As Integer
        Public Property systemModifiedAt As DateTime
    End Class
    Partial Public Class DateRangeFilter
        Private _referenceTypeNo As String
        Private _startingDate As DateTime
        Private _endingDate As DateTime

        Public Property itemNo As String
        Public Property variantCode As String
        Public Property unitOfMeasure As String
        Public Property description As String
        Public Property systemModifiedAt As DateTime
        ''' <summary>
        ''' Paired with referenceNo to name what a filter row refers to.
        ''' </summary>
        Public Property referenceType As String
        Public Property referenceNo As String
    End Class
End Module
End Namespace
