' Decides which fields of SalesCreditMemo and SalesLine objects Json.NET writes, and defines the
' shapes of the SalesLine and ItemGroup records. Most SalesLine properties come in a set of three:
' a backing field, a Boolean ...Specified flag marked JsonIgnore, and a ShouldSerialize method
' that Json.NET finds by naming convention. That method calls a Route function in a nested
' conditions class, which calls an Is function that casts the object and reads the flag. The
' SalesCreditMemo conditions class follows the same Route-to-Is path for the credit memo's own
' flags. Flags start False, so a gated property stays out of the JSON until code sets its flag to
' True, while ItemGroup has no flags and writes every property.
Imports Newtonsoft.Json

Namespace App.Strings
Partial Module ApiRecords
    Partial Public Class SalesCreditMemo

        Partial Friend Class SalesCreditMemoSerializationConditions
            ''' <summary>
            ''' Casts the object it is given to SalesCreditMemo and reads one flag. DirectCast
            ''' throws InvalidCastException if c is any other type, and reading the flag throws
            ''' NullReferenceException if c is Nothing. Each Is function in this class follows this
            ''' cast-and-read pattern for a single flag.
            ''' </summary>
            Friend Shared Function IsStatusSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesCreditMemo).statusSpecified
            End Function

            Friend Shared Function IsLastModifiedDateTimeSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesCreditMemo).lastModifiedDateTimeSpecified
            End Function

            Friend Shared Function IsPhoneNumberSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesCreditMemo).phoneNumberSpecified
            End Function

            Friend Shared Function IsEmailSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesCreditMemo).emailSpecified
            End Function

            ''' <summary>
            ''' The flag read here is salesCreditMemoLinesvelSpecified, whose spelling differs from
            ''' this method's name. Search by the flag name, not the method name, when tracing which
            ''' property it controls.
            ''' </summary>
            Friend Shared Function IsSalesCreditMemoLinesSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesCreditMemo).salesCreditMemoLinesvelSpecified
            End Function

            Friend Shared Function IsPaymentTermSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesCreditMemo).paymentTermSpecified
            End Function

            Friend Shared Function IsShipmentMethodSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesCreditMemo).shipmentMethodSpecified
            End Function

            ''' <summary>
            ''' Reads hadataVELSpecified. Visual Basic ignores case in identifiers, so the casing
            ''' here doesn't have to match the flag's declaration.
            ''' </summary>
            Friend Shared Function IsHaDataSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesCreditMemo).hadataVELSpecified
            End Function

            Friend Shared Function IsHaFromQuoteNoSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesCreditMemo).haFromQuoteNoVELSpecified
            End Function

            Friend Shared Function IsHaPendingPodSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesCreditMemo).haPendingPODVELSpecified
            End Function

            Friend Shared Function IsHaJobNoSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesCreditMemo).haJobNoVELSpecified
            End Function

            ''' <summary>
            ''' The mixed casing in haSyncStampVElSpecified doesn't affect binding, because Visual
            ''' Basic ignores case in identifiers.
            ''' </summary>
            Friend Shared Function IsHaSyncStampSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesCreditMemo).haSyncStampVElSpecified
            End Function

            Friend Shared Function IsHaCustomerOrderNoSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesCreditMemo).haCustomerOrderNoVELSpecified
            End Function

            Friend Shared Function IsOmsNoSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesCreditMemo).omsNoSpecified
            End Function

            Friend Shared Function IsShipmentDateSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesCreditMemo).shipmentDateSpecified
            End Function

            Friend Shared Function IsShippingAgentCodeSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesCreditMemo).shippingAgentCodeSpecified
            End Function

            ''' <summary>
            ''' Forwards to IsIdSpecified. Callers use the Route name, so changing which check backs
            ''' it means editing only this one function.
            ''' </summary>
            Friend Shared Function RouteLineIdSpecified(c As Object) As Boolean
                Return IsIdSpecified(c)
            End Function

            ''' <summary>
            ''' The numbered Route functions each forward to exactly one Is check. In order, 01 to
            ''' 12 cover number, external document number, credit memo date, posting date, customer
            ''' number, customer name, currency code, payment terms id, shipment method id,
            ''' salesperson, discount amount and discount applied before tax. Keep this order when
            ''' adding or moving entries, since the names carry no field information.
            ''' </summary>
            Friend Shared Function RouteSpecifiedCheck01(c As Object) As Boolean
                Return IsNumberSpecified(c)
            End Function

            Friend Shared Function RouteSpecifiedCheck02(c As Object) As Boolean
                Return IsExternalDocumentNumberSpecified(c)
            End Function

            Friend Shared Function RouteSpecifiedCheck03(c As Object) As Boolean
                Return IsCreditMemoDateSpecified(c)
            End Function

            Friend Shared Function RouteSpecifiedCheck04(c As Object) As Boolean
                Return IsPostingDateSpecified(c)
            End Function

            Friend Shared Function RouteSpecifiedCheck05(c As Object) As Boolean
                Return IsCustomerNumberSpecified(c)
            End Function

            Friend Shared Function RouteSpecifiedCheck06(c As Object) As Boolean
                Return IsCustomerNameSpecified(c)
            End Function

            Friend Shared Function RouteSpecifiedCheck07(c As Object) As Boolean
                Return IsCurrencyCodeSpecified(c)
            End Function

            Friend Shared Function RouteSpecifiedCheck08(c As Object) As Boolean
                Return IsPaymentTermsIdSpecified(c)
            End Function

            Friend Shared Function RouteSpecifiedCheck09(c As Object) As Boolean
                Return IsShipmentMethodIdSpecified(c)
            End Function

            Friend Shared Function RouteSpecifiedCheck10(c As Object) As Boolean
                Return IsSalespersonSpecified(c)
            End Function

            Friend Shared Function RouteSpecifiedCheck11(c As Object) As Boolean
                Return IsDiscountAmountSpecified(c)
            End Function

            Friend Shared Function RouteSpecifiedCheck12(c As Object) As Boolean
                Return IsDiscountAppliedBeforeTaxSpecified(c)
            End Function

            ''' <summary>
            ''' From here to the end of the class, each named Route function pairs one-to-one with
            ''' the Is function of the same stem above. Each returns that check's result unchanged.
            ''' </summary>
            Friend Shared Function RouteStatusSpecified(c As Object) As Boolean
                Return IsStatusSpecified(c)
            End Function

            Friend Shared Function RouteLastModifiedDateTimeSpecified(c As Object) As Boolean
                Return IsLastModifiedDateTimeSpecified(c)
            End Function

            Friend Shared Function RoutePhoneNumberSpecified(c As Object) As Boolean
                Return IsPhoneNumberSpecified(c)
            End Function

            Friend Shared Function RouteEmailSpecified(c As Object) As Boolean
                Return IsEmailSpecified(c)
            End Function

            Friend Shared Function RouteSalesCreditMemoLinesSpecified(c As Object) As Boolean
                Return IsSalesCreditMemoLinesSpecified(c)
            End Function

            Friend Shared Function RoutePaymentTermSpecified(c As Object) As Boolean
                Return IsPaymentTermSpecified(c)
            End Function

            Friend Shared Function RouteShipmentMethodSpecified(c As Object) As Boolean
                Return IsShipmentMethodSpecified(c)
            End Function

            Friend Shared Function RouteHaDataSpecified(c As Object) As Boolean
                Return IsHaDataSpecified(c)
            End Function

            Friend Shared Function RouteHaFromQuoteNoSpecified(c As Object) As Boolean
                Return IsHaFromQuoteNoSpecified(c)
            End Function

            Friend Shared Function RouteHaPendingPodSpecified(c As Object) As Boolean
                Return IsHaPendingPodSpecified(c)
            End Function

            Friend Shared Function RouteHaJobNoSpecified(c As Object) As Boolean
                Return IsHaJobNoSpecified(c)
            End Function

            Friend Shared Function RouteHaSyncStampSpecified(c As Object) As Boolean
                Return IsHaSyncStampSpecified(c)
            End Function

            Friend Shared Function RouteHaCustomerOrderNoSpecified(c As Object) As Boolean
                Return IsHaCustomerOrderNoSpecified(c)
            End Function

            Friend Shared Function RouteOmsNoSpecified(c As Object) As Boolean
                Return IsOmsNoSpecified(c)
            End Function

            Friend Shared Function RouteShipmentDateSpecified(c As Object) As Boolean
                Return IsShipmentDateSpecified(c)
            End Function

            ''' <summary>
            ''' Like the others, this adds no logic of its own, so its result is exactly the value
            ''' of shippingAgentCodeSpecified on the passed credit memo.
            ''' </summary>
            Friend Shared Function RouteShippingAgentCodeSpecified(c As Object) As Boolean
                Return IsShippingAgentCodeSpecified(c)
            End Function
        End Class
    End Class

    ''' <summary>
    ''' Holds the values of one sales line. Each gated property is written only when its flag is
    ''' True. Properties marked JsonIgnore are never written by Json.NET and never filled by it. A
    ''' new instance therefore serializes only the ungated, unignored shipmentDate until flags are
    ''' set.
    ''' </summary>
    Public Class SalesLine
        ''' <summary>
        ''' Defaults to Guid.Empty. With the flag left False, a new line does not send an all-zero
        ''' id.
        ''' </summary>
        Private _id As Guid
        ''' <summary>
        ''' Kept apart from the value. Assigning id does not touch this flag, so callers must set
        ''' both for the id to appear.
        ''' </summary>
        Private _idSpecified As Boolean


        Public Property id() As Guid
            Get
                Return Me._id
            End Get
            Set(value As Guid)
                Me._id = value
            End Set
        End Property

        ''' <summary>
        ''' JsonIgnore keeps the flag itself out of the output. Json.NET's default contract resolver
        ''' also treats a Boolean property named after another property plus "Specified" as that
        ''' property's presence flag. During deserialization it can therefore set this flag when an
        ''' id is read.
        ''' </summary>
        <JsonIgnore>
        Public Property idSpecified() As Boolean

            Get
                Return Me._idSpecified
            End Get
            Set(value As Boolean)
                Me._idSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Json.NET calls ShouldSerialize plus the property name before writing id. False drops the
        ''' member entirely, so it is not written as null. If the property is renamed without
        ''' renaming this method, the convention no longer matches and id is written
        ''' unconditionally.
        ''' </summary>
        Public Function ShouldSerializeid() As Boolean
            Return SalesLineSerializationConditions.RouteIdSpecified(Me)
        End Function

        ''' <summary>
        ''' Same pattern as id. An unset documentId is Guid.Empty and stays out of the JSON while
        ''' its flag is False.
        ''' </summary>
        Private _documentId As Guid
        Private _documentIdSpecified As Boolean

        Public Property documentId() As Guid
            Get
                Return Me._documentId
            End Get
            Set(value As Guid)
                Me._documentId = value
            End Set
        End Property

        <JsonIgnore>
        Public Property documentIdSpecified() As Boolean

            Get
                Return Me._documentIdSpecified
            End Get
            Set(value As Boolean)
                Me._documentIdSpecified = value
            End Set
        End Property

        Public Function ShouldSerializedocumentId() As Boolean
            Return SalesLineSerializationConditions.RouteDocumentIdSpecified(Me)
        End Function

        ''' <summary>
        ''' An Integer defaults to 0. Only the flag tells an unset sequence apart from a real
        ''' sequence of 0.
        ''' </summary>
        Private _sequence As Integer

        Private _sequenceSpecified As Boolean

        ''' <summary>
        ''' Setting sequence to 3 without setting sequenceSpecified still omits it. Set both to
        ''' write "sequence": 3.
        ''' </summary>
        Public Property sequence() As Integer
            Get
                Return Me._sequence
            End Get
            Set(value As Integer)
                Me._sequence = value
            End Set
        End Property
        ''' <summary>
        ''' Defaults to False, like every flag in this class.
        ''' </summary>
        <JsonIgnore>
        Public Property sequenceSpecified() As Boolean
            Get
                Return Me._sequenceSpecified
            End Get
            Set(value As Boolean)
                Me._sequenceSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Reaches sequenceSpecified through RouteSequenceSpecified and then IsSequenceSpecified.
        ''' Changing the conditions class changes what gets emitted here.
        ''' </summary>
        Public Function ShouldSerializesequence() As Boolean
            Return SalesLineSerializationConditions.RouteSequenceSpecified(Me)
        End Function


        ''' <summary>
        ''' A String field defaults to Nothing. With the flag True and the value still Nothing,
        ''' Json.NET's default null handling writes the member as null rather than skipping it.
        ''' </summary>
        Private _lineType As String


        Private _lineTypeSpecified As Boolean

        Public Property lineType() As String
            Get
                Return Me._lineType
            End Get
            Set(value As String)
                Me._lineType = value
            End Set
        End Property

        <JsonIgnore>
        Public Property lineTypeSpecified() As Boolean
            Get
                Return Me._lineTypeSpecified
            End Get
            Set(value As Boolean)
                Me._lineTypeSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' The method name must keep matching lineType exactly. Otherwise Json.NET stops calling it
        ''' and the member is written on every serialization.
        ''' </summary>
        Public Function ShouldSerializelineType() As Boolean
            Return SalesLineSerializationConditions.RouteLineTypeSpecified(Me)
        End Function

        ''' <summary>
        ''' Uses the same String-plus-flag pairing as lineType. Value and flag are independent, so
        ''' clearing one does not clear the other.
        ''' </summary>
        Private _lineObjectNumber As String

        Private _lineObjectNumberSpecified As Boolean

        Public Property lineObjectNumber() As String
            Get
                Return Me._lineObjectNumber
            End Get
            Set(value As String)
                Me._lineObjectNumber = value
            End Set
        End Property

        <JsonIgnore>
        Public Property lineObjectNumberSpecified() As Boolean
            Get
                Return Me._lineObjectNumberSpecified
            End Get
            Set(value As Boolean)
                Me._lineObjectNumberSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Returns lineObjectNumberSpecified by way of the Route and Is functions in
        ''' SalesLineSerializationConditions.
        ''' </summary>
        Public Function ShouldSerializelineObjectNumber() As Boolean
            Return SalesLineSerializationConditions.RouteLineObjectNumberSpecified(Me)
        End Function



        ''' <summary>
        ''' Setting descriptionSpecified to False hides a description that is already set. Turning
        ''' the flag back on brings the stored text back, because the value is never cleared.
        ''' </summary>
        Private _description As String
        Private _descriptionSpecified As Boolean

        Public Property description() As String
            Get
                Return Me._description
            End Get
            Set(value As String)
                Me._description = value
            End Set
        End Property

        <JsonIgnore>
        Public Property descriptionSpecified() As Boolean
            Get
                Return Me._descriptionSpecified
            End Get
            Set(value As Boolean)
                Me._descriptionSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Json.NET calls this for description. Nothing here checks whether the text is empty, so
        ''' an empty string with the flag True is written as "".
        ''' </summary>
        Public Function ShouldSerializedescription() As Boolean
            Return SalesLineSerializationConditions.RouteDescriptionSpecified(Me)
        End Function


        ''' <summary>
        ''' Uses the same gated String pattern. The class does no lookup or validation of unit
        ''' codes.
        ''' </summary>
        Private _unitOfMeasureCode As String
        Private _unitOfMeasureCodeSpecified As Boolean

        Public Property unitOfMeasureCode() As String
            Get
                Return Me._unitOfMeasureCode
            End Get
            Set(value As String)
                Me._unitOfMeasureCode = value
            End Set
        End Property

        <JsonIgnore>
        Public Property unitOfMeasureCodeSpecified() As Boolean
            Get
                Return Me._unitOfMeasureCodeSpecified
            End Get
            Set(value As Boolean)
                Me._unitOfMeasureCodeSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Omits unitOfMeasureCode unless unitOfMeasureCodeSpecified is True.
        ''' </summary>
        Public Function ShouldSerializeunitOfMeasureCode() As Boolean
            Return SalesLineSerializationConditions.RouteUnitOfMeasureCodeSpecified(Me)
        End Function


        ''' <summary>
        ''' A Decimal defaults to 0. With unitPrice 12.50 and the flag False, the price is omitted.
        ''' With the flag True, "unitPrice": 12.50 is written.
        ''' </summary>
        Private _unitPrice As Decimal
        Private _unitPriceSpecified As Boolean

        Public Property unitPrice() As Decimal
            Get
                Return Me._unitPrice
            End Get
            Set(value As Decimal)
                Me._unitPrice = value
            End Set
        End Property

        <JsonIgnore>
        Public Property unitPriceSpecified() As Boolean
            Get
                Return Me._unitPriceSpecified
            End Get
            Set(value As Boolean)
                Me._unitPriceSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' The price is written only when its flag is True. Nothing here compares it with quantity
        ''' or discount.
        ''' </summary>
        Public Function ShouldSerializeunitPrice() As Boolean
            Return SalesLineSerializationConditions.RouteUnitPriceSpecified(Me)
        End Function


        ''' <summary>
        ''' Gated separately from unitPrice. Sending quantity alone, price alone, or both depends
        ''' only on which flags are True.
        ''' </summary>
        Private _quantity As Decimal
        Private _quantitySpecified As Boolean

        Public Property quantity() As Decimal
            Get
                Return Me._quantity
            End Get
            Set(value As Decimal)
                Me._quantity = value
            End Set
        End Property

        ''' <summary>
        ''' Worked case: quantity = 5 with quantitySpecified False leaves no "quantity" member.
        ''' Setting quantitySpecified = True produces "quantity": 5.
        ''' </summary>
        <JsonIgnore>
        Public Property quantitySpecified() As Boolean
            Get
                Return Me._quantitySpecified
            End Get
            Set(value As Boolean)
                Me._quantitySpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Returns quantitySpecified through RouteQuantitySpecified.
        ''' </summary>
        Public Function ShouldSerializequantity() As Boolean
            Return SalesLineSerializationConditions.RouteQuantitySpecified(Me)
        End Function


        ''' <summary>
        ''' Kept apart from discountPercent. The class computes neither from the other, so both can
        ''' be sent, or one, or none.
        ''' </summary>
        Private _discountAmount As Decimal
        Private _discountAmountSpecified As Boolean

        Public Property discountAmount() As Decimal
            Get
                Return Me._discountAmount
            End Get
            Set(value As Decimal)
                Me._discountAmount = value
            End Set
        End Property

        <JsonIgnore>
        Public Property discountAmountSpecified() As Boolean
            Get
                Return Me._discountAmountSpecified
            End Get
            Set(value As Boolean)
                Me._discountAmountSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Controls discountAmount alone. discountPercent has its own flag and method below.
        ''' </summary>
        Public Function ShouldSerializediscountAmount() As Boolean
            Return SalesLineSerializationConditions.RouteDiscountAmountSpecified(Me)
        End Function


        ''' <summary>
        ''' A percent of 0 with its flag True is written as 0. With the flag False it is omitted,
        ''' even if the value is non-zero.
        ''' </summary>
        Private _discountPercent As Decimal
        Private _discountPercentSpecified As Boolean

        Public Property discountPercent() As Decimal
            Get
                Return Me._discountPercent
            End Get
            Set(value As Decimal)
                Me._discountPercent = value
            End Set
        End Property

        <JsonIgnore>
        Public Property discountPercentSpecified() As Boolean
            Get
                Return Me._discountPercentSpecified
            End Get
            Set(value As Boolean)
                Me._discountPercentSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Reads discountPercentSpecified through the Route and Is pair.
        ''' </summary>
        Public Function ShouldSerializediscountPercent() As Boolean
            Return SalesLineSerializationConditions.RouteDiscountPercentSpecified(Me)
        End Function

        ''' <summary>
        ''' Both fields are Boolean. With the flag True, a False value is written as false. With the
        ''' flag False, the member is left out whatever the value.
        ''' </summary>
        Private _discountAppliedBeforeTax As Boolean
        Private _discountAppliedBeforeTaxSpecified As Boolean

        Public Property discountAppliedBeforeTax() As Boolean
            Get
                Return Me._discountAppliedBeforeTax
            End Get
            Set(value As Boolean)
                Me._discountAppliedBeforeTax = value
            End Set
        End Property

        <JsonIgnore>
        Public Property discountAppliedBeforeTaxSpecified() As Boolean
            Get
                Return Me._discountAppliedBeforeTaxSpecified
            End Get
            Set(value As Boolean)
                Me._discountAppliedBeforeTaxSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Returns discountAppliedBeforeTaxSpecified, so the value's truth has no effect on whether
        ''' it is emitted.
        ''' </summary>
        Public Function ShouldSerializediscountAppliedBeforeTax() As Boolean
            Return SalesLineSerializationConditions.RouteDiscountAppliedBeforeTaxSpecified(Me)
        End Function


        ''' <summary>
        ''' JsonIgnore auto-property: Json.NET never writes it and never fills it from JSON. After
        ''' deserialization it stays 0 unless code assigns it.
        ''' </summary>
        <JsonIgnore>
        Public Property amountExcludingTax() As Decimal


        ''' <summary>
        ''' Gated String, defaulting to Nothing. The class does not relate it to taxPercent.
        ''' </summary>
        Private _taxCode As String
        Private _taxCodeSpecified As Boolean

        Public Property taxCode() As String
            Get
                Return Me._taxCode
            End Get
            Set(value As String)
                Me._taxCode = value
            End Set
        End Property

        <JsonIgnore>
        Public Property taxCodeSpecified() As Boolean
            Get
                Return Me._taxCodeSpecified
            End Get
            Set(value As Boolean)
                Me._taxCodeSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Omits taxCode unless taxCodeSpecified is True.
        ''' </summary>
        Public Function ShouldSerializetaxCode() As Boolean
            Return SalesLineSerializationConditions.RouteTaxCodeSpecified(Me)
        End Function


        ''' <summary>
        ''' Ignored by Json.NET, like amountExcludingTax, so it is neither sent nor read.
        ''' </summary>
        <JsonIgnore>
        Public Property taxPercent() As Decimal

        ''' <summary>
        ''' Never serialized or deserialized by Json.NET. Any value comes only from code that sets
        ''' it.
        ''' </summary>
        <JsonIgnore>
        Public Property totalTaxAmount() As Decimal

        ''' <summary>
        ''' Unlike the ignored amountExcludingTax and totalTaxAmount, this amount can reach the
        ''' JSON. Of the amount fields, only amountIncludingTax and netAmount are gated rather than
        ''' ignored.
        ''' </summary>
        Private _amountIncludingTax As Decimal

        Private _amountIncludingTaxSpecified As Boolean

        Public Property amountIncludingTax() As Decimal
            Get
                Return Me._amountIncludingTax
            End Get
            Set(value As Decimal)
                Me._amountIncludingTax = value
            End Set
        End Property

        <JsonIgnore>
        Public Property amountIncludingTaxSpecified() As Boolean
            Get
                Return Me._amountIncludingTaxSpecified
            End Get
            Set(value As Boolean)
                Me._amountIncludingTaxSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' The class never computes this amount. It is written exactly as stored whenever
        ''' amountIncludingTaxSpecified is True.
        ''' </summary>
        Public Function ShouldSerializeamountIncludingTax() As Boolean
            Return SalesLineSerializationConditions.RouteAmountIncludingTaxSpecified(Me)
        End Function

        ''' <summary>
        ''' A gated Decimal with default 0. Nothing derives it from quantity, price or discount.
        ''' </summary>
        Private _netAmount As Decimal

        Private _netAmountSpecified As Boolean


        Public Property netAmount() As Decimal
            Get
                Return Me._netAmount
            End Get
            Set(value As Decimal)
                Me._netAmount = value
            End Set
        End Property
        <JsonIgnore>
        Public Property netAmountSpecified() As Boolean
            Get
                Return Me._netAmountSpecified
            End Get
            Set(value As Boolean)
                Me._netAmountSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Returns netAmountSpecified through RouteNetAmountSpecified.
        ''' </summary>
        Public Function ShouldSerializenetAmount() As Boolean
            Return SalesLineSerializationConditions.RouteNetAmountSpecified(Me)
        End Function


        ''' <summary>
        ''' Ignored by Json.NET in both directions.
        ''' </summary>
        <JsonIgnore>
        Public Property invoiceDiscountAllocation() As Decimal

        ''' <summary>
        ''' Ignored by Json.NET in both directions, and never computed within the class.
        ''' </summary>
        <JsonIgnore>
        Public Property netTaxAmount() As Decimal

        ''' <summary>
        ''' Ignored by Json.NET. It stays 0 after deserialization unless code sets it.
        ''' </summary>
        <JsonIgnore>
        Public Property netAmountIncludingTax() As Decimal


        ''' <summary>
        ''' Has no flag and no ShouldSerialize method, so Json.NET writes it on every serialization,
        ''' as null when unset under default null handling.
        ''' </summary>
        Private _shipmentDate As String

        ''' <summary>
        ''' Stored as a String, so no date parsing or format check happens here. Whatever text is
        ''' assigned is sent as is.
        ''' </summary>
        Public Property shipmentDate() As String
            Get
                Return Me._shipmentDate
            End Get
            Set(value As String)
                Me._shipmentDate = value
            End Set
        End Property

        ''' <summary>
        ''' An auto-implemented flag with no backing field of its own, defaulting to False. It is
        ''' read by IsShipQuantitySpecified.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore>
        Public Property shipQuantitySpecified As Boolean

        ''' <summary>
        ''' Json.NET consults this only while writing a member named shipQuantity. The result is
        ''' shipQuantitySpecified, read through the conditions class.
        ''' </summary>
        Public Function ShouldSerializeshipQuantity() As Boolean
            Return SalesLineSerializationConditions.RouteShipQuantitySpecified(Me)
        End Function

        ''' <summary>
        ''' Gated String. Its default of Nothing is omitted while the flag is False.
        ''' </summary>
        Private _locationCode As String

        Private _locationCodeSpecified As Boolean


        Public Property locationCode() As String
            Get
                Return Me._locationCode
            End Get
            Set(value As String)
                Me._locationCode = value
            End Set
        End Property

        <JsonIgnore>
        Public Property locationCodeSpecified() As Boolean
            Get
                Return Me._locationCodeSpecified
            End Get
            Set(value As Boolean)
                Me._locationCodeSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Omits locationCode unless locationCodeSpecified is True.
        ''' </summary>
        Public Function ShouldSerializelocationCode() As Boolean
            Return SalesLineSerializationConditions.RouteLocationCodeSpecified(Me)
        End Function

        ''' <summary>
        ''' Gated String. Its Route and Is function names drop the VEL suffix, as in
        ''' RouteHaShipToCodeSpecified.
        ''' </summary>
        Private _haShipToCodeVEL As String

        Private _haShipToCodeVELSpecified As Boolean


        Public Property haShipToCodeVEL() As String
            Get
                Return Me._haShipToCodeVEL
            End Get
            Set(value As String)
                Me._haShipToCodeVEL = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore()>
        Public Property haShipToCodeVELSpecified() As Boolean
            Get
                Return Me._haShipToCodeVELSpecified
            End Get
            Set(value As Boolean)
                Me._haShipToCodeVELSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Json.NET matches this by the full property name haShipToCodeVEL, while the Route
        ''' function it calls uses the shorter name.
        ''' </summary>
        Public Function ShouldSerializehaShipToCodeVEL() As Boolean
            Return SalesLineSerializationConditions.RouteHaShipToCodeSpecified(Me)
        End Function


        ''' <summary>
        ''' Gated separately from haShipToCodeVEL. Either can be sent without the other.
        ''' </summary>
        Private _haShipToSubCodeVEL As String
        Private _haShipToSubCodeVELSpecified As Boolean

        Public Property haShipToSubCodeVEL() As String
            Get
                Return Me._haShipToSubCodeVEL
            End Get
            Set(value As String)
                Me._haShipToSubCodeVEL = value
            End Set
        End Property


        <Newtonsoft.Json.JsonIgnore()>
        Public Property haShipToSubCodeVELSpecified() As Boolean
            Get
                Return Me._haShipToSubCodeVELSpecified
            End Get
            Set(value As Boolean)
                Me._haShipToSubCodeVELSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Returns haShipToSubCodeVELSpecified through RouteHaShipToSubCodeSpecified.
        ''' </summary>
        Public Function ShouldSerializehaShipToSubCodeVEL() As Boolean
            Return SalesLineSerializationConditions.RouteHaShipToSubCodeSpecified(Me)
        End Function



        ''' <summary>
        ''' Gated String with the same flag and ShouldSerialize pairing as the other VEL properties.
        ''' </summary>
        Private _haShipmentMethodCodeVEL As String
        Private _haShipmentMethodCodeVELSpecified As Boolean

        Public Property haShipmentMethodCodeVEL() As String
            Get
                Return Me._haShipmentMethodCodeVEL
            End Get
            Set(value As String)
                Me._haShipmentMethodCodeVEL = value
            End Set
        End Property


        <Newtonsoft.Json.JsonIgnore()>
        Public Property haShipmentMethodCodeVELSpecified() As Boolean
            Get
                Return Me._haShipmentMethodCodeVELSpecified
            End Get
            Set(value As Boolean)
                Me._haShipmentMethodCodeVELSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Omits haShipmentMethodCodeVEL unless its flag is True.
        ''' </summary>
        Public Function ShouldSerializehaShipmentMethodCodeVEL() As Boolean
            Return SalesLineSerializationConditions.RouteHaShipmentMethodCodeSpecified(Me)
        End Function


        ''' <summary>
        ''' An Integer defaulting to 0. Only the flag separates an unset value from a real 0.
        ''' </summary>
        Private _haLineNoVEL As Integer

        Private _haLineNoVELSpecified As Boolean

        Public Property haLineNoVEL() As Integer
            Get
                Return Me._haLineNoVEL
            End Get
            Set(value As Integer)
                Me._haLineNoVEL = value
            End Set
        End Property


        <Newtonsoft.Json.JsonIgnore()>
        Public Property haLineNoVELSpecified() As Boolean
            Get
                Return Me._haLineNoVELSpecified
            End Get
            Set(value As Boolean)
                Me._haLineNoVELSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Returns haLineNoVELSpecified through RouteHaLineNoSpecified.
        ''' </summary>
        Public Function ShouldSerializehaLineNoVEL() As Boolean
            Return SalesLineSerializationConditions.RouteHaLineNoSpecified(Me)
        End Function

        ''' <summary>
        ''' Uses the same two layers as the credit memo conditions: each Is function casts and reads
        ''' one flag, and each Route function forwards to one Is function. All members are Shared
        ''' and keep no state, so a result depends only on the flag in the object passed.
        ''' </summary>
        Friend Class SalesLineSerializationConditions
            ''' <summary>
            ''' The cast needs a SalesLine. Another type raises InvalidCastException, and Nothing
            ''' raises NullReferenceException when the flag is read.
            ''' </summary>
            Friend Shared Function IsIdSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesLine).idSpecified
            End Function

            Friend Shared Function IsDocumentIdSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesLine).documentIdSpecified
            End Function

            Friend Shared Function IsSequenceSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesLine).sequenceSpecified
            End Function

            Friend Shared Function IsLineTypeSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesLine).lineTypeSpecified
            End Function

            Friend Shared Function IsLineObjectNumberSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesLine).lineObjectNumberSpecified
            End Function

            Friend Shared Function IsDescriptionSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesLine).descriptionSpecified
            End Function

            Friend Shared Function IsUnitOfMeasureCodeSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesLine).unitOfMeasureCodeSpecified
            End Function

            Friend Shared Function IsUnitPriceSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesLine).unitPriceSpecified
            End Function

            Friend Shared Function IsQuantitySpecified(c As Object) As Boolean
                Return DirectCast(c, SalesLine).quantitySpecified
            End Function

            Friend Shared Function IsDiscountAmountSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesLine).discountAmountSpecified
            End Function

            Friend Shared Function IsDiscountPercentSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesLine).discountPercentSpecified
            End Function

            Friend Shared Function IsDiscountAppliedBeforeTaxSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesLine).discountAppliedBeforeTaxSpecified
            End Function

            Friend Shared Function IsTaxCodeSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesLine).taxCodeSpecified
            End Function

            Friend Shared Function IsAmountIncludingTaxSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesLine).amountIncludingTaxSpecified
            End Function

            Friend Shared Function IsNetAmountSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesLine).netAmountSpecified
            End Function

            ''' <summary>
            ''' Reads the auto-implemented shipQuantitySpecified property, unlike the other checks,
            ''' which read properties backed by explicit fields.
            ''' </summary>
            Friend Shared Function IsShipQuantitySpecified(c As Object) As Boolean
                Return DirectCast(c, SalesLine).shipQuantitySpecified
            End Function

            Friend Shared Function IsLocationCodeSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesLine).locationCodeSpecified
            End Function

            ''' <summary>
            ''' Reads haShipToCodeVELSpecified, although this method's name omits VEL.
            ''' </summary>
            Friend Shared Function IsHaShipToCodeSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesLine).haShipToCodeVELSpecified
            End Function

            Friend Shared Function IsHaShipToSubCodeSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesLine).haShipToSubCodeVELSpecified
            End Function

            Friend Shared Function IsHaShipmentMethodCodeSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesLine).haShipmentMethodCodeVELSpecified
            End Function

            Friend Shared Function IsHaLineNoSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesLine).haLineNoVELSpecified
            End Function

            ''' <summary>
            ''' Each Route function below forwards to the Is function with the same stem and returns
            ''' its result unchanged.
            ''' </summary>
            Friend Shared Function RouteIdSpecified(c As Object) As Boolean
                Return IsIdSpecified(c)
            End Function

            Friend Shared Function RouteDocumentIdSpecified(c As Object) As Boolean
                Return IsDocumentIdSpecified(c)
            End Function

            Friend Shared Function RouteSequenceSpecified(c As Object) As Boolean
                Return IsSequenceSpecified(c)
            End Function

            Friend Shared Function RouteLineTypeSpecified(c As Object) As Boolean
                Return IsLineTypeSpecified(c)
            End Function

            Friend Shared Function RouteLineObjectNumberSpecified(c As Object) As Boolean
                Return IsLineObjectNumberSpecified(c)
            End Function

            Friend Shared Function RouteDescriptionSpecified(c As Object) As Boolean
                Return IsDescriptionSpecified(c)
            End Function

            Friend Shared Function RouteUnitOfMeasureCodeSpecified(c As Object) As Boolean
                Return IsUnitOfMeasureCodeSpecified(c)
            End Function

            Friend Shared Function RouteUnitPriceSpecified(c As Object) As Boolean
                Return IsUnitPriceSpecified(c)
            End Function

            Friend Shared Function RouteQuantitySpecified(c As Object) As Boolean
                Return IsQuantitySpecified(c)
            End Function

            Friend Shared Function RouteDiscountAmountSpecified(c As Object) As Boolean
                Return IsDiscountAmountSpecified(c)
            End Function

            Friend Shared Function RouteDiscountPercentSpecified(c As Object) As Boolean
                Return IsDiscountPercentSpecified(c)
            End Function

            Friend Shared Function RouteDiscountAppliedBeforeTaxSpecified(c As Object) As Boolean
                Return IsDiscountAppliedBeforeTaxSpecified(c)
            End Function

            Friend Shared Function RouteTaxCodeSpecified(c As Object) As Boolean
                Return IsTaxCodeSpecified(c)
            End Function

            Friend Shared Function RouteAmountIncludingTaxSpecified(c As Object) As Boolean
                Return IsAmountIncludingTaxSpecified(c)
            End Function

            Friend Shared Function RouteNetAmountSpecified(c As Object) As Boolean
                Return IsNetAmountSpecified(c)
            End Function

            ''' <summary>
            ''' Serves ShouldSerializeshipQuantity, forwarding to IsShipQuantitySpecified.
            ''' </summary>
            Friend Shared Function RouteShipQuantitySpecified(c As Object) As Boolean
                Return IsShipQuantitySpecified(c)
            End Function

            Friend Shared Function RouteLocationCodeSpecified(c As Object) As Boolean
                Return IsLocationCodeSpecified(c)
            End Function

            ''' <summary>
            ''' Serves ShouldSerializehaShipToCodeVEL, forwarding to IsHaShipToCodeSpecified.
            ''' </summary>
            Friend Shared Function RouteHaShipToCodeSpecified(c As Object) As Boolean
                Return IsHaShipToCodeSpecified(c)
            End Function

            Friend Shared Function RouteHaShipToSubCodeSpecified(c As Object) As Boolean
                Return IsHaShipToSubCodeSpecified(c)
            End Function

            Friend Shared Function RouteHaShipmentMethodCodeSpecified(c As Object) As Boolean
                Return IsHaShipmentMethodCodeSpecified(c)
            End Function

            ''' <summary>
            ''' Serves ShouldSerializehaLineNoVEL, forwarding to IsHaLineNoSpecified.
            ''' </summary>
            Friend Shared Function RouteHaLineNoSpecified(c As Object) As Boolean
                Return IsHaLineNoSpecified(c)
            End Function
        End Class

    End Class

    ''' <summary>
    ''' A plain record with no flags, no ShouldSerialize methods and no JsonIgnore, so Json.NET
    ''' writes all seven properties on each serialization. Unset strings are written as null, and
    ''' value types keep their defaults.
    ''' </summary>
    Public Class ItemGroup
        Private _code As String

        Private _description As String

        Private _defaultLocationCode As String

        ''' <summary>
        ''' A Date defaults to DateTime.MinValue. An ItemGroup whose systemModifiedAt was never set
        ''' is written with that minimum date, not left out.
        ''' </summary>
        Private _systemModifiedAt As Date

        Private _haType As String

        ''' <summary>
        ''' Defaults to False. With no flag, an unset value looks the same as a real False in the
        ''' output.
        ''' </summary>
        Private _haAffectStockLevel As Boolean

        ''' <summary>
        ''' Defaults to 0. Like every ItemGroup property, it is always written.
        ''' </summary>
        Private _haRCDiscountVEL As Decimal

        Public Property code() As String
            Get
                Return Me._code
            End Get
            Set(value As String)
                Me._code = value
            End Set
        End Property


        Public Property description() As String
            Get
                Return Me._description
            End Get
            Set(value As String)
                Me._description = value
            End Set
        End Property

        Public Property defaultLocationCode() As String
            Get
                Return Me._defaultLocationCode
            End Get
            Set(value As String)
                Me._defaultLocationCode = value
            End Set
        End Property

        ''' <summary>
        ''' Stores the Date as given. The class does no time zone conversion or rounding.
        ''' </summary>
        Public Property systemModifiedAt() As Date
            Get
                Return Me._systemModifiedAt
            End Get
            Set(ByVal value As Date)
                Me._systemModifiedAt = value
            End Set
        End Property



        Public Property haType() As String
            Get
                Return Me._haType
            End Get
            Set(value As String)
                Me._haType = value
            End Set
        End Property


        Public Property haAffectStockLevel() As Boolean
            Get
                Return Me._haAffectStockLevel
            End Get
            Set(value As Boolean)
                Me._haAffectStockLevel = value
            End Set
        End Property


        ''' <summary>
        ''' A plain Decimal property. Nothing here checks its range or sign.
        ''' </summary>
        Public Property haRCDiscountVEL() As Decimal
            Get
                Return Me._haRCDiscountVEL
            End Get
            Set(value As Decimal)
                Me._haRCDiscountVEL = value
            End Set
        End Property

    End Class


End Module
End Namespace
