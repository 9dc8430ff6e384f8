' Defines two JSON data shapes for Newtonsoft.Json: a customer record and a sales order. Most
' properties come in threes: a value, a Boolean flag with the same name plus "Specified", and a
' ShouldSerialize method that returns that flag. Json.NET calls a public ShouldSerialize method
' named after a property before writing that property, so the value is written only when its flag
' is True. To include a field in a payload, callers assign the value and also set its flag to
' True. Members marked JsonIgnoreAttribute are neither written nor read by the serializer.
Imports Newtonsoft.Json

Namespace App.Strings
  Partial Module ApiRecords

#Region "ODATA CZI - COMPANY112.BuyFromVendorName_companyC"
    ''' <summary>
    ''' code has no flag or ShouldSerialize method, so it is written on every serialization; when it
    ''' is Nothing it is written as null under default null handling.
    ''' </summary>
    Public Class CustomerRecord

      ''' <summary>
      ''' A Guid is a value type and can never be Nothing, so idSpecified is the only way to tell an
      ''' id that was assigned from one left at its default.
      ''' </summary>
      Public Property id As System.Guid
      ''' <summary>
      ''' The flag carries JsonIgnoreAttribute so it never appears in the JSON itself; it only
      ''' steers ShouldSerializeid.
      ''' </summary>
      <Newtonsoft.Json.JsonIgnoreAttribute>
      Public Property idSpecified As Boolean

      ''' <summary>
      ''' Json.NET finds this method only by its exact name, "ShouldSerialize" plus the property
      ''' name. If the property is renamed and this method is not, the gating silently stops and the
      ''' property is always written.
      ''' </summary>
      Public Function ShouldSerializeid() As Boolean
        Return idSpecified
      End Function

      Public Property code As String
      Public Property displayName As String
      <Newtonsoft.Json.JsonIgnoreAttribute>
      Public Property displayNameSpecified As Boolean

      Public Function ShouldSerializedisplayName() As Boolean
        Return displayNameSpecified
      End Function

      ''' <summary>
      ''' Date is a value type like id, so an unset systemModifiedAt would still produce a value if
      ''' the flag did not gate it.
      ''' </summary>
      Public Property systemModifiedAt As Date
      <Newtonsoft.Json.JsonIgnoreAttribute>
      Public Property systemModifiedAtSpecified As Boolean

      Public Function ShouldSerializesystemModifiedAt() As Boolean
        Return systemModifiedAtSpecified
      End Function
      ''' <summary>
      ''' With a Boolean, the flag separates sending an explicit False from leaving the field out.
      ''' For example, haIsChecking = False with haIsCheckingSpecified = True writes "haIsChecking":
      ''' false, while the flag left False omits the key.
      ''' </summary>
      Public Property haIsChecking As Boolean
      <Newtonsoft.Json.JsonIgnoreAttribute>
      Public Property haIsCheckingSpecified As Boolean

      Public Function ShouldSerializehaIsChecking() As Boolean
        Return haIsCheckingSpecified
      End Function
      Public Property haIsCredit As Boolean
      <Newtonsoft.Json.JsonIgnoreAttribute>
      Public Property haIsCreditSpecified As Boolean

      Public Function ShouldSerializehaIsCredit() As Boolean
        Return haIsCreditSpecified
      End Function

    End Class
    Partial Public Class SalesOrder
      ''' <summary>
      ''' SalesOrder follows the same value, flag and ShouldSerialize pattern. The class is Partial,
      ''' so members declared elsewhere are serialized by their own attributes.
      ''' </summary>
      Public Property id As System.Guid
      <Newtonsoft.Json.JsonIgnoreAttribute>
      Public Property idSpecified As Boolean

      Public Function ShouldSerializeid() As Boolean
        Return idSpecified
      End Function

      Public Property number As String
      <Newtonsoft.Json.JsonIgnoreAttribute>
      Public Property numberSpecified As Boolean

      Public Function ShouldSerializenumber() As Boolean
        Return numberSpecified
      End Function
      Public Property externalDocumentNumber As String
      <Newtonsoft.Json.JsonIgnoreAttribute>
      Public Property externalDocumentNumberSpecified As Boolean

      Public Function ShouldSerializeexternalDocumentNumber() As Boolean
        Return externalDocumentNumberSpecified
      End Function
      ''' <summary>
      ''' orderDate and postingDate are Strings, so the serializer writes whatever text is stored,
      ''' with no date formatting applied.
      ''' </summary>
      Public Property orderDate As String
      <Newtonsoft.Json.JsonIgnoreAttribute>
      Public Property orderDateSpecified As Boolean

      Public Function ShouldSerializeorderDate() As Boolean
        Return orderDateSpecified
      End Function
      Public Property postingDate As String
      <Newtonsoft.Json.JsonIgnoreAttribute>
      Public Property postingDateSpecified As Boolean

      Public Function ShouldSerializepostingDate() As Boolean
        Return postingDateSpecified
      End Function
      Public Property customerNumber As String
      <Newtonsoft.Json.JsonIgnoreAttribute>
      Public Property customerNumberSpecified As Boolean

      Public Function ShouldSerializecustomerNumber() As Boolean
        Return customerNumberSpecified
      End Function

      Public Property customerName As String
      <Newtonsoft.Json.JsonIgnoreAttribute>
      Public Property customerNameSpecified As Boolean

      Public Function ShouldSerializecustomerName() As Boolean
        Return customerNameSpecified
      End Function

      Public Property shipToName As String
      <Newtonsoft.Json.JsonIgnoreAttribute>
      Public Property shipToNameSpecified As Boolean

      Public Function ShouldSerializeshipToName() As Boolean
        Return shipToNameSpecified
      End Function

      Public Property shipToContact As String
      <Newtonsoft.Json.JsonIgnoreAttribute>
      Public Property shipToContactSpecified As Boolean

      Public Function ShouldSerializeshipToContact() As Boolean
        Return shipToContactSpecified
      End Function

      Public Property shipToAddressLine1 As String
      <Newtonsoft.Json.JsonIgnoreAttribute>
      Public Property shipToAddressLine1Specified As Boolean

      Public Function ShouldSerializeshipToAddressLine1() As Boolean
        Return shipToAddressLine1Specified
      End Function

      Public Property shipToAddressLine2 As String
      <Newtonsoft.Json.JsonIgnoreAttribute>
      Public Property shipToAddressLine2Specified As Boolean

      Public Function ShouldSerializeshipToAddressLine2() As Boolean
        Return shipToAddressLine2Specified
      End Function

      Public Property shipToCity As String
      <Newtonsoft.Json.JsonIgnoreAttribute>
      Public Property shipToCitySpecified As Boolean

      Public Function ShouldSerializeshipToCity() As Boolean
        Return shipToCitySpecified
      End Function

      Public Property shipToCountry As String
      <Newtonsoft.Json.JsonIgnoreAttribute>
      Public Property shipToCountrySpecified As Boolean

      Public Function ShouldSerializeshipToCountry() As Boolean
        Return shipToCountrySpecified
      End Function

      Public Property shipToState As String
      <Newtonsoft.Json.JsonIgnoreAttribute>
      Public Property shipToStateSpecified As Boolean

      Public Function ShouldSerializeshipToState() As Boolean
        Return shipToStateSpecified
      End Function

      Public Property shipToPostCode As String
      <Newtonsoft.Json.JsonIgnoreAttribute>
      Public Property shipToPostCodeSpecified As Boolean

      Public Function ShouldSerializeshipToPostCode() As Boolean
        Return shipToPostCodeSpecified
      End Function

      Public Property currencyCode As String
      <Newtonsoft.Json.JsonIgnoreAttribute>
      Public Property currencyCodeSpecified As Boolean

      Public Function ShouldSerializecurrencyCode() As Boolean
        Return currencyCodeSpecified
      End Function

      ''' <summary>
      ''' pricesIncludeTax is ignored in both directions, so it is never sent and never filled from
      ''' incoming JSON.
      ''' </summary>
      <Newtonsoft.Json.JsonIgnoreAttribute>
      Public Property pricesIncludeTax As Boolean

      Public Property paymentTermsId As System.Guid
      <Newtonsoft.Json.JsonIgnoreAttribute>
      Public Property paymentTermsIdSpecified As Boolean

      Public Function ShouldSerializepaymentTermsId() As Boolean
        Return paymentTermsIdSpecified
      End Function

      Public Property shipmentMethodId As System.Guid
      <Newtonsoft.Json.JsonIgnoreAttribute>
      Public Property shipmentMethodIdSpecified As Boolean

      Public Function ShouldSerializeshipmentMethodId() As Boolean
        Return shipmentMethodIdSpecified
      End Function

      Public Property salesperson As String
      <Newtonsoft.Json.JsonIgnoreAttribute>
      Public Property salespersonSpecified As Boolean

      Public Function ShouldSerializesalesperson() As Boolean
        Return salespersonSpecified
      End Function

      ''' <summary>
      ''' These totals and status are also ignored, so deserializing a JSON response leaves them at
      ''' zero or Nothing; any values must be assigned in code.
      ''' </summary>
      <Newtonsoft.Json.JsonIgnoreAttribute>
      Public Property totalAmountExcludingTax As Decimal
      <Newtonsoft.Json.JsonIgnoreAttribute>
      Public Property totalTaxAmount As Decimal
      <Newtonsoft.Json.JsonIgnoreAttribute>
      Public Property totalAmountIncludingTax As Decimal
      <Newtonsoft.Json.JsonIgnoreAttribute>
      Public Property status As String
      ''' <summary>
      ''' lastModifiedDateTime is a Date, so it needs its flag for the same reason as
      ''' systemModifiedAt.
      ''' </summary>
      Public Property lastModifiedDateTime As Date
      <Newtonsoft.Json.JsonIgnoreAttribute>
      Public Property lastModifiedDateTimeSpecified As Boolean

      Public Function ShouldSerializelastModifiedDateTime() As Boolean
        Return lastModifiedDateTimeSpecified
      End Function

      Public Property email As String
      <Newtonsoft.Json.JsonIgnoreAttribute>
      Public Property emailSpecified As Boolean

      Public Function ShouldSerializeemail() As Boolean
        Return emailSpecified
      End Function
      ''' <summary>
      ''' With no JsonProperty attribute, the JSON key is exactly salesOrderLinesvel. If the flag is
      ''' True and the list is Nothing, the key is written as null under default null handling.
      ''' </summary>
      Public Property salesOrderLinesvel As List(Of SalesOrderLine)
      <Newtonsoft.Json.JsonIgnoreAttribute>
      Public Property salesOrderLinesvelSpecified As Boolean

      Public Function ShouldSerializesalesOrderLinesvel() As Boolean
        Return salesOrderLinesvelSpecified
      End Function
      ''' <summary>
      ''' When paymentTermSpecified is True, the nested PaymentTerm is serialized under that type's
      ''' own rules.
      ''' </summary>
      Public Property paymentTerm As PaymentTerm
      <Newtonsoft.Json.JsonIgnoreAttribute>
      Public Property paymentTermSpecified As Boolean

      Public Function ShouldSerializepaymentTerm() As Boolean
        Return paymentTermSpecified
      End Function

      ''' <summary>
      ''' shipmentMethod has no flag, so unlike shipmentMethodId it is written on every
      ''' serialization, as null when unset under default null handling.
      ''' </summary>
      Public Property shipmentMethod As ShipmentMethod

    End Class
#End Region
  End Module
End Namespace
