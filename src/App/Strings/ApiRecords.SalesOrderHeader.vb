' Defines a sales order header record that Newtonsoft.Json turns into JSON, and lets the caller
' choose which fields are written. Most data properties come with a Boolean companion ending in
' "Specified" and a public ShouldSerialize method that returns it. Json.NET finds that method by
' name and calls it for each property while serializing. A field is therefore left out of the
' output unless the caller sets its flag to True. Some computed amounts and dates carry JsonIgnore
' and never take part in JSON at all.
Imports Newtonsoft.Json

Namespace App.Strings
Partial Module ApiRecords

        Partial Public Class SalesOrderHeader
            ''' <summary>
            ''' A Guid cannot be Nothing, so an unset id still holds Guid.Empty. The idSpecified
            ''' flag is what tells "not set" apart from that default value.
            ''' </summary>
            Property id As Guid
            ''' <summary>
            ''' The flag is JsonIgnore, so only the data property can ever appear in the JSON, never
            ''' the flag itself.
            ''' </summary>
            <JsonIgnore>
            Property idSpecified As Boolean
            ''' <summary>
            ''' Json.NET matches this method to a property whose name equals the text after
            ''' "ShouldSerialize", character for character. The pairing needs the exact property
            ''' name, so renaming either side breaks it.
            ''' </summary>
            Public Function ShouldSerializeid() As Boolean
                Return idSpecified
            End Function
            Property number As String
            <JsonIgnore>
            Property numberSpecified As Boolean
            Public Function ShouldSerializenumber() As Boolean
                Return numberSpecified
            End Function
            ''' <summary>
            ''' A string flagged True but left as Nothing is written as JSON null under default
            ''' serializer settings, not left out.
            ''' </summary>
            Property externalDocumentNumber As String
            <JsonIgnore>
            Property externalDocumentNumberSpecified As Boolean
            Public Function ShouldSerializeexternalDocumentNumbery() As Boolean
                Return externalDocumentNumberSpecified
            End Function
            Property documentDate As String
            <JsonIgnore>
            Property documentDateSpecified As Boolean
            Public Function ShouldSerializedocumentDate() As Boolean
                Return documentDateSpecified
            End Function
            Property postingDate As String
            <JsonIgnore>
            Property postingDateSpecified As Boolean
            Public Function ShouldSerializepostingDate() As Boolean
                Return postingDateSpecified
            End Function
            Property customerNumber As String
            <JsonIgnore>
            Property customerNumberSpecified As Boolean
            Public Function ShouldSerializecustomerNumber() As Boolean
                Return customerNumberSpecified
            End Function
            Property customerName As String
            <JsonIgnore>
            Property customerNameSpecified As Boolean
            Public Function ShouldSerializecustomerName() As Boolean
                Return customerNameSpecified
            End Function
            Property shipToName As String
            <JsonIgnore>
            Property shipToNameSpecified As Boolean
            Public Function ShouldSerializeshipToName() As Boolean
                Return shipToNameSpecified
            End Function
            Property shipToContact As String
            <JsonIgnore>
            Property shipToContactSpecified As Boolean
            Public Function ShouldSerializeshipToContact() As Boolean
                Return shipToContactSpecified
            End Function
            Property shipToAddressLine1 As String
            <JsonIgnore>
            Property shipToAddressLine1Specified As Boolean
            Public Function ShouldSerializeshipToAddressLine1() As Boolean
                Return shipToAddressLine1Specified
            End Function
            Property shipToAddressLine2 As String
            <JsonIgnore>
            Property shipToAddressLine2Specified As Boolean
            Public Function ShouldSerializeshipToAddressLine2() As Boolean
                Return shipToAddressLine2Specified
            End Function
            Property shipToCity As String
            <JsonIgnore>
            Property shipToCitySpecified As Boolean
            Public Function ShouldSerializeshipToCity() As Boolean
                Return shipToCitySpecified
            End Function
            Property shipToCountry As String
            <JsonIgnore>
            Property shipToCountrySpecified As Boolean
            Public Function ShouldSerializeshipToCountry() As Boolean
                Return shipToCountrySpecified
            End Function
            Property shipToState As String
            <JsonIgnore>
            Property shipToStateSpecified As Boolean
            Public Function ShouldSerializeshipToState() As Boolean
                Return shipToStateSpecified
            End Function
            Property shipToPostCode As String
            <JsonIgnore>
            Property shipToPostCodeSpecified As Boolean
            Public Function ShouldSerializeshipToPostCode() As Boolean
                Return shipToPostCodeSpecified
            End Function
            Property currencyCode As String
            <JsonIgnore>
            Property currencyCodeSpecified As Boolean
            Public Function ShouldSerializecurrencyCode() As Boolean
                Return currencyCodeSpecified
            End Function
            ''' <summary>
            ''' Like id, the two Guid reference properties default to Guid.Empty, so their flags
            ''' must be set before the ids are sent.
            ''' </summary>
            Property paymentTermsId As Guid
            <JsonIgnore>
            Property paymentTermsIdSpecified As Boolean
            Public Function ShouldSerializepaymentTermsId() As Boolean
                Return paymentTermsIdSpecified
            End Function
            Property shipmentMethodId As Guid
            <JsonIgnore>
            Property shipmentMethodIdSpecified As Boolean
            Public Function ShouldSerializeshipmentMethodId() As Boolean
                Return shipmentMethodIdSpecified
            End Function
            Property salesperson As String
            <JsonIgnore>
            Property salespersonSpecified As Boolean
            Public Function ShouldSerializesalesperson() As Boolean
                Return salespersonSpecified
            End Function
            ''' <summary>
            ''' Decimal defaults to 0. With discountAmountSpecified False, the key is left out
            ''' entirely. With it True and the value untouched, the JSON carries "discountAmount":
            ''' 0.
            ''' </summary>
            Property discountAmount As Decimal
            <JsonIgnore>
            Property discountAmountSpecified As Boolean
            Public Function ShouldSerializediscountAmount() As Boolean
                Return discountAmountSpecified
            End Function
            ''' <summary>
            ''' JsonIgnore works in both directions, so these totals are never written.
            ''' Deserializing a response also leaves them at 0.
            ''' </summary>
            <JsonIgnore>
            Property totalAmountExcludingTax As Decimal
            <JsonIgnore>
            Property totalTaxAmount As Decimal
            <JsonIgnore>
            Property totalAmountIncludingTax As Decimal
            Property status As String
            <JsonIgnore>
            Property statusSpecified As Boolean
            Public Function ShouldSerializestatus() As Boolean
                Return statusSpecified
            End Function
            ''' <summary>
            ''' These dates are also ignored by Json.NET, so after deserialization they stay at
            ''' Date.MinValue unless other code fills them.
            ''' </summary>
            <JsonIgnore>
            Property sentDate As Date
            <JsonIgnore>
            Property acceptedDate As Date
            ''' <summary>
            ''' When its flag is set, an unassigned Date is written as Date.MinValue.
            ''' </summary>
            Property lastModifiedDateTime As Date
            <JsonIgnore>
            Property lastModifiedDateTimeSpecified As Boolean
            Public Function ShouldSerializelastModifiedDateTime() As Boolean
                Return lastModifiedDateTimeSpecified
            End Function
            Property phoneNumber As String
            <JsonIgnore>
            Property phoneNumberSpecified As Boolean
            Public Function ShouldSerializephoneNumber() As Boolean
                Return phoneNumberSpecified
            End Function
            Property email As String
            <JsonIgnore>
            Property emailSpecified As Boolean
            Public Function ShouldSerializeemail() As Boolean
                Return emailSpecified
            End Function


            ''' <summary>
            ''' The line collection is written as a JSON array only when its flag is True. Each
            ''' element goes through SalesOrderLine2's own serialization rules.
            ''' </summary>
            Property salesQuoteLinesvel As Collections.Generic.List(Of SalesOrderLine2)
            <JsonIgnore>
            Property salesQuoteLinesvelSpecified As Boolean
            Public Function ShouldSerializesalesQuoteLinesvel() As Boolean
                Return salesQuoteLinesvelSpecified
            End Function
            ''' <summary>
            ''' The nested PaymentTerm and ShipmentMethod objects follow the same flag pattern as
            ''' scalar fields. When written, their contents follow their own types' rules.
            ''' </summary>
            Property paymentTerm As PaymentTerm
            <JsonIgnore>
            Property paymentTermSpecified As Boolean
            Public Function ShouldSerializepaymentTerm() As Boolean
                Return paymentTermSpecified
            End Function
            Property shipmentMethod As ShipmentMethod
            <JsonIgnore>
            Property shipmentMethodSpecified As Boolean
            Public Function ShouldSerializeshipmentMethod() As Boolean
                Return shipmentMethodSpecified
            End Function


            Property hadataVEL As String
            <JsonIgnore>
            Property hadataVELSpecified As Boolean
            Public Function ShouldSerializehadataVEL() As Boolean
                Return hadataVELSpecified
            End Function
            Property haFromQuoteNoVEL As String
            <JsonIgnore>
            Property haFromQuoteNoVELSpecified As Boolean
            Public Function ShouldSerializehaFromQuoteNoVEL() As Boolean
                Return haFromQuoteNoVELSpecified
            End Function


            ''' <summary>
            ''' A Boolean cannot be absent, so the flag decides between omitting the key and sending
            ''' an explicit false.
            ''' </summary>
            Property haPendingPODVEL As Boolean
            <JsonIgnore>
            Property haPendingPODVELSpecified As Boolean
            Public Function ShouldSerializehaPendingPODVEL() As Boolean
                Return haPendingPODVELSpecified
            End Function
            Property haJobNoVEL As String
            <JsonIgnore>
            Property haJobNoVELSpecified As Boolean
            Public Function ShouldSerializehaJobNoVEL() As Boolean
                Return haJobNoVELSpecified
            End Function
            ''' <summary>
            ''' This property has no flag and no ShouldSerialize method, so Json.NET writes it on
            ''' every serialization, as null when it is unset.
            ''' </summary>
            Property haSyncStampVEl As String

        End Class

End Module
End Namespace
