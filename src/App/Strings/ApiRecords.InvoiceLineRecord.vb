' Describes one invoice line as a plain record that Newtonsoft.Json turns into JSON, letting the
' caller choose field by field what goes into the output. Most values are paired with a Boolean
' flag and a ShouldSerialize method that returns that flag, so Newtonsoft.Json writes a value only
' when its flag is True. The flags carry JsonIgnore, so they never appear in the JSON themselves.
' A group of amount and tax properties is marked JsonIgnore outright and has no flag, so it never
' takes part in serialization.
Imports Newtonsoft.Json

Namespace App.Strings
Partial Module ApiRecords
    ''' <summary>
    ''' Callers must set the matching flag whenever they assign a value; assigning the value alone
    ''' leaves the flag False and the field is silently left out of the JSON.
    ''' </summary>
    Public Class InvoiceLineRecord

        Public Property id As Guid
        <JsonIgnore()>
        Public Property idSpecified As Boolean
        ''' <summary>
        ''' Newtonsoft.Json finds these methods by the exact name "ShouldSerialize" plus the
        ''' property name, so renaming a property without renaming its method makes that property
        ''' always serialize.
        ''' </summary>
        Public Function ShouldSerializeid() As Boolean
            Return idSpecified
        End Function
        Public Property documentId As Guid
        <JsonIgnore()>
        Public Property documentIdSpecified As Boolean
        Public Function ShouldSerializedocumentId() As Boolean
            Return documentIdSpecified
        End Function
        ''' <summary>
        ''' Value types such as Integer, Decimal and Guid cannot be Nothing, so their flags are the
        ''' only way to tell an unset field from a real zero or an empty Guid.
        ''' </summary>
        Public Property sequence As Integer
        <JsonIgnore()>
        Public Property sequenceSpecified As Boolean
        Public Function ShouldSerializesequence() As Boolean
            Return sequenceSpecified
        End Function
        Public Property lineType As String
        <JsonIgnore()>
        Public Property lineTypeSpecified As Boolean
        Public Function ShouldSerializelineType() As Boolean
            Return lineTypeSpecified
        End Function
        Public Property lineObjectNumber As String
        <JsonIgnore()>
        Public Property lineObjectNumberSpecified As Boolean
        Public Function ShouldSerializelineObjectNumber() As Boolean
            Return lineObjectNumberSpecified
        End Function
        Public Property description As String
        <JsonIgnore()>
        Public Property descriptionSpecified As Boolean
        Public Function ShouldSerializedescription() As Boolean
            Return descriptionSpecified
        End Function
        Public Property unitOfMeasureCode As String
        <JsonIgnore()>
        Public Property unitOfMeasureCodeSpecified As Boolean
        Public Function ShouldSerializeunitOfMeasureCode() As Boolean
            Return unitOfMeasureCodeSpecified
        End Function
        Public Property unitPrice As Decimal
        <JsonIgnore()>
        Public Property unitPriceSpecified As Boolean
        Public Function ShouldSerializeunitPrice() As Boolean
            Return unitPriceSpecified
        End Function
        ''' <summary>
        ''' For example, quantity 0 with quantitySpecified False is omitted, while quantity 0 with
        ''' quantitySpecified True is written as "quantity": 0.
        ''' </summary>
        Public Property quantity As Decimal
        <JsonIgnore()>
        Public Property quantitySpecified As Boolean
        Public Function ShouldSerializequantity() As Boolean
            Return quantitySpecified
        End Function
        Public Property discountAmount As Decimal
        <JsonIgnore()>
        Public Property discountAmountSpecified As Boolean
        Public Function ShouldSerializediscountAmount() As Boolean
            Return discountAmountSpecified
        End Function
        Public Property discountPercent As Decimal
        <JsonIgnore()>
        Public Property discountPercentSpecified As Boolean
        Public Function ShouldSerializediscountPercent() As Boolean
            Return discountPercentSpecified
        End Function
        Public Property discountAppliedBeforeTax As Boolean
        <JsonIgnore()>
        Public Property discountAppliedBeforeTaxSpecified As Boolean
        Public Function ShouldSerializediscountAppliedBeforeTax() As Boolean
            Return discountAppliedBeforeTaxSpecified
        End Function
        ''' <summary>
        ''' Has no flag and carries JsonIgnore, so it is neither written to JSON nor filled in when
        ''' JSON is read into this class.
        ''' </summary>
        <JsonIgnore()>
        Public Property amountExcludingTax As Decimal
        Public Property taxCode As String
        <JsonIgnore()>
        Public Property taxCodeSpecified As Boolean
        Public Function ShouldSerializetaxCode() As Boolean
            Return taxCodeSpecified
        End Function
        ''' <summary>
        ''' taxPercent and totalTaxAmount are both excluded from JSON in both directions, like
        ''' amountExcludingTax.
        ''' </summary>
        <JsonIgnore()>
        Public Property taxPercent As Decimal
        <JsonIgnore()>
        Public Property totalTaxAmount As Decimal
        ''' <summary>
        ''' Unlike the tax amounts around it, this total keeps the flag pattern, so it is written
        ''' only when amountIncludingTaxSpecified is True.
        ''' </summary>
        Public Property amountIncludingTax As Decimal
        <JsonIgnore()>
        Public Property amountIncludingTaxSpecified As Boolean
        Public Function ShouldSerializeamountIncludingTax() As Boolean
            Return amountIncludingTaxSpecified
        End Function
        Public Property netAmount As Decimal
        <JsonIgnore()>
        Public Property netAmountSpecified As Boolean
        Public Function ShouldSerializenetAmount() As Boolean
            Return netAmountSpecified
        End Function
        ''' <summary>
        ''' These three amounts are excluded from JSON in both directions; reading JSON leaves them
        ''' at their defaults.
        ''' </summary>
        <JsonIgnore()>
        Public Property invoiceDiscountAllocation As Decimal
        <JsonIgnore()>
        Public Property netTaxAmount As Decimal
        <JsonIgnore()>
        Public Property netAmountIncludingTax As Decimal
        ''' <summary>
        ''' The date is held as text and passed through unchanged, so its format is whatever the
        ''' caller assigns.
        ''' </summary>
        Public Property shipmentDate As String
        <JsonIgnore()>
        Public Property shipmentDateSpecified As Boolean
        Public Function ShouldSerializeshipmentDate() As Boolean
            Return shipmentDateSpecified
        End Function
        Public Property locationCode As String
        <JsonIgnore()>
        Public Property locationCodeSpecified As Boolean
        Public Function ShouldSerializelocationCode() As Boolean
            Return locationCodeSpecified
        End Function
        Public Property haShipToCodeVEL As String
        <JsonIgnore()>
        Public Property haShipToCodeVELSpecified As Boolean
        Public Function ShouldSerializehaShipToCodeVEL() As Boolean
            Return haShipToCodeVELSpecified
        End Function
        Public Property haShipToSubCodeVEL As String
        <JsonIgnore()>
        Public Property haShipToSubCodeVELSpecified As Boolean
        Public Function ShouldSerializehaShipToSubCodeVEL() As Boolean
            Return haShipToSubCodeVELSpecified
        End Function
        Public Property haShipmentMethodCodeVEL As String
        <JsonIgnore()>
        Public Property haShipmentMethodCodeVELSpecified As Boolean
        Public Function ShouldSerializehaShipmentMethodCodeVEL() As Boolean
            Return haShipmentMethodCodeVELSpecified
        End Function
        ''' <summary>
        ''' An unset line number serializes only if its flag is True, in which case it is written as
        ''' 0.
        ''' </summary>
        Public Property haLineNoVEL As Integer
        <JsonIgnore()>
        Public Property haLineNoVELSpecified As Boolean
        Public Function ShouldSerializehaLineNoVEL() As Boolean
            Return haLineNoVELSpecified
        End Function
    End Class
End Module
End Namespace
