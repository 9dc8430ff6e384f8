' Defines JSON wire shapes for sales order headers and lines. Almost every value has a Boolean
' companion flag and a ShouldSerialize method that returns that flag, so Newtonsoft.Json writes a
' member only after a caller has marked it as set. The flags default to False, so a new instance
' serializes without those members until they are flagged. A flagged zero, such as a quantity of
' 0, is still written. A few line amounts carry JsonIgnore and no flag, so they never appear in
' JSON in either direction.
Imports Newtonsoft.Json

Namespace App.Strings
    Partial Module ApiRecords
        Partial Class SalesOrderHeader
            ''' <summary>
            ''' Returned by ShouldSerializehaSyncStampVEl; while it keeps its default of False, that
            ''' member is omitted from the serialized header.
            ''' </summary>
            Private _haSyncStampVElSpecified As Boolean
            ''' <summary>
            ''' Every value field in this class pairs with a Specified flag, and assigning the value
            ''' leaves the flag unchanged, so a caller must set both for the member to reach the
            ''' output.
            ''' </summary>
            Private _haCustomerOrderNoVEL As String
            Private _haCustomerOrderNoVELSpecified As Boolean
            Private _omsNo As String
            Private _omsNoSpecified As Boolean
            ''' <summary>
            ''' The shipment date is held as a String, so no parsing or format check happens here
            ''' and the serializer writes the text exactly as assigned.
            ''' </summary>
            Private _shipmentDate As String
            Private _shipmentDateSpecified As Boolean
            Private _shippingAgentCode As String
            Private _shippingAgentCodeSpecified As Boolean

            ''' <summary>
            ''' JsonIgnore keeps the flag out of the payload, so the JSON carries only the value it
            ''' controls and never a separate Boolean key.
            ''' </summary>
            <JsonIgnore>
            Public Property haSyncStampVElSpecified() As Boolean
                Get
                    Return _haSyncStampVElSpecified
                End Get
                Set
                    _haSyncStampVElSpecified = Value
                End Set
            End Property

            ''' <summary>
            ''' Json.NET finds this method by its name, ShouldSerialize plus the property name, and
            ''' calls it during serialization; renaming either side breaks the pairing and the
            ''' member is then always written.
            ''' </summary>
            Public Function ShouldSerializehaSyncStampVEl() As Boolean
                Return haSyncStampVElSpecified
            End Function

            ''' <summary>
            ''' No JsonProperty attribute is applied, so under the default contract resolver the
            ''' property name, with its exact casing, is the JSON key.
            ''' </summary>
            Public Property haCustomerOrderNoVEL() As String
                Get
                    Return _haCustomerOrderNoVEL
                End Get
                Set
                    _haCustomerOrderNoVEL = Value
                End Set
            End Property

            <JsonIgnore>
            Public Property haCustomerOrderNoVELSpecified() As Boolean
                Get
                    Return _haCustomerOrderNoVELSpecified
                End Get
                Set
                    _haCustomerOrderNoVELSpecified = Value
                End Set
            End Property

            ''' <summary>
            ''' The flag is read only when serialization runs, so the order in which the value and
            ''' the flag are assigned before that does not matter.
            ''' </summary>
            Public Function ShouldSerializehaCustomerOrderNoVEL() As Boolean
                Return haCustomerOrderNoVELSpecified
            End Function

            Public Property omsNo() As String
                Get
                    Return _omsNo
                End Get
                Set
                    _omsNo = Value
                End Set
            End Property

            <JsonIgnore>
            Public Property omsNoSpecified() As Boolean
                Get
                    Return _omsNoSpecified
                End Get
                Set
                    _omsNoSpecified = Value
                End Set
            End Property

            ''' <summary>
            ''' If omsNoSpecified is True while omsNo is Nothing, the member is still emitted, and
            ''' the serializer's null-value setting decides how the empty value appears.
            ''' </summary>
            Public Function ShouldSerializeomsNo() As Boolean
                Return omsNoSpecified
            End Function

            Public Property shipmentDate() As String
                Get
                    Return _shipmentDate
                End Get
                Set
                    _shipmentDate = Value
                End Set
            End Property

            <JsonIgnore>
            Public Property shipmentDateSpecified() As Boolean
                Get
                    Return _shipmentDateSpecified
                End Get
                Set
                    _shipmentDateSpecified = Value
                End Set
            End Property

            Public Function ShouldSerializeshipmentDate() As Boolean
                Return shipmentDateSpecified
            End Function

            ''' <summary>
            ''' The agent code is passed through as assigned; nothing in this class checks it
            ''' against any list of codes.
            ''' </summary>
            Public Property shippingAgentCode() As String
                Get
                    Return _shippingAgentCode
                End Get
                Set
                    _shippingAgentCode = Value
                End Set
            End Property

            <JsonIgnore>
            Public Property shippingAgentCodeSpecified() As Boolean
                Get
                    Return _shippingAgentCodeSpecified
                End Get
                Set
                    _shippingAgentCodeSpecified = Value
                End Set
            End Property

            ''' <summary>
            ''' With all flags at False, the members declared in this part of the header add nothing
            ''' to the JSON output.
            ''' </summary>
            Public Function ShouldSerializeshippingAgentCode() As Boolean
                Return shippingAgentCodeSpecified
            End Function
        End Class

        Partial Class SalesOrderLine2
            ''' <summary>
            ''' Most line fields come in value-and-flag pairs. amountExcludingTax, taxPercent,
            ''' totalTaxAmount, netTaxAmount and netAmountIncludingTax have no flag because they are
            ''' excluded from JSON altogether.
            ''' </summary>
            Private _id As Guid
            Private _idSpecified As Boolean
            Private _documentId As Guid
            Private _documentIdSpecified As Boolean
            Private _sequence As Integer
            Private _sequenceSpecified As Boolean
            Private _lineType As String
            Private _lineTypeSpecified As Boolean
            Private _lineObjectNumber As String
            Private _lineObjectNumberSpecified As Boolean
            Private _description As String
            Private _descriptionSpecified As Boolean
            Private _unitOfMeasureCode As String
            Private _unitOfMeasureCodeSpecified As Boolean
            ''' <summary>
            ''' Decimal fields start at 0, and the flags are what separate an unset amount from an
            ''' intended zero in the output.
            ''' </summary>
            Private _unitPrice As Decimal
            Private _unitPriceSpecified As Boolean
            Private _quantity As Decimal
            Private _quantitySpecified As Boolean
            Private _discountAmount As Decimal
            Private _discountAmountSpecified As Boolean
            Private _discountPercent As Decimal
            Private _discountPercentSpecified As Boolean
            ''' <summary>
            ''' A False here is both the default and a meaningful value, so only the companion flag
            ''' shows whether the caller chose it.
            ''' </summary>
            Private _discountAppliedBeforeTax As Boolean
            Private _discountAppliedBeforeTaxSpecified As Boolean
            ''' <summary>
            ''' This field has no Specified flag and is never serialized or deserialized, so it
            ''' holds only what code assigns directly.
            ''' </summary>
            Private _amountExcludingTax As Decimal
            Private _taxCode As String
            Private _taxCodeSpecified As Boolean
            Private _taxPercent As Decimal
            Private _totalTaxAmount As Decimal
            Private _amountIncludingTax As Decimal
            Private _amountIncludingTaxSpecified As Boolean
            Private _netAmount As Decimal
            Private _netAmountSpecified As Boolean
            Private _netTaxAmount As Decimal
            Private _netAmountIncludingTax As Decimal
            Private _locationCode As String
            Private _locationCodeSpecified As Boolean
            Private _haShipToCodeVEL As String
            Private _haShipToCodeVELSpecified As Boolean
            Private _haShipToSubCodeVEL As String
            Private _haShipToSubCodeVELSpecified As Boolean
            Private _haShipmentMethodCodeVEL As String
            Private _haShipmentMethodCodeVELSpecified As Boolean
            Private _haLineNoVEL As Integer
            Private _haLineNoVELSpecified As Boolean

            ''' <summary>
            ''' The id is written only when idSpecified is True. A line built without setting that
            ''' flag therefore leaves the identifier out of the payload entirely.
            ''' </summary>
            Public Property id() As Guid
                Get
                    Return _id
                End Get
                Set
                    _id = Value
                End Set
            End Property

            <JsonIgnore>
            Public Property idSpecified() As Boolean
                Get
                    Return _idSpecified
                End Get
                Set
                    _idSpecified = Value
                End Set
            End Property

            ''' <summary>
            ''' This has the same shape as every other ShouldSerialize method in this class: it
            ''' returns the stored flag and does not look at the value.
            ''' </summary>
            Public Function ShouldSerializeid() As Boolean
                Return idSpecified
            End Function

            ''' <summary>
            ''' The parent document identifier is a separate value from id and has its own flag, so
            ''' each can be sent or left out independently.
            ''' </summary>
            Public Property documentId() As Guid
                Get
                    Return _documentId
                End Get
                Set
                    _documentId = Value
                End Set
            End Property

            <JsonIgnore>
            Public Property documentIdSpecified() As Boolean
                Get
                    Return _documentIdSpecified
                End Get
                Set
                    _documentIdSpecified = Value
                End Set
            End Property

            Public Function ShouldSerializedocumentId() As Boolean
                Return documentIdSpecified
            End Function

            ''' <summary>
            ''' Integer default 0. With sequenceSpecified False the key is absent, and with it True
            ''' the JSON carries "sequence": 0.
            ''' </summary>
            Public Property sequence() As Integer
                Get
                    Return _sequence
                End Get
                Set
                    _sequence = Value
                End Set
            End Property

            <JsonIgnore>
            Public Property sequenceSpecified() As Boolean
                Get
                    Return _sequenceSpecified
                End Get
                Set
                    _sequenceSpecified = Value
                End Set
            End Property

            Public Function ShouldSerializesequence() As Boolean
                Return sequenceSpecified
            End Function

            ''' <summary>
            ''' Line type is free text here; no enumeration or validation restricts which strings
            ''' may be sent.
            ''' </summary>
            Public Property lineType() As String
                Get
                    Return _lineType
                End Get
                Set
                    _lineType = Value
                End Set
            End Property

            <JsonIgnore>
            Public Property lineTypeSpecified() As Boolean
                Get
                    Return _lineTypeSpecified
                End Get
                Set
                    _lineTypeSpecified = Value
                End Set
            End Property

            Public Function ShouldSerializelineType() As Boolean
                Return lineTypeSpecified
            End Function

            Public Property lineObjectNumber() As String
                Get
                    Return _lineObjectNumber
                End Get
                Set
                    _lineObjectNumber = Value
                End Set
            End Property

            <JsonIgnore>
            Public Property lineObjectNumberSpecified() As Boolean
                Get
                    Return _lineObjectNumberSpecified
                End Get
                Set
                    _lineObjectNumberSpecified = Value
                End Set
            End Property

            Public Function ShouldSerializelineObjectNumber() As Boolean
                Return lineObjectNumberSpecified
            End Function

            ''' <summary>
            ''' An empty description flagged as specified is still written as an empty string, which
            ''' differs from leaving the key out.
            ''' </summary>
            Public Property description() As String
                Get
                    Return _description
                End Get
                Set
                    _description = Value
                End Set
            End Property

            <JsonIgnore>
            Public Property descriptionSpecified() As Boolean
                Get
                    Return _descriptionSpecified
                End Get
                Set
                    _descriptionSpecified = Value
                End Set
            End Property

            Public Function ShouldSerializedescription() As Boolean
                Return descriptionSpecified
            End Function

            Public Property unitOfMeasureCode() As String
                Get
                    Return _unitOfMeasureCode
                End Get
                Set
                    _unitOfMeasureCode = Value
                End Set
            End Property

            <JsonIgnore>
            Public Property unitOfMeasureCodeSpecified() As Boolean
                Get
                    Return _unitOfMeasureCodeSpecified
                End Get
                Set
                    _unitOfMeasureCodeSpecified = Value
                End Set
            End Property

            Public Function ShouldSerializeunitOfMeasureCode() As Boolean
                Return unitOfMeasureCodeSpecified
            End Function

            ''' <summary>
            ''' Setting unitPrice to 12.50 without setting unitPriceSpecified produces no unitPrice
            ''' key at all; the value stays in memory but is not sent.
            ''' </summary>
            Public Property unitPrice() As Decimal
                Get
                    Return _unitPrice
                End Get
                Set
                    _unitPrice = Value
                End Set
            End Property

            <JsonIgnore>
            Public Property unitPriceSpecified() As Boolean
                Get
                    Return _unitPriceSpecified
                End Get
                Set
                    _unitPriceSpecified = Value
                End Set
            End Property

            Public Function ShouldSerializeunitPrice() As Boolean
                Return unitPriceSpecified
            End Function

            ''' <summary>
            ''' Trace: quantity = 0 with quantitySpecified = False omits the key; quantity = 0 with
            ''' quantitySpecified = True writes "quantity": 0; quantity = 3 with the flag False is
            ''' still omitted.
            ''' </summary>
            Public Property quantity() As Decimal
                Get
                    Return _quantity
                End Get
                Set
                    _quantity = Value
                End Set
            End Property

            <JsonIgnore>
            Public Property quantitySpecified() As Boolean
                Get
                    Return _quantitySpecified
                End Get
                Set
                    _quantitySpecified = Value
                End Set
            End Property

            Public Function ShouldSerializequantity() As Boolean
                Return quantitySpecified
            End Function

            ''' <summary>
            ''' Discount amount and discount percent are stored independently, and nothing here
            ''' derives one from the other, so a caller may flag either, both or neither.
            ''' </summary>
            Public Property discountAmount() As Decimal
                Get
                    Return _discountAmount
                End Get
                Set
                    _discountAmount = Value
                End Set
            End Property

            <JsonIgnore>
            Public Property discountAmountSpecified() As Boolean
                Get
                    Return _discountAmountSpecified
                End Get
                Set
                    _discountAmountSpecified = Value
                End Set
            End Property

            Public Function ShouldSerializediscountAmount() As Boolean
                Return discountAmountSpecified
            End Function

            Public Property discountPercent() As Decimal
                Get
                    Return _discountPercent
                End Get
                Set
                    _discountPercent = Value
                End Set
            End Property

            <JsonIgnore>
            Public Property discountPercentSpecified() As Boolean
                Get
                    Return _discountPercentSpecified
                End Get
                Set
                    _discountPercentSpecified = Value
                End Set
            End Property

            Public Function ShouldSerializediscountPercent() As Boolean
                Return discountPercentSpecified
            End Function

            ''' <summary>
            ''' Each Boolean option also needs its own flag, because Json.NET skips it whenever
            ''' discountAppliedBeforeTaxSpecified is False, whatever the option's value.
            ''' </summary>
            Public Property discountAppliedBeforeTax() As Boolean
                Get
                    Return _discountAppliedBeforeTax
                End Get
                Set
                    _discountAppliedBeforeTax = Value
                End Set
            End Property

            <JsonIgnore>
            Public Property discountAppliedBeforeTaxSpecified() As Boolean
                Get
                    Return _discountAppliedBeforeTaxSpecified
                End Get
                Set
                    _discountAppliedBeforeTaxSpecified = Value
                End Set
            End Property

            Public Function ShouldSerializediscountAppliedBeforeTax() As Boolean
                Return discountAppliedBeforeTaxSpecified
            End Function

            ''' <summary>
            ''' JsonIgnore removes this property from both serialization and deserialization, so an
            ''' incoming JSON value under this key is not stored here.
            ''' </summary>
            <JsonIgnore>
            Public Property amountExcludingTax() As Decimal
                Get
                    Return _amountExcludingTax
                End Get
                Set
                    _amountExcludingTax = Value
                End Set
            End Property

            ''' <summary>
            ''' Tax code is the only tax field that can be sent; the tax percent and tax amounts
            ''' that follow are excluded from JSON.
            ''' </summary>
            Public Property taxCode() As String
                Get
                    Return _taxCode
                End Get
                Set
                    _taxCode = Value
                End Set
            End Property

            <JsonIgnore>
            Public Property taxCodeSpecified() As Boolean
                Get
                    Return _taxCodeSpecified
                End Get
                Set
                    _taxCodeSpecified = Value
                End Set
            End Property

            Public Function ShouldSerializetaxCode() As Boolean
                Return taxCodeSpecified
            End Function

            ''' <summary>
            ''' Ignored in both directions like amountExcludingTax, so any value here comes only
            ''' from code that assigns it.
            ''' </summary>
            <JsonIgnore>
            Public Property taxPercent() As Decimal
                Get
                    Return _taxPercent
                End Get
                Set
                    _taxPercent = Value
                End Set
            End Property

            ''' <summary>
            ''' No code in this class adds this amount to amountExcludingTax or checks it against
            ''' amountIncludingTax; each amount holds exactly what was assigned.
            ''' </summary>
            <JsonIgnore>
            Public Property totalTaxAmount() As Decimal
                Get
                    Return _totalTaxAmount
                End Get
                Set
                    _totalTaxAmount = Value
                End Set
            End Property

            ''' <summary>
            ''' Unlike amountExcludingTax, this amount is part of the payload when its flag is set,
            ''' so a sent line can carry the tax-inclusive total without the exclusive one.
            ''' </summary>
            Public Property amountIncludingTax() As Decimal
                Get
                    Return _amountIncludingTax
                End Get
                Set
                    _amountIncludingTax = Value
                End Set
            End Property

            <JsonIgnore>
            Public Property amountIncludingTaxSpecified() As Boolean
                Get
                    Return _amountIncludingTaxSpecified
                End Get
                Set
                    _amountIncludingTaxSpecified = Value
                End Set
            End Property

            Public Function ShouldSerializeamountIncludingTax() As Boolean
                Return amountIncludingTaxSpecified
            End Function

            ''' <summary>
            ''' netAmount is serialized under its flag, while its companions netTaxAmount and
            ''' netAmountIncludingTax are always left out.
            ''' </summary>
            Public Property netAmount() As Decimal
                Get
                    Return _netAmount
                End Get
                Set
                    _netAmount = Value
                End Set
            End Property

            <JsonIgnore>
            Public Property netAmountSpecified() As Boolean
                Get
                    Return _netAmountSpecified
                End Get
                Set
                    _netAmountSpecified = Value
                End Set
            End Property

            Public Function ShouldSerializenetAmount() As Boolean
                Return netAmountSpecified
            End Function

            ''' <summary>
            ''' Excluded from JSON and never filled from it; reading this after deserialization
            ''' returns whatever earlier code stored, or 0.
            ''' </summary>
            <JsonIgnore>
            Public Property netTaxAmount() As Decimal
                Get
                    Return _netTaxAmount
                End Get
                Set
                    _netTaxAmount = Value
                End Set
            End Property

            ''' <summary>
            ''' Also ignored, so of the three net figures only netAmount can reach the JSON output.
            ''' </summary>
            <JsonIgnore>
            Public Property netAmountIncludingTax() As Decimal
                Get
                    Return _netAmountIncludingTax
                End Get
                Set
                    _netAmountIncludingTax = Value
                End Set
            End Property

            ''' <summary>
            ''' Location code is written only when locationCodeSpecified is True; a value assigned
            ''' without the flag is dropped.
            ''' </summary>
            Public Property locationCode() As String
                Get
                    Return _locationCode
                End Get
                Set
                    _locationCode = Value
                End Set
            End Property

            <JsonIgnore>
            Public Property locationCodeSpecified() As Boolean
                Get
                    Return _locationCodeSpecified
                End Get
                Set
                    _locationCodeSpecified = Value
                End Set
            End Property

            Public Function ShouldSerializelocationCode() As Boolean
                Return locationCodeSpecified
            End Function

            ''' <summary>
            ''' The ha...VEL members follow the same value, flag and ShouldSerialize pattern, and
            ''' their names, taken as they stand, are the JSON keys.
            ''' </summary>
            Public Property haShipToCodeVEL() As String
                Get
                    Return _haShipToCodeVEL
                End Get
                Set
                    _haShipToCodeVEL = Value
                End Set
            End Property

            <JsonIgnore>
            Public Property haShipToCodeVELSpecified() As Boolean
                Get
                    Return _haShipToCodeVELSpecified
                End Get
                Set
                    _haShipToCodeVELSpecified = Value
                End Set
            End Property

            Public Function ShouldSerializehaShipToCodeVEL() As Boolean
                Return haShipToCodeVELSpecified
            End Function

            Public Property haShipToSubCodeVEL() As String
                Get
                    Return _haShipToSubCodeVEL
                End Get
                Set
                    _haShipToSubCodeVEL = Value
                End Set
            End Property

            <JsonIgnore>
            Public Property haShipToSubCodeVELSpecified() As Boolean
                Get
                    Return _haShipToSubCodeVELSpecified
                End Get
                Set
                    _haShipToSubCodeVELSpecified = Value
                End Set
            End Property

            Public Function ShouldSerializehaShipToSubCodeVEL() As Boolean
                Return haShipToSubCodeVELSpecified
            End Function

            ''' <summary>
            ''' Each shipping-related code has its own flag, so sending the ship-to code does not
            ''' cause the sub-code or method code to be sent.
            ''' </summary>
            Public Property haShipmentMethodCodeVEL() As String
                Get
                    Return _haShipmentMethodCodeVEL
                End Get
                Set
                    _haShipmentMethodCodeVEL = Value
                End Set
            End Property

            <JsonIgnore>
            Public Property haShipmentMethodCodeVELSpecified() As Boolean
                Get
                    Return _haShipmentMethodCodeVELSpecified
                End Get
                Set
                    _haShipmentMethodCodeVELSpecified = Value
                End Set
            End Property

            Public Function ShouldSerializehaShipmentMethodCodeVEL() As Boolean
                Return haShipmentMethodCodeVELSpecified
            End Function

            ''' <summary>
            ''' Integer default 0. An unflagged line number is omitted, which the receiver sees
            ''' differently from an explicit 0.
            ''' </summary>
            Public Property haLineNoVEL() As Integer
                Get
                    Return _haLineNoVEL
                End Get
                Set
                    _haLineNoVEL = Value
                End Set
            End Property

            <JsonIgnore>
            Public Property haLineNoVELSpecified() As Boolean
                Get
                    Return _haLineNoVELSpecified
                End Get
                Set
                    _haLineNoVELSpecified = Value
                End Set
            End Property

            ''' <summary>
            ''' This is the last flag check of the line. With no flags set, a new line serializes to
            ''' an empty JSON object.
            ''' </summary>
            Public Function ShouldSerializehaLineNoVEL() As Boolean
                Return haLineNoVELSpecified
            End Function
        End Class

    End Module
End Namespace
