Imports Newtonsoft.Json

Namespace App.Strings
Partial Module ApiRecords

    Partial Public Class SalesInvoice

#Region " Properties "
        ''' <summary>
        ''' The Specified flag carries JsonIgnore, so it never shows up as a key of its own in the
        ''' output and acts only through ShouldSerializeshipToAddressLine1, which returns it. A
        ''' Boolean starts as False, so on a newly built record every flagged field is left out of
        ''' the JSON until code sets that field's flag to True.
        ''' </summary>
        <JsonIgnore>
        Public Property shipToAddressLine1Specified() As Boolean
            Get
                Return _shipToAddressLine1Specified
            End Get
            Set(ByVal value As Boolean)
                ' The flag and the value are set separately. Assigning shipToAddressLine1 does not
                ' change this flag, so a caller that wants the field sent must set both. For
                ' example, if an address line is assigned and the flag is still False, the JSON
                ' has no shipToAddressLine1 key at all.
                _shipToAddressLine1Specified = value
            End Set
        End Property
        ''' <summary>
        ''' Json.NET calls a method named ShouldSerialize plus the exact property name before
        ''' writing that property, so this name must stay in step with shipToAddressLine1. If either
        ''' is renamed alone, the field is always written. These methods affect only writing, not
        ''' reading.
        ''' </summary>
        Public Function ShouldSerializeshipToAddressLine1() As Boolean
            ' Reads the backing field rather than the property. The result is the same, because
            ' the getter only returns that field.
            Return _shipToAddressLine1Specified
        End Function

        ''' <summary>
        ''' shipToAddressLine2 and the other address fields use the same pairing: a plain value
        ''' property plus a JsonIgnore Boolean that gates it. The value stays in memory whether or
        ''' not its flag is set. The flag only decides whether writing includes the value.
        ''' </summary>
        Public Property shipToAddressLine2() As String
            Get
                Return _shipToAddressLine2
            End Get
            Set(ByVal value As String)
                _shipToAddressLine2 = value
            End Set
        End Property
        <JsonIgnore>
        Public Property shipToAddressLine2Specified() As Boolean
            Get
                Return _shipToAddressLine2Specified
            End Get
            Set(ByVal value As Boolean)
                _shipToAddressLine2Specified = value
            End Set
        End Property
        ''' <summary>
        ''' If the flag is True while shipToAddressLine2 is Nothing, the key is still written, with
        ''' a null value under default null handling. A set flag therefore means the current value
        ''' is sent, even when there is none.
        ''' </summary>
        Public Function ShouldSerializeshipToAddressLine2() As Boolean
            Return _shipToAddressLine2Specified
        End Function

        Public Property shipToCity() As String
            Get
                Return _shipToCity
            End Get
            Set(ByVal value As String)
                _shipToCity = value
            End Set
        End Property
        <JsonIgnore>
        Public Property shipToCitySpecified() As Boolean
            Get
                Return _shipToCitySpecified
            End Get
            Set(ByVal value As Boolean)
                _shipToCitySpecified = value
            End Set
        End Property
        ''' <summary>
        ''' If the flag is True and shipToCity is an empty string, the output holds "" rather than
        ''' leaving the key out. Whether the value is empty plays no part in the decision.
        ''' </summary>
        Public Function ShouldSerializeshipToCity() As Boolean
            Return _shipToCitySpecified
        End Function

        Public Property shipToCountry() As String
            Get
                Return _shipToCountry
            End Get
            Set(ByVal value As String)
                _shipToCountry = value
            End Set
        End Property
        <JsonIgnore>
        Public Property shipToCountrySpecified() As Boolean
            Get
                Return _shipToCountrySpecified
            End Get
            Set(ByVal value As Boolean)
                _shipToCountrySpecified = value
            End Set
        End Property
        ''' <summary>
        ''' Each ShouldSerialize method returns only its own flag and looks at no other field. The
        ''' flags of related address fields such as city, state, country and post code are not kept
        ''' in step, so any mix of them can be written, for instance a country with no city.
        ''' </summary>
        Public Function ShouldSerializeshipToCountry() As Boolean
            Return _shipToCountrySpecified
        End Function

        Public Property shipToState() As String
            Get
                Return _shipToState
            End Get
            Set(ByVal value As String)
                _shipToState = value
            End Set
        End Property
        <JsonIgnore>
        Public Property shipToStateSpecified() As Boolean
            Get
                Return _shipToStateSpecified
            End Get
            Set(ByVal value As Boolean)
                _shipToStateSpecified = value
            End Set
        End Property
        Public Function ShouldSerializeshipToState() As Boolean
            Return _shipToStateSpecified
        End Function

        ''' <summary>
        ''' shipToPostCode is a String, so leading zeros or letters in a code are written exactly as
        ''' assigned and are never treated as a number.
        ''' </summary>
        Public Property shipToPostCode() As String
            Get
                Return _shipToPostCode
            End Get
            Set(ByVal value As String)
                _shipToPostCode = value
            End Set
        End Property
        <JsonIgnore>
        Public Property shipToPostCodeSpecified() As Boolean
            Get
                Return _shipToPostCodeSpecified
            End Get
            Set(ByVal value As Boolean)
                _shipToPostCodeSpecified = value
            End Set
        End Property
        Public Function ShouldSerializeshipToPostCode() As Boolean
            Return _shipToPostCodeSpecified
        End Function

        ''' <summary>
        ''' currencyCode is free text. Nothing here checks its length or content, so whatever string
        ''' is assigned is written as-is once currencyCodeSpecified is True.
        ''' </summary>
        Public Property currencyCode() As String
            Get
                Return _currencyCode
            End Get
            Set(ByVal value As String)
                _currencyCode = value
            End Set
        End Property
        <JsonIgnore>
        Public Property currencyCodeSpecified() As Boolean
            Get
                Return _currencyCodeSpecified
            End Get
            Set(ByVal value As Boolean)
                _currencyCodeSpecified = value
            End Set
        End Property
        Public Function ShouldSerializecurrencyCode() As Boolean
            Return _currencyCodeSpecified
        End Function

        ''' <summary>
        ''' JsonIgnore applies in both directions, so orderId is never written and never filled when
        ''' JSON is read into this record. It holds only what code assigns.
        ''' </summary>
        <JsonIgnore>
        Public Property orderId() As Guid
            Get
                Return _orderId
            End Get
            Set(ByVal value As Guid)
                _orderId = value
            End Set
        End Property

        ''' <summary>
        ''' Unlike the flagged fields around it, orderNumber has no ShouldSerialize method and no
        ''' JsonIgnore. It is written on every serialization, as null under default null handling
        ''' when it is Nothing, and it is filled whenever the input JSON contains it.
        ''' </summary>
        Public Property orderNumber() As String
            Get
                Return _orderNumber
            End Get
            Set(ByVal value As String)
                _orderNumber = value
            End Set
        End Property

        ''' <summary>
        ''' paymentTermsId is a Guid, a value type that cannot be Nothing. With
        ''' paymentTermsIdSpecified set and no assignment, the default Guid value is written instead
        ''' of the key being left out. Leave the flag False to send no terms id.
        ''' </summary>
        Public Property paymentTermsId() As Guid
            Get
                Return _paymentTermsId
            End Get
            Set(ByVal value As Guid)
                _paymentTermsId = value
            End Set
        End Property
        <JsonIgnore>
        Public Property paymentTermsIdSpecified() As Boolean
            Get
                Return _paymentTermsIdSpecified
            End Get
            Set(ByVal value As Boolean)
                _paymentTermsIdSpecified = value
            End Set
        End Property
        Public Function ShouldSerializepaymentTermsId() As Boolean
            Return _paymentTermsIdSpecified
        End Function


        ''' <summary>
        ''' shipmentMethodId behaves like paymentTermsId. Because a Guid always holds some value,
        ''' only shipmentMethodIdSpecified decides whether the key appears.
        ''' </summary>
        Public Property shipmentMethodId() As Guid
            Get
                Return _shipmentMethodId
            End Get
            Set(ByVal value As Guid)
                _shipmentMethodId = value
            End Set
        End Property
        <JsonIgnore>
        Public Property shipmentMethodIdSpecified() As Boolean
            Get
                Return _shipmentMethodIdSpecified
            End Get
            Set(ByVal value As Boolean)
                _shipmentMethodIdSpecified = value
            End Set
        End Property
        Public Function ShouldSerializeshipmentMethodId() As Boolean
            Return _shipmentMethodIdSpecified
        End Function

        ''' <summary>
        ''' salesperson is written as a plain string under its flag. A value read in from JSON is
        ''' kept as text and is not checked against anything here.
        ''' </summary>
        Public Property salesperson() As String
            Get
                Return _salesperson
            End Get
            Set(ByVal value As String)
                _salesperson = value
            End Set
        End Property
        <JsonIgnore>
        Public Property salespersonSpecified() As Boolean
            Get
                Return _salespersonSpecified
            End Get
            Set(ByVal value As Boolean)
                _salespersonSpecified = value
            End Set
        End Property
        Public Function ShouldSerializesalesperson() As Boolean
            Return _salespersonSpecified
        End Function

        ''' <summary>
        ''' Like the three totals below, pricesIncludeTax is never read from or written to JSON. It
        ''' stays at its default (False) unless code sets it.
        ''' </summary>
        <JsonIgnore>
        Public Property pricesIncludeTax() As Boolean
            Get
                Return _pricesIncludeTax
            End Get
            Set(ByVal value As Boolean)
                _pricesIncludeTax = value
            End Set
        End Property

        ''' <summary>
        ''' discountAmount is a Decimal, so it is written as a JSON number with the precision the
        ''' Decimal holds. With the flag set and nothing assigned, the output is 0.
        ''' </summary>
        Public Property discountAmount() As Decimal
            Get
                Return _discountAmount
            End Get
            Set(ByVal value As Decimal)
                _discountAmount = value
            End Set
        End Property
        <JsonIgnore>
        Public Property discountAmountSpecified() As Boolean
            Get
                Return _discountAmountSpecified
            End Get
            Set(ByVal value As Boolean)
                _discountAmountSpecified = value
            End Set
        End Property
        ''' <summary>
        ''' The flag is what separates sending a zero discount from leaving the discount out. With
        ''' the flag set, a discountAmount of 0 is written as 0.
        ''' </summary>
        Public Function ShouldSerializediscountAmount() As Boolean
            Return _discountAmountSpecified
        End Function

        ''' <summary>
        ''' The totals never come from the JSON, so after reading they are 0 until code fills them.
        ''' </summary>
        <JsonIgnore>
        Public Property totalAmountExcludingTax() As Decimal
            Get
                Return _totalAmountExcludingTax
            End Get
            Set(ByVal value As Decimal)
                _totalAmountExcludingTax = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing in this class works out the totals from one another or from the lines.
        ''' totalAmountIncludingTax is not kept equal to totalAmountExcludingTax plus
        ''' totalTaxAmount, and each total holds only what code assigns to it.
        ''' </summary>
        <JsonIgnore>
        Public Property totalTaxAmount() As Decimal
            Get
                Return _totalTaxAmount
            End Get
            Set(ByVal value As Decimal)
                _totalTaxAmount = value
            End Set
        End Property

        <JsonIgnore>
        Public Property totalAmountIncludingTax() As Decimal
            Get
                Return _totalAmountIncludingTax
            End Get
            Set(ByVal value As Decimal)
                _totalAmountIncludingTax = value
            End Set
        End Property

        ''' <summary>
        ''' status is plain text with no fixed set of allowed values here. Any string assigned is
        ''' written as given when statusSpecified is True.
        ''' </summary>
        Public Property status() As String
            Get
                Return _status
            End Get
            Set(ByVal value As String)
                _status = value
            End Set
        End Property
        <JsonIgnore>
        Public Property statusSpecified() As Boolean
            Get
                Return _statusSpecified
            End Get
            Set(ByVal value As Boolean)
                _statusSpecified = value
            End Set
        End Property
        Public Function ShouldSerializestatus() As Boolean
            Return _statusSpecified
        End Function

        ''' <summary>
        ''' As a DateTime, lastModifiedDateTime is formatted by the serializer, by default in ISO
        ''' 8601 form. Its Kind decides the suffix: a Utc value ends with Z, a Local value carries
        ''' an offset, and an Unspecified value has neither.
        ''' </summary>
        Public Property lastModifiedDateTime() As DateTime
            Get
                Return _lastModifiedDateTime
            End Get
            Set(ByVal value As DateTime)
                _lastModifiedDateTime = value
            End Set
        End Property
        <JsonIgnore>
        Public Property lastModifiedDateTimeSpecified() As Boolean
            Get
                Return _lastModifiedDateTimeSpecified
            End Get
            Set(ByVal value As Boolean)
                _lastModifiedDateTimeSpecified = value
            End Set
        End Property
        ''' <summary>
        ''' If the flag is set but no value is assigned, the default DateTime value is written
        ''' instead of the field being left out.
        ''' </summary>
        Public Function ShouldSerializelastModifiedDateTime() As Boolean
            Return _lastModifiedDateTimeSpecified
        End Function

        ''' <summary>
        ''' phoneNumber is held and written as text, so any spaces, plus signs or other characters
        ''' assigned to it reach the output unchanged.
        ''' </summary>
        Public Property phoneNumber() As String
            Get
                Return _phoneNumber
            End Get
            Set(ByVal value As String)
                _phoneNumber = value
            End Set
        End Property
        <JsonIgnore>
        Public Property phoneNumberSpecified() As Boolean
            Get
                Return _phoneNumberSpecified
            End Get
            Set(ByVal value As Boolean)
                _phoneNumberSpecified = value
            End Set
        End Property
        Public Function ShouldSerializephoneNumber() As Boolean
            Return _phoneNumberSpecified
        End Function

        ''' <summary>
        ''' Nothing here checks the format of email before it is written. The serializer only
        ''' escapes the characters JSON requires.
        ''' </summary>
        Public Property email() As String
            Get
                Return _email
            End Get
            Set(ByVal value As String)
                _email = value
            End Set
        End Property
        <JsonIgnore>
        Public Property emailSpecified() As Boolean
            Get
                Return _emailSpecified
            End Get
            Set(ByVal value As Boolean)
                _emailSpecified = value
            End Set
        End Property
        Public Function ShouldSerializeemail() As Boolean
            Return _emailSpecified
        End Function

        ''' <summary>
        ''' The getter hands back the list object itself, so code that adds to salesInvoiceLinesvel
        ''' changes this record's lines directly. The lines are written only when
        ''' salesInvoiceLinesvelSpecified is True, and each InvoiceLineRecord is then written by its
        ''' own attributes and ShouldSerialize methods.
        ''' </summary>
        Public Property salesInvoiceLinesvel() As List(Of InvoiceLineRecord)
            Get
                Return _salesInvoiceLinesvel
            End Get
            Set(ByVal value As List(Of InvoiceLineRecord))
                _salesInvoiceLinesvel = value
            End Set
        End Property
        <JsonIgnore>
        Public Property salesInvoiceLinesvelSpecified() As Boolean
            Get
                Return _salesInvoiceLinesvelSpecified
            End Get
            Set(ByVal value As Boolean)
                _salesInvoiceLinesvelSpecified = value
            End Set
        End Property
        ''' <summary>
        ''' If the flag is set while the list is Nothing, null is written under default null
        ''' handling rather than the field being omitted. An empty list is written as [].
        ''' </summary>
        Public Function ShouldSerializesalesInvoiceLinesvel() As Boolean
            Return _salesInvoiceLinesvelSpecified
        End Function

        ''' <summary>
        ''' When paymentTermSpecified is True, the whole PaymentTerm object is nested under the
        ''' paymentTerm key. Which of its members appear depends on that type's own serialization
        ''' rules.
        ''' </summary>
        Public Property paymentTerm() As PaymentTerm
            Get
                Return _paymentTerm
            End Get
            Set(ByVal value As PaymentTerm)
                _paymentTerm = value
            End Set
        End Property
        <JsonIgnore>
        Public Property paymentTermSpecified() As Boolean
            Get
                Return _paymentTermSpecified
            End Get
            Set(ByVal value As Boolean)
                _paymentTermSpecified = value
            End Set
        End Property
        ''' <summary>
        ''' paymentTerm and paymentTermsId have separate flags and are written independently. Either
        ''' one, both or neither can appear in the output.
        ''' </summary>
        Public Function ShouldSerializepaymentTerm() As Boolean
            Return _paymentTermSpecified
        End Function

        ''' <summary>
        ''' shipmentMethod holds a nested ShipmentMethod object. Like paymentTerm, it is written as
        ''' one JSON object under its key when its flag is set, or as null under default null
        ''' handling if it is Nothing.
        ''' </summary>
        Public Property shipmentMethod() As ShipmentMethod
            Get
                Return _shipmentMethod
            End Get
            Set(ByVal value As ShipmentMethod)
                _shipmentMethod = value
            End Set
        End Property
        <JsonIgnore>
        Public Property shipmentMethodSpecified() As Boolean
            Get
                Return _shipmentMethodSpecified
            End Get
            Set(ByVal value As Boolean)
                _shipmentMethodSpecified = value
            End Set
        End Property
        ''' <summary>
        ''' shipmentMethod and shipmentMethodId likewise have separate flags. Setting one does not
        ''' cause the other to be written.
        ''' </summary>
        Public Function ShouldSerializeshipmentMethod() As Boolean
            Return _shipmentMethodSpecified
        End Function

        ''' <summary>
        ''' hadataVEL is a String with the usual flag pairing. Its text passes through unchanged,
        ''' and it is written only when hadataVELSpecified is True.
        ''' </summary>
        Public Property hadataVEL() As String
            Get
                Return _hadataVEL
            End Get
            Set(ByVal value As String)
                _hadataVEL = value
            End Set
        End Property
        <JsonIgnore>
        Public Property hadataVELSpecified() As Boolean
            Get
                Return _hadataVELSpecified
            End Get
            Set(ByVal value As Boolean)
                _hadataVELSpecified = value
            End Set
        End Property
        Public Function ShouldSerializehadataVEL() As Boolean
            Return _hadataVELSpecified
        End Function

        ''' <summary>
        ''' haFromQuoteNoVEL, haJobNoVEL and haCustomerOrderNoVEL are String pairs of the same form.
        ''' Each is gated only by its own flag, so setting one of these flags never brings another
        ''' of them into the output.
        ''' </summary>
        Public Property haFromQuoteNoVEL() As String
            Get
                Return _haFromQuoteNoVEL
            End Get
            Set(ByVal value As String)
                _haFromQuoteNoVEL = value
            End Set
        End Property
        <JsonIgnore>
        Public Property haFromQuoteNoVELSpecified() As Boolean
            Get
                Return _haFromQuoteNoVELSpecified
            End Get
            Set(ByVal value As Boolean)
                _haFromQuoteNoVELSpecified = value
            End Set
        End Property
        Public Function ShouldSerializehaFromQuoteNoVEL() As Boolean
            Return _haFromQuoteNoVELSpecified
        End Function

        ''' <summary>
        ''' haPendingPODVEL reads as False until it is assigned. Because of that default, a record
        ''' read from JSON without this key cannot be told apart, by its value alone, from one whose
        ''' input said false.
        ''' </summary>
        Public Property haPendingPODVEL() As Boolean
            Get
                Return _haPendingPODVEL
            End Get
            Set(ByVal value As Boolean)
                _haPendingPODVEL = value
            End Set
        End Property
        <JsonIgnore>
        Public Property haPendingPODVELSpecified() As Boolean
            Get
                Return _haPendingPODVELSpecified
            End Get
            Set(ByVal value As Boolean)
                _haPendingPODVELSpecified = value
            End Set
        End Property
        ''' <summary>
        ''' For a Boolean field, False is written only when the flag is set. Leaving the flag unset
        ''' is not the same as sending False.
        ''' </summary>
        Public Function ShouldSerializehaPendingPODVEL() As Boolean
            Return _haPendingPODVELSpecified
        End Function

        Public Property haJobNoVEL() As String
            Get
                Return _haJobNoVEL
            End Get
            Set(ByVal value As String)
                _haJobNoVEL = value
            End Set
        End Property
        <JsonIgnore>
        Public Property haJobNoVELSpecified() As Boolean
            Get
                Return _haJobNoVELSpecified
            End Get
            Set(ByVal value As Boolean)
                _haJobNoVELSpecified = value
            End Set
        End Property
        Public Function ShouldSerializehaJobNoVEL() As Boolean
            Return _haJobNoVELSpecified
        End Function

        ''' <summary>
        ''' haSyncStampVEl holds text rather than a date or number, so the serializer neither
        ''' formats nor parses it, and the stored string is written exactly.
        ''' </summary>
        Public Property haSyncStampVEl() As String
            Get
                Return _haSyncStampVEl
            End Get
            Set(ByVal value As String)
                _haSyncStampVEl = value
            End Set
        End Property
        <JsonIgnore>
        Public Property haSyncStampVElSpecified() As Boolean
            Get
                Return _haSyncStampVElSpecified
            End Get
            Set(ByVal value As Boolean)
                _haSyncStampVElSpecified = value
            End Set
        End Property
        ''' <summary>
        ''' The method name repeats the mixed casing of haSyncStampVEl exactly, because the name
        ''' lookup is case-sensitive. Changing the case on one side only stops the flag from being
        ''' honoured.
        ''' </summary>
        Public Function ShouldSerializehaSyncStampVEl() As Boolean
            Return _haSyncStampVElSpecified
        End Function

        Public Property haCustomerOrderNoVEL() As String
            Get
                Return _haCustomerOrderNoVEL
            End Get
            Set(ByVal value As String)
                _haCustomerOrderNoVEL = value
            End Set
        End Property
        <JsonIgnore>
        Public Property haCustomerOrderNoVELSpecified() As Boolean
            Get
                Return _haCustomerOrderNoVELSpecified
            End Get
            Set(ByVal value As Boolean)
                _haCustomerOrderNoVELSpecified = value
            End Set
        End Property
        Public Function ShouldSerializehaCustomerOrderNoVEL() As Boolean
            Return _haCustomerOrderNoVELSpecified
        End Function

        ''' <summary>
        ''' omsNo follows the same String and flag pairing. With the flag False, an assigned value
        ''' is kept on the record but is absent from the JSON.
        ''' </summary>
        Public Property omsNo() As String
            Get
                Return _omsNo
            End Get
            Set(ByVal value As String)
                _omsNo = value
            End Set
        End Property
        <JsonIgnore>
        Public Property omsNoSpecified() As Boolean
            Get
                Return _omsNoSpecified
            End Get
            Set(ByVal value As Boolean)
                _omsNoSpecified = value
            End Set
        End Property
        Public Function ShouldSerializeomsNo() As Boolean
            Return _omsNoSpecified
        End Function

        ''' <summary>
        ''' shipmentDate is a String, so its text is written as-is and the serializer applies no
        ''' date formatting, unlike lastModifiedDateTime.
        ''' </summary>
        Public Property shipmentDate() As String
            Get
                Return _shipmentDate
            End Get
            Set(ByVal value As String)
                _shipmentDate = value
            End Set
        End Property
        ''' <summary>
        ''' Because the date is plain text, an empty or badly formed value is written exactly as
        ''' held. Nothing here checks it when shipmentDateSpecified is True.
        ''' </summary>
        <JsonIgnore>
        Public Property shipmentDateSpecified() As Boolean
            Get
                Return _shipmentDateSpecified
            End Get
            Set(ByVal value As Boolean)
                _shipmentDateSpecified = value
            End Set
        End Property
        Public Function ShouldSerializeshipmentDate() As Boolean
            Return _shipmentDateSpecified
        End Function

        ''' <summary>
        ''' shippingAgentCode closes the list of flagged fields and works like the others. A value
        ''' is sent only when shippingAgentCodeSpecified is True, and the text goes through
        ''' unchanged.
        ''' </summary>
        Public Property shippingAgentCode() As String
            Get
                Return _shippingAgentCode
            End Get
            Set(ByVal value As String)
                _shippingAgentCode = value
            End Set
        End Property
        <JsonIgnore>
        Public Property shippingAgentCodeSpecified() As Boolean
            Get
                Return _shippingAgentCodeSpecified
            End Get
            Set(ByVal value As Boolean)
                _shippingAgentCodeSpecified = value
            End Set
        End Property
        ''' <summary>
        ''' As with every other ShouldSerialize method here, only the flag is returned. A Nothing or
        ''' empty code with the flag set is still written rather than left out.
        ''' </summary>
        Public Function ShouldSerializeshippingAgentCode() As Boolean
            Return _shippingAgentCodeSpecified
        End Function

#End Region

    End Class

End Module
End Namespace
