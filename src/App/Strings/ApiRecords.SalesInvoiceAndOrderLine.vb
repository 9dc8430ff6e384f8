' Holds the JSON request and response shapes for a sales invoice and a sales order line, nested in
' the ApiRecords module, for use with Newtonsoft.Json. Most values are paired with a Boolean
' "Specified" flag and a ShouldSerializeX method. Json.NET calls each ShouldSerializeX method
' while writing and leaves the value out whenever the flag is False, so a caller controls which
' keys go out by setting flags, not values. The flags are marked JsonIgnore, so they never appear
' in the JSON themselves. A few line amounts are JsonIgnore outright and are never written or
' read. SalesOrderLine.Initialize clears its flags before a line is refilled.
Namespace App.Strings
Partial Module ApiRecords


    Partial Public Class SalesInvoice

        ''' <summary>
        ''' Each value field is followed by its own Boolean flag. The flag alone decides whether the
        ''' value is sent, so the pair must be kept together when a field is added or renamed.
        ''' </summary>
        Private _id As Guid
        Private _idSpecified As Boolean
        Private _number As String
        Private _numberSpecified As Boolean
        Private _externalDocumentNumber As String
        Private _externalDocumentNumberSpecified As Boolean
        Private _invoiceDate As String
        Private _invoiceDateSpecified As Boolean
        Private _postingDate As String
        Private _postingDateSpecified As Boolean
        Private _customerNumber As String
        Private _customerNumberSpecified As Boolean
        Private _customerName As String
        Private _customerNameSpecified As Boolean
        Private _shipToName As String
        Private _shipToNameSpecified As Boolean
        Private _shipToContact As String
        Private _shipToContactSpecified As Boolean
        Private _shipToAddressLine1 As String
        Private _shipToAddressLine1Specified As Boolean
        Private _shipToAddressLine2 As String
        Private _shipToAddressLine2Specified As Boolean
        Private _shipToCity As String
        Private _shipToCitySpecified As Boolean
        Private _shipToCountry As String
        Private _shipToCountrySpecified As Boolean
        Private _shipToState As String
        Private _shipToStateSpecified As Boolean
        Private _shipToPostCode As String
        Private _shipToPostCodeSpecified As Boolean
        Private _currencyCode As String
        Private _currencyCodeSpecified As Boolean
        ''' <summary>
        ''' Unlike its neighbours, the order id and order number have no companion flag field in
        ''' this class.
        ''' </summary>
        Private _orderId As Guid
        Private _orderNumber As String
        Private _paymentTermsId As Guid
        Private _paymentTermsIdSpecified As Boolean
        Private _shipmentMethodId As Guid
        Private _shipmentMethodIdSpecified As Boolean
        Private _salesperson As String
        Private _salespersonSpecified As Boolean
        Private _pricesIncludeTax As Boolean   'True If price includes tax, otherwise False.
        ''' <summary>
        ''' The discount has a flag, but the three totals that follow have none, so nothing here
        ''' records whether they were set.
        ''' </summary>
        Private _discountAmount As Decimal
        Private _discountAmountSpecified As Boolean
        Private _totalAmountExcludingTax As Decimal
        Private _totalTaxAmount As Decimal
        Private _totalAmountIncludingTax As Decimal
        ''' <summary>
        ''' Status is held as free text; nothing in this class checks it against the listed values.
        ''' </summary>
        Private _status As String 'Draft, In Review, Open, Paid, Canceled, Corrective
        Private _statusSpecified As Boolean
        Private _lastModifiedDateTime As DateTime
        Private _lastModifiedDateTimeSpecified As Boolean
        Private _phoneNumber As String
        Private _phoneNumberSpecified As Boolean
        Private _email As String
        Private _emailSpecified As Boolean
        ''' <summary>
        ''' The invoice lines travel as a nested list with their own flag. A flagged list that was
        ''' never assigned is still Nothing, which is not the same as an empty list.
        ''' </summary>
        Private _salesInvoiceLinesvel As List(Of InvoiceLineRecord)
        Private _salesInvoiceLinesvelSpecified As Boolean
        ''' <summary>
        ''' The payment term and shipment method are nested objects, each with a flag, separate from
        ''' the Guid ids paymentTermsId and shipmentMethodId above.
        ''' </summary>
        Private _paymentTerm As PaymentTerm
        Private _paymentTermSpecified As Boolean
        Private _shipmentMethod As ShipmentMethod
        Private _shipmentMethodSpecified As Boolean
        ''' <summary>
        ''' The ha…VEL fields and the OMS number follow the same value-and-flag pairing as the
        ''' standard fields.
        ''' </summary>
        Private _hadataVEL As String
        Private _hadataVELSpecified As Boolean
        Private _haFromQuoteNoVEL As String
        Private _haFromQuoteNoVELSpecified As Boolean
        Private _haPendingPODVEL As Boolean
        Private _haPendingPODVELSpecified As Boolean
        Private _haJobNoVEL As String
        Private _haJobNoVELSpecified As Boolean
        Private _haSyncStampVEl As String
        Private _haSyncStampVElSpecified As Boolean
        Private _haCustomerOrderNoVEL As String
        Private _haCustomerOrderNoVELSpecified As Boolean
        Private _omsNo As String
        Private _omsNoSpecified As Boolean
        Private _shipmentDate As String
        Private _shipmentDateSpecified As Boolean
        Private _shippingAgentCode As String
        Private _shippingAgentCodeSpecified As Boolean

        ''' <summary>
        ''' The constructor sets nothing. Every field starts at its type default: Guid.Empty,
        ''' Nothing, 0 or False. Because every flag starts False, none of the flag-guarded
        ''' properties is written until a caller sets its flag.
        ''' </summary>
        Public Sub New()
            MyBase.New()

        End Sub

        ''' <summary>
        ''' The setter only stores the value; it does not touch idSpecified. Assigning an id without
        ''' also setting idSpecified = True leaves the id out of the JSON.
        ''' </summary>
        Public Property id As Guid
            Get
                Return _id
            End Get
            Set(value As Guid)
                _id = value
            End Set
        End Property

        ''' <summary>
        ''' JsonIgnore keeps the flag out of the JSON, so it serves only the application and
        ''' ShouldSerializeid.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore>
        Public Property idSpecified As Boolean
            Get
                Return _idSpecified
            End Get
            Set(value As Boolean)
                _idSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Json.NET finds this method by its name, "ShouldSerialize" plus the exact property name,
        ''' and skips the id when it returns False. Renaming the property without renaming this
        ''' method silently makes the id always serialize. Example: id set to a new Guid with
        ''' idSpecified left False gives output with no "id" key, while idSpecified True with no id
        ''' assigned sends Guid.Empty.
        ''' </summary>
        Public Function ShouldSerializeid() As Boolean
            Return Me.idSpecified
        End Function

        ''' <summary>
        ''' Same pattern as id. A flagged number that was never assigned is still Nothing, and that
        ''' Nothing is what the serializer receives.
        ''' </summary>
        Public Property number As String
            Get
                Return _number
            End Get
            Set(value As String)
                _number = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property numberSpecified As Boolean
            Get
                Return _numberSpecified
            End Get
            Set(value As Boolean)
                _numberSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' The name must match the property exactly; the case of "number" matters to Json.NET's
        ''' lookup.
        ''' </summary>
        Public Function ShouldSerializenumber() As Boolean
            Return Me.numberSpecified
        End Function

        ''' <summary>
        ''' A document number supplied from outside, flag-guarded like the rest.
        ''' </summary>
        Public Property externalDocumentNumber As String
            Get
                Return _externalDocumentNumber
            End Get
            Set(value As String)
                _externalDocumentNumber = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property externalDocumentNumberSpecified As Boolean
            Get
                Return _externalDocumentNumberSpecified
            End Get
            Set(value As Boolean)
                _externalDocumentNumberSpecified = value
            End Set
        End Property

        Public Function ShouldSerializeexternalDocumentNumber() As Boolean
            Return Me.externalDocumentNumberSpecified
        End Function

        ''' <summary>
        ''' The invoice date is a String, so no date formatting happens here; whatever text the
        ''' caller stores is sent as is.
        ''' </summary>
        Public Property invoiceDate As String
            Get
                Return _invoiceDate
            End Get
            Set(value As String)
                _invoiceDate = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property invoiceDateSpecified As Boolean
            Get
                Return _invoiceDateSpecified
            End Get
            Set(value As Boolean)
                _invoiceDateSpecified = value
            End Set
        End Property

        Public Function ShouldSerializeinvoiceDate() As Boolean
            Return Me.invoiceDateSpecified
        End Function

        ''' <summary>
        ''' Like invoiceDate, the posting date is plain text that the caller must already have
        ''' formatted.
        ''' </summary>
        Public Property postingDate As String
            Get
                Return _postingDate
            End Get
            Set(value As String)
                _postingDate = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property postingDateSpecified As Boolean
            Get
                Return _postingDateSpecified
            End Get
            Set(value As Boolean)
                _postingDateSpecified = value
            End Set
        End Property

        Public Function ShouldSerializepostingDate() As Boolean
            Return Me.postingDateSpecified
        End Function

        ''' <summary>
        ''' The customer number and name have separate flags, so either can be sent without the
        ''' other.
        ''' </summary>
        Public Property customerNumber As String
            Get
                Return _customerNumber
            End Get
            Set(value As String)
                _customerNumber = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property customerNumberSpecified As Boolean
            Get
                Return _customerNumberSpecified
            End Get
            Set(value As Boolean)
                _customerNumberSpecified = value
            End Set
        End Property

        Public Function ShouldSerializecustomerNumber() As Boolean
            Return Me.customerNumberSpecified
        End Function

        Public Property customerName As String
            Get
                Return _customerName
            End Get
            Set(value As String)
                _customerName = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property customerNameSpecified As Boolean
            Get
                Return _customerNameSpecified
            End Get
            Set(value As Boolean)
                _customerNameSpecified = value
            End Set
        End Property

        Public Function ShouldSerializecustomerName() As Boolean
            Return Me.customerNameSpecified
        End Function

        ''' <summary>
        ''' Each ship-to field has its own flag, so an update can send just the lines of the address
        ''' that changed.
        ''' </summary>
        Public Property shipToName As String
            Get
                Return _shipToName
            End Get
            Set(value As String)
                _shipToName = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property shipToNameSpecified As Boolean
            Get
                Return _shipToNameSpecified
            End Get
            Set(value As Boolean)
                _shipToNameSpecified = value
            End Set
        End Property

        Public Function ShouldSerializeshipToName() As Boolean
            Return Me.shipToNameSpecified
        End Function

        ''' <summary>
        ''' Same pairing as shipToName.
        ''' </summary>
        Public Property shipToContact As String
            Get
                Return _shipToContact
            End Get
            Set(value As String)
                _shipToContact = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property shipToContactSpecified As Boolean
            Get
                Return _shipToContactSpecified
            End Get
            Set(value As Boolean)
                _shipToContactSpecified = value
            End Set
        End Property

        Public Function ShouldSerializeshipToContact() As Boolean
            Return Me.shipToContactSpecified
        End Function

        Public Property shipToAddressLine1 As String
            Get
                Return _shipToAddressLine1
            End Get
            Set(value As String)
                _shipToAddressLine1 = value
            End Set
        End Property

    End Class

    Partial Public Class SalesOrderLine

        ''' <summary>
        ''' The flag for unitPrice follows the same rule as the invoice flags: unitPrice is written
        ''' only while this is True.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore>
        Public Property unitPriceSpecified As Boolean
            Get
                Return _unitPriceSpecified
            End Get
            Set(value As Boolean)
                _unitPriceSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Returning False drops unitPrice entirely, rather than sending 0.
        ''' </summary>
        Public Function ShouldSerializeunitPrice() As Boolean
            Return Me.unitPriceSpecified
        End Function

        ''' <summary>
        ''' A Decimal defaults to 0. Only the flag tells an intended zero discount apart from an
        ''' untouched one.
        ''' </summary>
        Public Property discountAmount As Decimal
            Get
                Return _discountAmount
            End Get
            Set(value As Decimal)
                _discountAmount = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property discountAmountSpecified As Boolean
            Get
                Return _discountAmountSpecified
            End Get
            Set(value As Boolean)
                _discountAmountSpecified = value
            End Set
        End Property

        Public Function ShouldSerializediscountAmount() As Boolean
            Return Me.discountAmountSpecified
        End Function

        ''' <summary>
        ''' The percent and the amount have independent flags, and nothing here stops both being
        ''' sent together. Example: discountPercent = 10 with its flag True and discountAmount left
        ''' unflagged gives JSON with discountPercent 10 and no discountAmount key.
        ''' </summary>
        Public Property discountPercent As Decimal
            Get
                Return _discountPercent
            End Get
            Set(value As Decimal)
                _discountPercent = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property discountPercentSpecified As Boolean
            Get
                Return _discountPercentSpecified
            End Get
            Set(value As Boolean)
                _discountPercentSpecified = value
            End Set
        End Property

        Public Function ShouldSerializediscountPercent() As Boolean
            Return Me.discountPercentSpecified
        End Function

        ''' <summary>
        ''' JsonIgnore with no flag means this amount is never written and never filled from
        ''' incoming JSON; it holds only what application code assigns.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore>
        Public Property amountExcludingTax As Decimal
            Get
                Return _amountExcludingTax
            End Get
            Set(value As Decimal)
                _amountExcludingTax = value
            End Set
        End Property

        ''' <summary>
        ''' The tax code is sent when flagged, while the tax percent and tax totals below are
        ''' ignored by the serializer.
        ''' </summary>
        Public Property taxCode As String
            Get
                Return _taxCode
            End Get
            Set(value As String)
                _taxCode = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property taxCodeSpecified As Boolean
            Get
                Return _taxCodeSpecified
            End Get
            Set(value As Boolean)
                _taxCodeSpecified = value
            End Set
        End Property

        Public Function ShouldSerializetaxCode() As Boolean
            Return Me.taxCodeSpecified
        End Function

        ''' <summary>
        ''' Ignored by Json.NET in both directions, like amountExcludingTax.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore>
        Public Property taxPercent As Decimal
            Get
                Return _taxPercent
            End Get
            Set(value As Decimal)
                _taxPercent = value
            End Set
        End Property

        ''' <summary>
        ''' Ignored by Json.NET, so a value parsed from a response never reaches this property.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore>
        Public Property totalTaxAmount As Decimal
            Get
                Return _totalTaxAmount
            End Get
            Set(value As Decimal)
                _totalTaxAmount = value
            End Set
        End Property

        ''' <summary>
        ''' Ignored by Json.NET in both directions.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore>
        Public Property invoiceDiscountAllocation As Decimal
            Get
                Return _invoiceDiscountAllocation
            End Get
            Set(value As Decimal)
                _invoiceDiscountAllocation = value
            End Set
        End Property

        ''' <summary>
        ''' Unlike amountExcludingTax, this amount can be sent, guarded by its flag.
        ''' </summary>
        Public Property amountIncludingTax As Decimal
            Get
                Return _amountIncludingTax
            End Get
            Set(value As Decimal)
                _amountIncludingTax = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property amountIncludingTaxSpecified As Boolean
            Get
                Return _amountIncludingTaxSpecified
            End Get
            Set(value As Boolean)
                _amountIncludingTaxSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Returning False omits amountIncludingTax even when it holds a non-zero value.
        ''' </summary>
        Public Function ShouldSerializeamountIncludingTax() As Boolean
            Return Me.amountIncludingTaxSpecified
        End Function

        ''' <summary>
        ''' The net amount is flag-guarded and sent independently of the two tax-inclusive and
        ''' tax-exclusive amounts.
        ''' </summary>
        Public Property netAmount As Decimal
            Get
                Return _netAmount
            End Get
            Set(value As Decimal)
                _netAmount = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property netAmountSpecified As Boolean
            Get
                Return _netAmountSpecified
            End Get
            Set(value As Boolean)
                _netAmountSpecified = value
            End Set
        End Property

        Public Function ShouldSerializenetAmount() As Boolean
            Return Me.netAmountSpecified
        End Function

        ''' <summary>
        ''' The line's shipment date is text like the invoice dates, so the caller supplies the
        ''' exact format.
        ''' </summary>
        Public Property shipmentDate As String
            Get
                Return _shipmentDate
            End Get
            Set(value As String)
                _shipmentDate = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property shipmentDateSpecified As Boolean
            Get
                Return _shipmentDateSpecified
            End Get
            Set(value As Boolean)
                _shipmentDateSpecified = value
            End Set
        End Property

        Public Function ShouldSerializeshipmentDate() As Boolean
            Return Me.shipmentDateSpecified
        End Function

        ''' <summary>
        ''' The shipped quantity is ignored by the serializer, while shipQuantity below can be sent.
        ''' Only the latter is ever written.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore>
        Public Property shippedQuantity As Decimal
            Get
                Return _shippedQuantity
            End Get
            Set(value As Decimal)
                _shippedQuantity = value
            End Set
        End Property

        ''' <summary>
        ''' The quantity to ship; it is sent only when shipQuantitySpecified is True.
        ''' </summary>
        Public Property shipQuantity As Decimal
            Get
                Return _shipQuantity
            End Get
            Set(value As Decimal)
                _shipQuantity = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property shipQuantitySpecified As Boolean
            Get
                Return _shipQuantitySpecified
            End Get
            Set(value As Boolean)
                _shipQuantitySpecified = value
            End Set
        End Property

        Public Function ShouldSerializeshipQuantity() As Boolean
            Return Me.shipQuantitySpecified
        End Function

        ''' <summary>
        ''' The location code is flag-guarded like the other line fields.
        ''' </summary>
        Public Property locationCode As String
            Get
                Return _locationCode
            End Get
            Set(value As String)
                _locationCode = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property locationCodeSpecified As Boolean
            Get
                Return _locationCodeSpecified
            End Get
            Set(value As Boolean)
                _locationCodeSpecified = value
            End Set
        End Property

        Public Function ShouldSerializelocationCode() As Boolean
            Return Me.locationCodeSpecified
        End Function

        ''' <summary>
        ''' The ha…VEL line fields follow the same pairing, and each one is cleared by Initialize.
        ''' </summary>
        Public Property haShipToCodeVEL As String
            Get
                Return _haShipToCodeVEL
            End Get
            Set(value As String)
                _haShipToCodeVEL = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property haShipToCodeVELSpecified As Boolean
            Get
                Return _haShipToCodeVELSpecified
            End Get
            Set(value As Boolean)
                _haShipToCodeVELSpecified = value
            End Set
        End Property

        Public Function ShouldSerializehaShipToCodeVEL() As Boolean
            Return Me.haShipToCodeVELSpecified
        End Function

        ''' <summary>
        ''' Same pattern as haShipToCodeVEL.
        ''' </summary>
        Public Property haShipToSubCodeVEL As String
            Get
                Return _haShipToSubCodeVEL
            End Get
            Set(value As String)
                _haShipToSubCodeVEL = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property haShipToSubCodeVELSpecified As Boolean
            Get
                Return _haShipToSubCodeVELSpecified
            End Get
            Set(value As Boolean)
                _haShipToSubCodeVELSpecified = value
            End Set
        End Property

        Public Function ShouldSerializehaShipToSubCodeVEL() As Boolean
            Return Me.haShipToSubCodeVELSpecified
        End Function

        ''' <summary>
        ''' Same pattern as haShipToCodeVEL.
        ''' </summary>
        Public Property haShipmentMethodCodeVEL As String
            Get
                Return _haShipmentMethodCodeVEL
            End Get
            Set(value As String)
                _haShipmentMethodCodeVEL = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property haShipmentMethodCodeVELSpecified As Boolean
            Get
                Return _haShipmentMethodCodeVELSpecified
            End Get
            Set(value As Boolean)
                _haShipmentMethodCodeVELSpecified = value
            End Set
        End Property

        Public Function ShouldSerializehaShipmentMethodCodeVEL() As Boolean
            Return Me.haShipmentMethodCodeVELSpecified
        End Function

        ''' <summary>
        ''' An Integer that defaults to 0. A line number of 0 is sent only if haLineNoVELSpecified
        ''' is True.
        ''' </summary>
        Public Property haLineNoVEL As Integer
            Get
                Return _haLineNoVEL
            End Get
            Set(value As Integer)
                _haLineNoVEL = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property haLineNoVELSpecified As Boolean
            Get
                Return _haLineNoVELSpecified
            End Get
            Set(value As Boolean)
                _haLineNoVELSpecified = value
            End Set
        End Property

        Public Function ShouldSerializehaLineNoVEL() As Boolean
            Return Me.haLineNoVELSpecified
        End Function

        ''' <summary>
        ''' Initialize clears the flags listed here, so a reused line object stops sending values
        ''' left over from earlier use. The values themselves are not cleared. Call it before
        ''' assigning the new values, because calling it afterwards would clear flags just set.
        ''' Example: after Initialize, setting quantity with its flag and unitPrice with its flag
        ''' sends only those two among the flag-guarded properties.
        ''' </summary>
        Public Sub Initialize()
            Me.idSpecified = False
            Me.documentIdSpecified = False
            Me.sequenceSpecified = False
            Me.lineTypeSpecified = False
            Me.lineObjectNumberSpecified = False
            Me.descriptionSpecified = False
            Me.unitOfMeasureCodeSpecified = False
            Me.quantitySpecified = False
            Me.unitPriceSpecified = False
            Me.discountAmountSpecified = False
            Me.discountPercentSpecified = False
            Me.taxCodeSpecified = False
            Me.shipmentDateSpecified = False
            Me.shipQuantitySpecified = False
            Me.haLineNoVELSpecified = False
            Me.haShipmentMethodCodeVELSpecified = False
            Me.haShipToSubCodeVELSpecified = False
            Me.haShipToCodeVELSpecified = False
            Me.locationCodeSpecified = False
            Me.netAmountSpecified = False
            ' amountIncludingTaxSpecified is the last flag reset. Any new flag-guarded property
            ' needs its own line here, or its old flag stays True after Initialize.
            Me.amountIncludingTaxSpecified = False
        End Sub

    End Class

End Module
End Namespace
