Namespace App.Strings
Partial Module ApiRecords
    Partial Public Class SalesCreditMemo

#Region "Fields"

        ''' <summary>
        ''' Each value and its flag are independent, and assigning a property never sets its flag. A
        ''' caller must set both, or the value is silently left out of the JSON. Every flag starts
        ''' False, so a new instance writes none of the members declared here.
        ''' </summary>
        Private _id As Guid
        ''' <summary>
        ''' ShouldSerializeid and IsIdSpecified both read this one Boolean through idSpecified, so
        ''' it alone decides whether id is written. No other field in the class stores that
        ''' decision.
        ''' </summary>
        Private _idSpecified As Boolean

        ''' <summary>
        ''' Starts as Nothing. An empty string is a distinct value: with the flag True it is written
        ''' as "number":"", not as null, and it is not left out.
        ''' </summary>
        Private _number As String
        ''' <summary>
        ''' Worked case with default serializer settings: on a new instance, number = "CM-1" plus
        ''' numberSpecified = True, with no other flag set, serializes to {"number":"CM-1"}. That
        ''' holds because pricesIncludeTax and the three totals are JsonIgnore and every other flag
        ''' is still False.
        ''' </summary>
        Private _numberSpecified As Boolean

        ''' <summary>
        ''' Kept apart from _number. Nothing here compares the two, and neither has to be sent
        ''' before or with the other.
        ''' </summary>
        Private _externalDocumentNumber As String
        Private _externalDocumentNumberSpecified As Boolean

        ''' <summary>
        ''' Held as text, so no date parsing, time-zone shift or culture formatting touches it
        ''' between assignment and output.
        ''' </summary>
        Private _creditMemoDate As String
        Private _creditMemoDateSpecified As Boolean

        ''' <summary>
        ''' Of the same String type as _creditMemoDate. No check here orders the two dates or
        ''' requires both to be present.
        ''' </summary>
        Private _postingDate As String
        Private _postingDateSpecified As Boolean

        ''' <summary>
        ''' The customer number and name are flagged apart. Sending one does not send the other, and
        ''' neither is filled in from the other.
        ''' </summary>
        Private _customerNumber As String
        Private _customerNumberSpecified As Boolean

        Private _customerName As String
        Private _customerNameSpecified As Boolean

        ''' <summary>
        ''' Accepted as any text. This class checks neither its length nor its format.
        ''' </summary>
        Private _currencyCode As String
        Private _currencyCodeSpecified As Boolean

        Private _paymentTermsId As Guid
        Private _paymentTermsIdSpecified As Boolean

        Private _shipmentMethodId As Guid
        Private _shipmentMethodIdSpecified As Boolean

        Private _salesperson As String
        Private _salespersonSpecified As Boolean

        ''' <summary>
        ''' This has no flag and is JsonIgnore, so it is never written and never filled from JSON.
        ''' After deserialization it holds whatever code last assigned, which is False on a new
        ''' instance.
        ''' </summary>
        Private _pricesIncludeTax As Boolean

        ''' <summary>
        ''' Nothing here rounds the amount, checks its sign or compares it with the totals, so a
        ''' negative discount is stored and sent as given.
        ''' </summary>
        Private _discountAmount As Decimal
        Private _discountAmountSpecified As Boolean

        ''' <summary>
        ''' Related to discountAmount only by meaning. The two flags are separate, so either member
        ''' can be sent without the other.
        ''' </summary>
        Private _discountAppliedBeforeTax As Boolean
        Private _discountAppliedBeforeTaxSpecified As Boolean

        ''' <summary>
        ''' The three totals are JsonIgnore, which works in both directions: they are never sent,
        ''' and totals in a response are never read into them. They stay at zero unless code assigns
        ''' them.
        ''' </summary>
        Private _totalAmountExcludingTax As Decimal

        ''' <summary>
        ''' The totals are not derived from each other. Setting totalAmountExcludingTax to 100 and
        ''' totalAmountIncludingTax to 120 leaves totalTaxAmount at 0 until code assigns 20 to it,
        ''' and no step here checks that 100 + 20 = 120.
        ''' </summary>
        Private _totalTaxAmount As Decimal

        Private _totalAmountIncludingTax As Decimal

        ''' <summary>
        ''' Any text is accepted. No set of allowed status values is checked here.
        ''' </summary>
        Private _status As String
        Private _statusSpecified As Boolean

        ''' <summary>
        ''' Defaults to DateTime.MinValue, so setting the flag without assigning a value sends that
        ''' minimum date.
        ''' </summary>
        Private _lastModifiedDateTime As DateTime
        Private _lastModifiedDateTimeSpecified As Boolean

        Private _phoneNumber As String
        Private _phoneNumberSpecified As Boolean

        Private _email As String
        Private _emailSpecified As Boolean

        ''' <summary>
        ''' Starts as Nothing, and the getter returns it as it is rather than an empty list. Code
        ''' that adds lines must assign a list first, or it gets a NullReferenceException.
        ''' </summary>
        Private _salesCreditMemoLinesvel As List(Of SalesLine)
        ''' <summary>
        ''' This flag gates only the array as a whole. Once it is True, every SalesLine in the list
        ''' is written; no member here decides per line.
        ''' </summary>
        Private _salesCreditMemoLinesvelSpecified As Boolean

        ''' <summary>
        ''' Holds a reference to a PaymentTerm record. When flagged, it is written as a nested
        ''' object built from that record's public properties.
        ''' </summary>
        Private _paymentTerm As PaymentTerm
        Private _paymentTermSpecified As Boolean

        Private _shipmentMethod As ShipmentMethod
        Private _shipmentMethodSpecified As Boolean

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

        ''' <summary>
        ''' Stored and sent as plain text with no check on its content, as are the String members
        ''' after it.
        ''' </summary>
        Private _omsNo As String
        Private _omsNoSpecified As Boolean

        ''' <summary>
        ''' Another text date. It is written as given and is not compared with creditMemoDate or
        ''' postingDate.
        ''' </summary>
        Private _shipmentDate As String
        Private _shipmentDateSpecified As Boolean

        Private _shippingAgentCode As String
        Private _shippingAgentCodeSpecified As Boolean

#End Region

#Region "Properties"

        ''' <summary>
        ''' The getter and setter only read and write _id and touch no flag or other member. Value
        ''' and flag can therefore be set in either order; only their state when serialization runs
        ''' counts.
        ''' </summary>
        Public Property id() As Guid
            Get
                Return _id
            End Get
            Set(ByVal value As Guid)
                _id = value
            End Set
        End Property

        ''' <summary>
        ''' JsonIgnore keeps the flag itself out of the JSON. The serializer still treats a property
        ''' named as the value property plus Specified as a gate, checked alongside
        ''' ShouldSerializeid. When reading JSON it sets this flag to True for each member present
        ''' in the input, so a deserialized record writes back only the members it received.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore> Public Property idSpecified() As Boolean
            Get
                Return _idSpecified
            End Get
            Set(ByVal value As Boolean)
                ' Flags persist on the instance between calls. Serialize once with idSpecified
                ' True, set it False, serialize again, and the second output has no id. A reused
                ' record keeps sending whatever was last flagged.
                _idSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Newtonsoft.Json finds this method by reflection, using the exact name ShouldSerialize
        ''' plus the property name, and that match is case-sensitive even though Visual Basic
        ''' ignores case. The method must also stay Public and take no parameters. If id or this
        ''' method is renamed without the other, the serializer loses this gate and writes id on
        ''' every call, default value included. The same pairing rule holds for every
        ''' ShouldSerialize method below.
        ''' </summary>
        Public Function ShouldSerializeid() As Boolean
            ' Reads the flag through the property rather than the field. Both give the same value,
            ' since the getter returns _idSpecified unchanged.
            Return idSpecified
        End Function

        ''' <summary>
        ''' With the flag True and the value Nothing, default null handling writes "number":null
        ''' rather than leaving the member out. The same holds for every String, list and object
        ''' member in this class.
        ''' </summary>
        Public Property number() As String
            Get
                Return _number
            End Get
            Set(ByVal value As String)
                ' The setter stores the reference as given, so Nothing, an empty string and
                ' whitespace all pass through untouched.
                _number = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore> Public Property numberSpecified() As Boolean
            Get
                Return _numberSpecified
            End Get
            Set(ByVal value As Boolean)
                _numberSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the flag and ignores the value, so an unflagged number is left out however much
        ''' text it holds.
        ''' </summary>
        Public Function ShouldSerializenumber() As Boolean
            Return numberSpecified
        End Function

        Public Property externalDocumentNumber() As String
            Get
                Return _externalDocumentNumber
            End Get
            Set(ByVal value As String)
                _externalDocumentNumber = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore> Public Property externalDocumentNumberSpecified() As Boolean
            Get
                Return _externalDocumentNumberSpecified
            End Get
            Set(ByVal value As Boolean)
                _externalDocumentNumberSpecified = value
            End Set
        End Property

        Public Function ShouldSerializeexternalDocumentNumber() As Boolean
            Return externalDocumentNumberSpecified
        End Function

        ''' <summary>
        ''' Dates in this class are plain strings and are written exactly as assigned. Nothing here
        ''' checks or formats them.
        ''' </summary>
        Public Property creditMemoDate() As String
            Get
                Return _creditMemoDate
            End Get
            Set(ByVal value As String)
                ' The string is kept exactly as assigned, so a date written in a local format goes
                ' out in that same form.
                _creditMemoDate = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore> Public Property creditMemoDateSpecified() As Boolean
            Get
                Return _creditMemoDateSpecified
            End Get
            Set(ByVal value As Boolean)
                _creditMemoDateSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Only the flag is consulted. A flagged creditMemoDate holding an empty string is written
        ''' as "", not omitted.
        ''' </summary>
        Public Function ShouldSerializecreditMemoDate() As Boolean
            Return creditMemoDateSpecified
        End Function

        Public Property postingDate() As String
            Get
                Return _postingDate
            End Get
            Set(ByVal value As String)
                _postingDate = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore> Public Property postingDateSpecified() As Boolean
            Get
                Return _postingDateSpecified
            End Get
            Set(ByVal value As Boolean)
                _postingDateSpecified = value
            End Set
        End Property

        Public Function ShouldSerializepostingDate() As Boolean
            Return postingDateSpecified
        End Function

        Public Property customerNumber() As String
            Get
                Return _customerNumber
            End Get
            Set(ByVal value As String)
                _customerNumber = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore> Public Property customerNumberSpecified() As Boolean
            Get
                Return _customerNumberSpecified
            End Get
            Set(ByVal value As Boolean)
                _customerNumberSpecified = value
            End Set
        End Property

        Public Function ShouldSerializecustomerNumber() As Boolean
            Return customerNumberSpecified
        End Function

        Public Property customerName() As String
            Get
                Return _customerName
            End Get
            Set(ByVal value As String)
                _customerName = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore> Public Property customerNameSpecified() As Boolean
            Get
                Return _customerNameSpecified
            End Get
            Set(ByVal value As Boolean)
                _customerNameSpecified = value
            End Set
        End Property

        Public Function ShouldSerializecustomerName() As Boolean
            Return customerNameSpecified
        End Function

        Public Property currencyCode() As String
            Get
                Return _currencyCode
            End Get
            Set(ByVal value As String)
                ' No upper-casing or trimming is applied. The code goes out exactly as assigned.
                _currencyCode = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore> Public Property currencyCodeSpecified() As Boolean
            Get
                Return _currencyCodeSpecified
            End Get
            Set(ByVal value As Boolean)
                _currencyCodeSpecified = value
            End Set
        End Property

        Public Function ShouldSerializecurrencyCode() As Boolean
            Return currencyCodeSpecified
        End Function

        ''' <summary>
        ''' A Guid cannot be Nothing, so the flag is the only way to leave it out. An unflagged
        ''' default Guid is omitted, and a flagged one is written as it stands.
        ''' </summary>
        Public Property paymentTermsId() As Guid
            Get
                Return _paymentTermsId
            End Get
            Set(ByVal value As Guid)
                ' Assigning a new Guid leaves paymentTermsIdSpecified as it was. If the flag is
                ' already True, from an earlier assignment or from deserialization, the new value
                ' goes out with no further step.
                _paymentTermsId = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore> Public Property paymentTermsIdSpecified() As Boolean
            Get
                Return _paymentTermsIdSpecified
            End Get
            Set(ByVal value As Boolean)
                _paymentTermsIdSpecified = value
            End Set
        End Property

        Public Function ShouldSerializepaymentTermsId() As Boolean
            Return paymentTermsIdSpecified
        End Function

        Public Property shipmentMethodId() As Guid
            Get
                Return _shipmentMethodId
            End Get
            Set(ByVal value As Guid)
                _shipmentMethodId = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore> Public Property shipmentMethodIdSpecified() As Boolean
            Get
                Return _shipmentMethodIdSpecified
            End Get
            Set(ByVal value As Boolean)
                _shipmentMethodIdSpecified = value
            End Set
        End Property

        Public Function ShouldSerializeshipmentMethodId() As Boolean
            Return shipmentMethodIdSpecified
        End Function

        Public Property salesperson() As String
            Get
                Return _salesperson
            End Get
            Set(ByVal value As String)
                _salesperson = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore> Public Property salespersonSpecified() As Boolean
            Get
                Return _salespersonSpecified
            End Get
            Set(ByVal value As Boolean)
                _salespersonSpecified = value
            End Set
        End Property

        Public Function ShouldSerializesalesperson() As Boolean
            Return salespersonSpecified
        End Function

        ''' <summary>
        ''' The property itself is JsonIgnore, so adding a flag or a ShouldSerialize method for it
        ''' would change nothing. The attribute would have to be removed before any value could be
        ''' sent or read.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore> Public Property pricesIncludeTax() As Boolean
            Get
                Return _pricesIncludeTax
            End Get
            Set(ByVal value As Boolean)
                _pricesIncludeTax = value
            End Set
        End Property

        ''' <summary>
        ''' Zero is a real discount here. With the flag False the member is omitted, and with it
        ''' True zero is still sent: a discountAmount of 0 with its flag set writes
        ''' "discountAmount":0.
        ''' </summary>
        Public Property discountAmount() As Decimal
            Get
                Return _discountAmount
            End Get
            Set(ByVal value As Decimal)
                ' The setter keeps the Decimal as given and neither clamps it to nor checks it
                ' against the total amounts.
                _discountAmount = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore> Public Property discountAmountSpecified() As Boolean
            Get
                Return _discountAmountSpecified
            End Get
            Set(ByVal value As Boolean)
                _discountAmountSpecified = value
            End Set
        End Property

        Public Function ShouldSerializediscountAmount() As Boolean
            Return discountAmountSpecified
        End Function

        ''' <summary>
        ''' An unset Boolean reads False, and the receiving side could not tell that from a
        ''' deliberate False. The flag decides whether any value is sent at all.
        ''' </summary>
        Public Property discountAppliedBeforeTax() As Boolean
            Get
                Return _discountAppliedBeforeTax
            End Get
            Set(ByVal value As Boolean)
                _discountAppliedBeforeTax = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore> Public Property discountAppliedBeforeTaxSpecified() As Boolean
            Get
                Return _discountAppliedBeforeTaxSpecified
            End Get
            Set(ByVal value As Boolean)
                _discountAppliedBeforeTaxSpecified = value
            End Set
        End Property

        Public Function ShouldSerializediscountAppliedBeforeTax() As Boolean
            Return discountAppliedBeforeTaxSpecified
        End Function

        ''' <summary>
        ''' Plain storage like the other totals. The setter does not update totalTaxAmount or
        ''' totalAmountIncludingTax.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore> Public Property totalAmountExcludingTax() As Decimal
            Get
                Return _totalAmountExcludingTax
            End Get
            Set(ByVal value As Decimal)
                _totalAmountExcludingTax = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore> Public Property totalTaxAmount() As Decimal
            Get
                Return _totalTaxAmount
            End Get
            Set(ByVal value As Decimal)
                _totalTaxAmount = value
            End Set
        End Property

        ''' <summary>
        ''' Returns only the last assigned value. Nothing here adds totalAmountExcludingTax and
        ''' totalTaxAmount to confirm it.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore> Public Property totalAmountIncludingTax() As Decimal
            Get
                Return _totalAmountIncludingTax
            End Get
            Set(ByVal value As Decimal)
                _totalAmountIncludingTax = value
            End Set
        End Property

        Public Property status() As String
            Get
                Return _status
            End Get
            Set(ByVal value As String)
                _status = value
            End Set
        End Property

        ''' <summary>
        ''' After deserialization this is True whenever the input carried status, so re-sending that
        ''' same record echoes the status back unless the flag is cleared first.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore> Public Property statusSpecified() As Boolean
            Get
                Return _statusSpecified
            End Get
            Set(ByVal value As Boolean)
                _statusSpecified = value
            End Set
        End Property

        Public Function ShouldSerializestatus() As Boolean
            Return statusSpecified
        End Function

        ''' <summary>
        ''' Unlike the String dates, this is a DateTime, so its JSON text follows the serializer's
        ''' date settings and the value's DateTimeKind rather than a format chosen here.
        ''' </summary>
        Public Property lastModifiedDateTime() As DateTime
            Get
                Return _lastModifiedDateTime
            End Get
            Set(ByVal value As DateTime)
                _lastModifiedDateTime = value
            End Set
        End Property

        ''' <summary>
        ''' A deserialized record has this flag True whenever the input carried
        ''' lastModifiedDateTime, so sending that record back repeats the received timestamp unless
        ''' this is set to False first.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore> Public Property lastModifiedDateTimeSpecified() As Boolean
            Get
                Return _lastModifiedDateTimeSpecified
            End Get
            Set(ByVal value As Boolean)
                _lastModifiedDateTimeSpecified = value
            End Set
        End Property

        Public Function ShouldSerializelastModifiedDateTime() As Boolean
            Return lastModifiedDateTimeSpecified
        End Function

        Public Property phoneNumber() As String
            Get
                Return _phoneNumber
            End Get
            Set(ByVal value As String)
                _phoneNumber = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore> Public Property phoneNumberSpecified() As Boolean
            Get
                Return _phoneNumberSpecified
            End Get
            Set(ByVal value As Boolean)
                _phoneNumberSpecified = value
            End Set
        End Property

        Public Function ShouldSerializephoneNumber() As Boolean
            Return phoneNumberSpecified
        End Function

        ''' <summary>
        ''' Stored as given. Nothing here checks that the text has the form of an e-mail address.
        ''' </summary>
        Public Property email() As String
            Get
                Return _email
            End Get
            Set(ByVal value As String)
                _email = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore> Public Property emailSpecified() As Boolean
            Get
                Return _emailSpecified
            End Get
            Set(ByVal value As Boolean)
                _emailSpecified = value
            End Set
        End Property

        Public Function ShouldSerializeemail() As Boolean
            Return emailSpecified
        End Function

        ''' <summary>
        ''' The list is stored by reference, so changes made to it after assignment still show up
        ''' when this record is serialized. With the flag True, an empty list is written as [].
        ''' </summary>
        Public Property salesCreditMemoLinesvel() As List(Of SalesLine)
            Get
                Return _salesCreditMemoLinesvel
            End Get
            Set(ByVal value As List(Of SalesLine))
                ' Assigning a new list replaces the reference, so the earlier list is no longer
                ' written. The flag keeps whatever value it had.
                _salesCreditMemoLinesvel = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore> Public Property salesCreditMemoLinesvelSpecified() As Boolean
            Get
                Return _salesCreditMemoLinesvelSpecified
            End Get
            Set(ByVal value As Boolean)
                _salesCreditMemoLinesvelSpecified = value
            End Set
        End Property

        Public Function ShouldSerializesalesCreditMemoLinesvel() As Boolean
            Return salesCreditMemoLinesvelSpecified
        End Function

        ''' <summary>
        ''' This object and paymentTermsId are stored and flagged separately. Nothing here keeps the
        ''' two consistent, and either, both or neither may be sent.
        ''' </summary>
        Public Property paymentTerm() As PaymentTerm
            Get
                Return _paymentTerm
            End Get
            Set(ByVal value As PaymentTerm)
                ' Assigning Nothing clears the reference but leaves paymentTermSpecified as it
                ' was, so a still-flagged member then goes out as null.
                _paymentTerm = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore> Public Property paymentTermSpecified() As Boolean
            Get
                Return _paymentTermSpecified
            End Get
            Set(ByVal value As Boolean)
                _paymentTermSpecified = value
            End Set
        End Property

        Public Function ShouldSerializepaymentTerm() As Boolean
            Return paymentTermSpecified
        End Function

        ''' <summary>
        ''' As with paymentTerm, this object and shipmentMethodId are flagged independently and are
        ''' not kept in step with each other.
        ''' </summary>
        Public Property shipmentMethod() As ShipmentMethod
            Get
                Return _shipmentMethod
            End Get
            Set(ByVal value As ShipmentMethod)
                ' Assigning Nothing leaves shipmentMethodSpecified unchanged, so a flagged member
                ' is then written as null rather than dropped.
                _shipmentMethod = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore> Public Property shipmentMethodSpecified() As Boolean
            Get
                Return _shipmentMethodSpecified
            End Get
            Set(ByVal value As Boolean)
                _shipmentMethodSpecified = value
            End Set
        End Property

        Public Function ShouldSerializeshipmentMethod() As Boolean
            Return shipmentMethodSpecified
        End Function

        Public Property hadataVEL() As String
            Get
                Return _hadataVEL
            End Get
            Set(ByVal value As String)
                _hadataVEL = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore> Public Property hadataVELSpecified() As Boolean
            Get
                Return _hadataVELSpecified
            End Get
            Set(ByVal value As Boolean)
                _hadataVELSpecified = value
            End Set
        End Property

        Public Function ShouldSerializehadataVEL() As Boolean
            Return hadataVELSpecified
        End Function

        Public Property haFromQuoteNoVEL() As String
            Get
                Return _haFromQuoteNoVEL
            End Get
            Set(ByVal value As String)
                _haFromQuoteNoVEL = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore> Public Property haFromQuoteNoVELSpecified() As Boolean
            Get
                Return _haFromQuoteNoVELSpecified
            End Get
            Set(ByVal value As Boolean)
                _haFromQuoteNoVELSpecified = value
            End Set
        End Property

        Public Function ShouldSerializehaFromQuoteNoVEL() As Boolean
            Return haFromQuoteNoVELSpecified
        End Function

        Public Property haPendingPODVEL() As Boolean
            Get
                Return _haPendingPODVEL
            End Get
            Set(ByVal value As Boolean)
                _haPendingPODVEL = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore> Public Property haPendingPODVELSpecified() As Boolean
            Get
                Return _haPendingPODVELSpecified
            End Get
            Set(ByVal value As Boolean)
                _haPendingPODVELSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Returns only the flag. With it True, a False haPendingPODVEL is sent explicitly; with it
        ''' False, the member is omitted whatever its value.
        ''' </summary>
        Public Function ShouldSerializehaPendingPODVEL() As Boolean
            Return haPendingPODVELSpecified
        End Function

        Public Property haJobNoVEL() As String
            Get
                Return _haJobNoVEL
            End Get
            Set(ByVal value As String)
                _haJobNoVEL = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore> Public Property haJobNoVELSpecified() As Boolean
            Get
                Return _haJobNoVELSpecified
            End Get
            Set(ByVal value As Boolean)
                _haJobNoVELSpecified = value
            End Set
        End Property

        Public Function ShouldSerializehaJobNoVEL() As Boolean
            Return haJobNoVELSpecified
        End Function

        ''' <summary>
        ''' The JSON key is this property name exactly, ending in a lower-case l. Its field, flag
        ''' and ShouldSerialize method use the same spelling and must keep matching it.
        ''' </summary>
        Public Property haSyncStampVEl() As String
            Get
                Return _haSyncStampVEl
            End Get
            Set(ByVal value As String)
                _haSyncStampVEl = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore> Public Property haSyncStampVElSpecified() As Boolean
            Get
                Return _haSyncStampVElSpecified
            End Get
            Set(ByVal value As Boolean)
                _haSyncStampVElSpecified = value
            End Set
        End Property

        Public Function ShouldSerializehaSyncStampVEl() As Boolean
            Return haSyncStampVElSpecified
        End Function

        Public Property haCustomerOrderNoVEL() As String
            Get
                Return _haCustomerOrderNoVEL
            End Get
            Set(ByVal value As String)
                _haCustomerOrderNoVEL = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore> Public Property haCustomerOrderNoVELSpecified() As Boolean
            Get
                Return _haCustomerOrderNoVELSpecified
            End Get
            Set(ByVal value As Boolean)
                _haCustomerOrderNoVELSpecified = value
            End Set
        End Property

        Public Function ShouldSerializehaCustomerOrderNoVEL() As Boolean
            Return haCustomerOrderNoVELSpecified
        End Function

        Public Property omsNo() As String
            Get
                Return _omsNo
            End Get
            Set(ByVal value As String)
                _omsNo = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore> Public Property omsNoSpecified() As Boolean
            Get
                Return _omsNoSpecified
            End Get
            Set(ByVal value As Boolean)
                _omsNoSpecified = value
            End Set
        End Property

        Public Function ShouldSerializeomsNo() As Boolean
            Return omsNoSpecified
        End Function

        Public Property shipmentDate() As String
            Get
                Return _shipmentDate
            End Get
            Set(ByVal value As String)
                _shipmentDate = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore> Public Property shipmentDateSpecified() As Boolean
            Get
                Return _shipmentDateSpecified
            End Get
            Set(ByVal value As Boolean)
                _shipmentDateSpecified = value
            End Set
        End Property

        Public Function ShouldSerializeshipmentDate() As Boolean
            Return shipmentDateSpecified
        End Function

        Public Property shippingAgentCode() As String
            Get
                Return _shippingAgentCode
            End Get
            Set(ByVal value As String)
                _shippingAgentCode = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore> Public Property shippingAgentCodeSpecified() As Boolean
            Get
                Return _shippingAgentCodeSpecified
            End Get
            Set(ByVal value As Boolean)
                _shippingAgentCodeSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' The last gate follows the same pattern as every other one in the class: a flagged member
        ''' is written and an unflagged one is left out, and no member gets a value-based rule.
        ''' </summary>
        Public Function ShouldSerializeshippingAgentCode() As Boolean
            Return shippingAgentCodeSpecified
        End Function

#End Region


        Partial Friend Class SalesCreditMemoSerializationConditions
            ''' <summary>
            ''' These Friend helpers take Object and cast it with DirectCast. Anything other than a
            ''' SalesCreditMemo throws InvalidCastException, and Nothing casts to Nothing and then
            ''' throws NullReferenceException when the flag is read. Each returns the same value as
            ''' the matching ShouldSerialize method because both read the same flag. They run in
            ''' declaration order from id through discountAppliedBeforeTax and skip
            ''' pricesIncludeTax, which has no flag.
            ''' </summary>
            Friend Shared Function IsIdSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesCreditMemo).idSpecified
            End Function
            ''' <summary>
            ''' Returns True for a flagged number even when the value is Nothing, the case in which
            ''' the member is written as null.
            ''' </summary>
            Friend Shared Function IsNumberSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesCreditMemo).numberSpecified
            End Function
            Friend Shared Function IsExternalDocumentNumberSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesCreditMemo).externalDocumentNumberSpecified
            End Function
            ''' <summary>
            ''' Both date helpers read flags only. They say nothing about whether the date strings
            ''' hold text or in what format.
            ''' </summary>
            Friend Shared Function IsCreditMemoDateSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesCreditMemo).creditMemoDateSpecified
            End Function
            Friend Shared Function IsPostingDateSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesCreditMemo).postingDateSpecified
            End Function
            Friend Shared Function IsCustomerNumberSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesCreditMemo).customerNumberSpecified
            End Function
            Friend Shared Function IsCustomerNameSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesCreditMemo).customerNameSpecified
            End Function
            Friend Shared Function IsCurrencyCodeSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesCreditMemo).currencyCodeSpecified
            End Function
            ''' <summary>
            ''' Reads only the Guid member's flag. The flag on the paymentTerm object is not
            ''' consulted, so the two can disagree.
            ''' </summary>
            Friend Shared Function IsPaymentTermsIdSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesCreditMemo).paymentTermsIdSpecified
            End Function
            ''' <summary>
            ''' Reads shipmentMethodIdSpecified only. None of these functions reads the flag of the
            ''' shipmentMethod object.
            ''' </summary>
            Friend Shared Function IsShipmentMethodIdSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesCreditMemo).shipmentMethodIdSpecified
            End Function
            ''' <summary>
            ''' Returns True for a flagged salesperson even when its value is Nothing, so a True
            ''' here does not mean there is text to send.
            ''' </summary>
            Friend Shared Function IsSalespersonSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesCreditMemo).salespersonSpecified
            End Function
            ''' <summary>
            ''' Like ShouldSerializediscountAmount, it ignores the amount, so a zero discount with
            ''' its flag set returns True.
            ''' </summary>
            Friend Shared Function IsDiscountAmountSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesCreditMemo).discountAmountSpecified
            End Function
            ''' <summary>
            ''' Reads discountAppliedBeforeTaxSpecified, not the Boolean value it gates, so a False
            ''' value with its flag set still returns True.
            ''' </summary>
            Friend Shared Function IsDiscountAppliedBeforeTaxSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesCreditMemo).discountAppliedBeforeTaxSpecified
            End Function
        End Class
    End Class
End Module
End Namespace
