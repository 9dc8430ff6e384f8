Imports System.Data.SqlClient
Imports Newtonsoft.Json

Namespace App.Strings
Partial Friend Module ApiRecords

    'Sales Order
    Partial Public Class SalesOrder
        ''' <summary>
        ''' The Specified flags carry JsonIgnore, so they decide what is written without ever
        ''' appearing in the JSON themselves. Each flag is a Boolean that starts False, so a new
        ''' SalesOrder writes none of the guarded fields until the caller sets their flags.
        ''' </summary>
        <JsonIgnore> Public Property shipmentMethodSpecified As Boolean
        ''' <summary>
        ''' Json.NET finds this method only by the exact name ShouldSerialize followed by the
        ''' property name, and skips the property when it returns False. If either name is changed
        ''' and the other is not, the check is silently lost.
        ''' </summary>
        Public Function ShouldSerializeshipmentMethod() As Boolean
            ' Me is always a SalesOrder here, so the DirectCast inside the condition succeeds.
            ' Keeping the check in the nested class puts every field's rule in one place, and
            ' ShouldSerializeshipmentMethod never needs to change.
            Return SalesOrderSerializationConditions.CanSerializeShipmentMethod(Me)
        End Function
        ''' <summary>
        ''' hadataVEL is a String, so it holds Nothing until assigned. With its flag True and
        ''' Json.NET's default null handling, that is written as "hadataVEL": null rather than being
        ''' left out.
        ''' </summary>
        Public Property hadataVEL As String
        ''' <summary>
        ''' JsonIgnore keeps this flag off the wire. Without it, the flag would be written as its
        ''' own true or false entry beside hadataVEL, and the receiver would see it as a separate
        ''' field.
        ''' </summary>
        <JsonIgnore> Public Property hadataVELSpecified As Boolean
        ''' <summary>
        ''' A False result drops the whole hadataVEL key, name and value, from the output object. It
        ''' does not write an empty value.
        ''' </summary>
        Public Function ShouldSerializehadataVEL() As Boolean
            ' CanSerializeHadataVEL currently only reads hadataVELSpecified. This call is
            ' therefore the point where any further condition on hadataVEL would take effect.
            Return SalesOrderSerializationConditions.CanSerializeHadataVEL(Me)
        End Function
        ''' <summary>
        ''' haFromQuoteNoVEL is sent as the exact text assigned. Nothing in this class trims, checks
        ''' or converts it before Json.NET writes it.
        ''' </summary>
        Public Property haFromQuoteNoVEL As String
        ''' <summary>
        ''' ResetAllSpecified clears this flag, so Initialize drops haFromQuoteNoVEL from the output
        ''' until the flag is set again.
        ''' </summary>
        <JsonIgnore> Public Property haFromQuoteNoVELSpecified As Boolean
        ''' <summary>
        ''' The method name must match haFromQuoteNoVEL letter for letter after ShouldSerialize.
        ''' Otherwise Json.NET ignores the method and always writes the field.
        ''' </summary>
        Public Function ShouldSerializehaFromQuoteNoVEL() As Boolean
            ' Goes through CanSerializeHaFromQuoteNoVEL, which returns the flag through
            ' GetHaFromQuoteNoVELSpecified.
            Return SalesOrderSerializationConditions.CanSerializeHaFromQuoteNoVEL(Me)
        End Function
        ''' <summary>
        ''' A Boolean cannot be Nothing, so the value alone cannot tell "send False" apart from
        ''' "send nothing". The flag makes that choice, so False is sent only when
        ''' haPendingPODVELSpecified is True.
        ''' </summary>
        Public Property haPendingPODVEL As Boolean '[Yes/No]
        ''' <summary>
        ''' Example of the two outcomes: haPendingPODVEL = False with this flag True writes
        ''' "haPendingPODVEL": false. With the flag False, no key is written and the receiver gets
        ''' no value for the field at all.
        ''' </summary>
        <JsonIgnore> Public Property haPendingPODVELSpecified As Boolean
        ''' <summary>
        ''' The method checks only the flag. A haPendingPODVEL of True is therefore left out
        ''' whenever haPendingPODVELSpecified is False.
        ''' </summary>
        Public Function ShouldSerializehaPendingPODVEL() As Boolean
            ' CanSerializeHaPendingPODVEL reads the flag through GetHaPendingPODVELSpecified and
            ' adds no test of the Boolean value.
            Return SalesOrderSerializationConditions.CanSerializeHaPendingPODVEL(Me)
        End Function
        ''' <summary>
        ''' haJobNoVEL is a String guarded by its own flag. Assigning it does not set
        ''' haJobNoVELSpecified, so the flag must be set separately before the value appears in the
        ''' JSON.
        ''' </summary>
        Public Property haJobNoVEL As String
        ''' <summary>
        ''' Cleared by ResetAllSpecified along with every other flag that has a Set function in the
        ''' conditions class.
        ''' </summary>
        <JsonIgnore> Public Property haJobNoVELSpecified As Boolean
        Public Function ShouldSerializehaJobNoVEL() As Boolean
            ' Resolves to GetHaJobNoVELSpecified with no other test, so an empty haJobNoVEL is
            ' still written when the flag is True.
            Return SalesOrderSerializationConditions.CanSerializeHaJobNoVEL(Me)
        End Function
        ''' <summary>
        ''' Visual Basic names are not case-sensitive, so no second member spelled haSyncStampVEL
        ''' can be declared in this class. The JSON key still uses the spelling declared here.
        ''' </summary>
        Public Property haSyncStampVEl As String
        ''' <summary>
        ''' The flag also ends in a lower-case l. It is read through GetHaSyncStampVElSpecified and
        ''' written through SetHaSyncStampVElSpecified.
        ''' </summary>
        <JsonIgnore> Public Property haSyncStampVElSpecified As Boolean
        ''' <summary>
        ''' The method name repeats the lower-case l at the end of haSyncStampVEl. The name match is
        ''' case-sensitive, so the property, its flag and this method must all keep that spelling.
        ''' </summary>
        Public Function ShouldSerializehaSyncStampVEl() As Boolean
            ' Visual Basic would bind this call under any casing. The lower-case l is kept here
            ' only to match the property and flag names that Json.NET compares.
            Return SalesOrderSerializationConditions.CanSerializeHaSyncStampVEl(Me)
        End Function
        ''' <summary>
        ''' haCustomerOrderNoVEL is written as assigned text. The flag below alone decides whether
        ''' the key appears.
        ''' </summary>
        Public Property haCustomerOrderNoVEL As String
        <JsonIgnore> Public Property haCustomerOrderNoVELSpecified As Boolean
        ''' <summary>
        ''' Json.NET calls this once per object while writing. The result is not cached, so a flag
        ''' changed between two serializations takes effect on the second.
        ''' </summary>
        Public Function ShouldSerializehaCustomerOrderNoVEL() As Boolean
            ' CanSerializeHaCustomerOrderNoVEL reads the flag through
            ' GetHaCustomerOrderNoVELSpecified.
            Return SalesOrderSerializationConditions.CanSerializeHaCustomerOrderNoVEL(Me)
        End Function
        ''' <summary>
        ''' omsNo follows the same pattern as the VEL fields: a String value, a JsonIgnore flag and
        ''' a ShouldSerialize method routed through the conditions class.
        ''' </summary>
        Public Property omsNo As String
        <JsonIgnore> Public Property omsNoSpecified As Boolean
        ''' <summary>
        ''' A misspelled method name would not fail to compile. Json.NET would simply stop calling
        ''' it and write omsNo every time.
        ''' </summary>
        Public Function ShouldSerializeomsNo() As Boolean
            ' The only test is GetOmsNoSpecified, so omsNo's content never affects whether it is
            ' sent.
            Return SalesOrderSerializationConditions.CanSerializeOmsNo(Me)
        End Function
        ''' <summary>
        ''' routeVEL and stopVEL have separate flags. Either can be sent without the other; setting
        ''' routeVELSpecified does not turn on stopVEL.
        ''' </summary>
        Public Property routeVEL As String
        <JsonIgnore> Public Property routeVELSpecified As Boolean
        Public Function ShouldSerializerouteVEL() As Boolean
            ' Reads routeVELSpecified through GetRouteVELSpecified and nothing else.
            Return SalesOrderSerializationConditions.CanSerializeRouteVEL(Me)
        End Function
        ''' <summary>
        ''' stopVEL has its own flag, separate from routeVEL. Clearing or setting one leaves the
        ''' other as it was.
        ''' </summary>
        Public Property stopVEL As String
        <JsonIgnore> Public Property stopVELSpecified As Boolean
        Public Function ShouldSerializestopVEL() As Boolean
            ' Reads stopVELSpecified through GetStopVELSpecified and nothing else.
            Return SalesOrderSerializationConditions.CanSerializeStopVEL(Me)
        End Function
        ''' <summary>
        ''' As with every field here, the flag alone decides. An empty or Nothing workDescription is
        ''' still written when its flag is True, and a filled one is left out when its flag is
        ''' False.
        ''' </summary>
        Public Property workDescription As String
        ''' <summary>
        ''' Under Json.NET's default settings, a Nothing workDescription with this flag True appears
        ''' as "workDescription": null. A serializer set to ignore nulls would drop it whatever the
        ''' flag says.
        ''' </summary>
        <JsonIgnore> Public Property workDescriptionSpecified As Boolean
        Public Function ShouldSerializeworkDescription() As Boolean
            ' CanSerializeWorkDescription returns GetWorkDescriptionSpecified unchanged, so the
            ' length and content of the text play no part.
            Return SalesOrderSerializationConditions.CanSerializeWorkDescription(Me)
        End Function
        ''' <summary>
        ''' shipmentDate is a String, not a DateTime. Json.NET therefore writes the assigned text
        ''' verbatim, and no date formatting or time-zone conversion happens here.
        ''' </summary>
        Public Property shipmentDate As String
        ''' <summary>
        ''' Leaving this flag False omits the date. Setting it True with an empty String writes
        ''' "shipmentDate": "" instead.
        ''' </summary>
        <JsonIgnore> Public Property shipmentDateSpecified As Boolean
        Public Function ShouldSerializeshipmentDate() As Boolean
            ' Goes through CanSerializeShipmentDate, the last but two of the CanSerialize
            ' functions, and reads only shipmentDateSpecified.
            Return SalesOrderSerializationConditions.CanSerializeShipmentDate(Me)
        End Function
        ''' <summary>
        ''' shippingAgentCode is a plain String gated by shippingAgentCodeSpecified. This class
        ''' applies no length or format rule to the code.
        ''' </summary>
        Public Property shippingAgentCode As String
        <JsonIgnore> Public Property shippingAgentCodeSpecified As Boolean
        Public Function ShouldSerializeshippingAgentCode() As Boolean
            ' CanSerializeShippingAgentCode reads the flag through GetShippingAgentCodeSpecified.
            Return SalesOrderSerializationConditions.CanSerializeShippingAgentCode(Me)
        End Function
        ''' <summary>
        ''' shipToCode has its own flag, apart from the other shipTo fields. Sending shipToCode does
        ''' not require or enable shipToName or the address lines.
        ''' </summary>
        Public Property shipToCode As String
        <JsonIgnore> Public Property shipToCodeSpecified As Boolean
        Public Function ShouldSerializeshipToCode() As Boolean
            ' Reads shipToCodeSpecified through CanSerializeShipToCode and GetShipToCodeSpecified.
            Return SalesOrderSerializationConditions.CanSerializeShipToCode(Me)
        End Function

        ''' <summary>
        ''' Clears every flag listed in ResetAllSpecified but leaves the property values as they
        ''' are. After this, those fields are left out of the JSON. Setting a flag back to True
        ''' sends whatever value the property still holds, not a fresh default.
        ''' </summary>
        Public Sub Initialize()
            ' Passing Me, a SalesOrder, means each DirectCast in ResetAllSpecified succeeds.
            ' Initialize can clear every flag listed there without raising InvalidCastException.
            SalesOrderSerializationConditions.ResetAllSpecified(Me)
        End Sub

        ''' <summary>
        ''' Every member takes Object and casts it with DirectCast, so c must be a SalesOrder. Any
        ''' other type raises InvalidCastException. Nothing gets past the cast but raises
        ''' NullReferenceException when the flag is read or written.
        ''' </summary>
        Friend Class SalesOrderSerializationConditions
            ''' <summary>
            ''' The Get functions read only the flag and never look at the field's value.
            ''' </summary>
            Friend Shared Function GetIdSpecified(c As Object) As Boolean
                ' The Get functions are the base layer. The Is and CanSerialize functions call
                ' them rather than reading flags directly, so how a flag is read changes in one
                ' place.
                Return DirectCast(c, SalesOrder).idSpecified
            End Function
            Friend Shared Function GetNumberSpecified(c As Object) As Boolean
                ' The parameter is typed Object rather than SalesOrder, so a wrong argument type
                ' is found only when the cast runs, not at compile time.
                Return DirectCast(c, SalesOrder).numberSpecified
            End Function
            Friend Shared Function GetExternalDocumentNumberSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrder).externalDocumentNumberSpecified
            End Function
            Friend Shared Function GetOrderDateSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrder).orderDateSpecified
            End Function
            Friend Shared Function GetPostingDateSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrder).postingDateSpecified
            End Function
            Friend Shared Function GetCustomerNumberSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrder).customerNumberSpecified
            End Function
            Friend Shared Function GetCustomerNameSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrder).customerNameSpecified
            End Function
            Friend Shared Function GetShipToNameSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrder).shipToNameSpecified
            End Function
            Friend Shared Function GetShipToContactSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrder).shipToContactSpecified
            End Function
            Friend Shared Function GetShipToAddressLine1Specified(c As Object) As Boolean
                Return DirectCast(c, SalesOrder).shipToAddressLine1Specified
            End Function
            Friend Shared Function GetShipToAddressLine2Specified(c As Object) As Boolean
                Return DirectCast(c, SalesOrder).shipToAddressLine2Specified
            End Function
            Friend Shared Function GetShipToCitySpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrder).shipToCitySpecified
            End Function
            Friend Shared Function GetShipToCountrySpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrder).shipToCountrySpecified
            End Function
            Friend Shared Function GetShipToStateSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrder).shipToStateSpecified
            End Function
            Friend Shared Function GetShipToPostCodeSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrder).shipToPostCodeSpecified
            End Function
            Friend Shared Function GetCurrencyCodeSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrder).currencyCodeSpecified
            End Function
            Friend Shared Function GetPaymentTermsIdSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrder).paymentTermsIdSpecified
            End Function
            Friend Shared Function GetShipmentMethodIdSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrder).shipmentMethodIdSpecified
            End Function
            Friend Shared Function GetSalespersonSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrder).salespersonSpecified
            End Function
            ''' <summary>
            ''' Returns the flag for lastModifiedDateTime. As with every Get here, the value itself
            ''' is never inspected.
            ''' </summary>
            Friend Shared Function GetLastModifiedDateTimeSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrder).lastModifiedDateTimeSpecified
            End Function
            Friend Shared Function GetEmailSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrder).emailSpecified
            End Function
            ''' <summary>
            ''' The flag name ends in lower-case vel, unlike the upper-case VEL of most fields.
            ''' Visual Basic ignores the difference, but any reflection lookup by name would not.
            ''' </summary>
            Friend Shared Function GetSalesOrderLinesvelSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrder).salesOrderLinesvelSpecified
            End Function
            ''' <summary>
            ''' paymentTermSpecified and paymentTermsIdSpecified are different flags. Reading one
            ''' tells nothing about the other.
            ''' </summary>
            Friend Shared Function GetPaymentTermSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrder).paymentTermSpecified
            End Function
            ''' <summary>
            ''' Read by CanSerializeShipmentMethod. It is separate from shipmentMethodIdSpecified,
            ''' which GetShipmentMethodIdSpecified returns.
            ''' </summary>
            Friend Shared Function GetShipmentMethodSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrder).shipmentMethodSpecified
            End Function
            Friend Shared Function GetHadataVELSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrder).hadataVELSpecified
            End Function
            Friend Shared Function GetHaFromQuoteNoVELSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrder).haFromQuoteNoVELSpecified
            End Function
            Friend Shared Function GetHaPendingPODVELSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrder).haPendingPODVELSpecified
            End Function
            Friend Shared Function GetHaJobNoVELSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrder).haJobNoVELSpecified
            End Function
            Friend Shared Function GetHaSyncStampVElSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrder).haSyncStampVElSpecified
            End Function
            Friend Shared Function GetHaCustomerOrderNoVELSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrder).haCustomerOrderNoVELSpecified
            End Function
            Friend Shared Function GetOmsNoSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrder).omsNoSpecified
            End Function
            Friend Shared Function GetRouteVELSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrder).routeVELSpecified
            End Function
            Friend Shared Function GetStopVELSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrder).stopVELSpecified
            End Function
            Friend Shared Function GetWorkDescriptionSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrder).workDescriptionSpecified
            End Function
            Friend Shared Function GetShipmentDateSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrder).shipmentDateSpecified
            End Function
            Friend Shared Function GetShippingAgentCodeSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrder).shippingAgentCodeSpecified
            End Function
            Friend Shared Function GetShipToCodeSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrder).shipToCodeSpecified
            End Function

            ''' <summary>
            ''' Each Set writes a single flag and touches no other state. Calling it with True on a
            ''' field whose value was never assigned sends that field's default value.
            ''' </summary>
            Friend Shared Sub SetIdSpecified(c As Object, d As Boolean)
                ' Each Set writes d as given. Set(c, True) turns the field on for the next
                ' serialization, and Set(c, False) turns it off without changing the stored value.
                DirectCast(c, SalesOrder).idSpecified = d
            End Sub
            Friend Shared Sub SetNumberSpecified(c As Object, d As Boolean)
                ' Example: SetNumberSpecified(order, True) followed by a serialization writes
                ' number with whatever value it holds at that moment.
                DirectCast(c, SalesOrder).numberSpecified = d
            End Sub
            Friend Shared Sub SetExternalDocumentNumberSpecified(c As Object, d As Boolean)
                DirectCast(c, SalesOrder).externalDocumentNumberSpecified = d
            End Sub
            Friend Shared Sub SetOrderDateSpecified(c As Object, d As Boolean)
                DirectCast(c, SalesOrder).orderDateSpecified = d
            End Sub
            Friend Shared Sub SetPostingDateSpecified(c As Object, d As Boolean)
                DirectCast(c, SalesOrder).postingDateSpecified = d
            End Sub
            Friend Shared Sub SetCustomerNumberSpecified(c As Object, d As Boolean)
                DirectCast(c, SalesOrder).customerNumberSpecified = d
            End Sub
            Friend Shared Sub SetCustomerNameSpecified(c As Object, d As Boolean)
                DirectCast(c, SalesOrder).customerNameSpecified = d
            End Sub
            Friend Shared Sub SetShipToNameSpecified(c As Object, d As Boolean)
                DirectCast(c, SalesOrder).shipToNameSpecified = d
            End Sub
            Friend Shared Sub SetShipToContactSpecified(c As Object, d As Boolean)
                DirectCast(c, SalesOrder).shipToContactSpecified = d
            End Sub
            Friend Shared Sub SetShipToAddressLine1Specified(c As Object, d As Boolean)
                DirectCast(c, SalesOrder).shipToAddressLine1Specified = d
            End Sub
            Friend Shared Sub SetShipToAddressLine2Specified(c As Object, d As Boolean)
                DirectCast(c, SalesOrder).shipToAddressLine2Specified = d
            End Sub
            Friend Shared Sub SetShipToCitySpecified(c As Object, d As Boolean)
                DirectCast(c, SalesOrder).shipToCitySpecified = d
            End Sub
            Friend Shared Sub SetShipToCountrySpecified(c As Object, d As Boolean)
                DirectCast(c, SalesOrder).shipToCountrySpecified = d
            End Sub
            Friend Shared Sub SetShipToStateSpecified(c As Object, d As Boolean)
                DirectCast(c, SalesOrder).shipToStateSpecified = d
            End Sub
            Friend Shared Sub SetShipToPostCodeSpecified(c As Object, d As Boolean)
                DirectCast(c, SalesOrder).shipToPostCodeSpecified = d
            End Sub
            Friend Shared Sub SetCurrencyCodeSpecified(c As Object, d As Boolean)
                ' Only currencyCodeSpecified is written here; no related field is turned on or off
                ' with it.
                DirectCast(c, SalesOrder).currencyCodeSpecified = d
            End Sub
            Friend Shared Sub SetPaymentTermsIdSpecified(c As Object, d As Boolean)
                ' Clears or sets the flag for paymentTermsId only. SetPaymentTermSpecified
                ' controls the separate paymentTerm flag.
                DirectCast(c, SalesOrder).paymentTermsIdSpecified = d
            End Sub
            Friend Shared Sub SetShipmentMethodIdSpecified(c As Object, d As Boolean)
                DirectCast(c, SalesOrder).shipmentMethodIdSpecified = d
            End Sub
            Friend Shared Sub SetSalespersonSpecified(c As Object, d As Boolean)
                DirectCast(c, SalesOrder).salespersonSpecified = d
            End Sub
            Friend Shared Sub SetEmailSpecified(c As Object, d As Boolean)
                DirectCast(c, SalesOrder).emailSpecified = d
            End Sub
            Friend Shared Sub SetPaymentTermSpecified(c As Object, d As Boolean)
                ' Acts on paymentTermSpecified alone. ResetAllSpecified calls both this and
                ' SetPaymentTermsIdSpecified, so Initialize clears both flags.
                DirectCast(c, SalesOrder).paymentTermSpecified = d
            End Sub
            Friend Shared Sub SetShipmentMethodSpecified(c As Object, d As Boolean)
                ' Writes shipmentMethodSpecified, the flag that ShouldSerializeshipmentMethod
                ' reads through CanSerializeShipmentMethod. shipmentMethodIdSpecified is left as
                ' it was.
                DirectCast(c, SalesOrder).shipmentMethodSpecified = d
            End Sub
            Friend Shared Sub SetSalesOrderLinesvelSpecified(c As Object, d As Boolean)
                ' Uses the same lower-case vel spelling as GetSalesOrderLinesvelSpecified.
                DirectCast(c, SalesOrder).salesOrderLinesvelSpecified = d
            End Sub
            Friend Shared Sub SetLastModifiedDateTimeSpecified(c As Object, d As Boolean)
                DirectCast(c, SalesOrder).lastModifiedDateTimeSpecified = d
            End Sub
            Friend Shared Sub SetHaCustomerOrderNoVELSpecified(c As Object, d As Boolean)
                DirectCast(c, SalesOrder).haCustomerOrderNoVELSpecified = d
            End Sub
            Friend Shared Sub SetHaSyncStampVElSpecified(c As Object, d As Boolean)
                ' Keeps the lower-case l spelling shared by the property, its flag and
                ' ShouldSerializehaSyncStampVEl.
                DirectCast(c, SalesOrder).haSyncStampVElSpecified = d
            End Sub
            Friend Shared Sub SetHaJobNoVELSpecified(c As Object, d As Boolean)
                DirectCast(c, SalesOrder).haJobNoVELSpecified = d
            End Sub
            Friend Shared Sub SetHaPendingPODVELSpecified(c As Object, d As Boolean)
                ' Setting this True is the only way in this class to get a False haPendingPODVEL
                ' written to the JSON.
                DirectCast(c, SalesOrder).haPendingPODVELSpecified = d
            End Sub
            Friend Shared Sub SetHaFromQuoteNoVELSpecified(c As Object, d As Boolean)
                DirectCast(c, SalesOrder).haFromQuoteNoVELSpecified = d
            End Sub
            Friend Shared Sub SetHadataVELSpecified(c As Object, d As Boolean)
                DirectCast(c, SalesOrder).hadataVELSpecified = d
            End Sub
            Friend Shared Sub SetOmsNoSpecified(c As Object, d As Boolean)
                DirectCast(c, SalesOrder).omsNoSpecified = d
            End Sub
            Friend Shared Sub SetRouteVELSpecified(c As Object, d As Boolean)
                DirectCast(c, SalesOrder).routeVELSpecified = d
            End Sub
            Friend Shared Sub SetStopVELSpecified(c As Object, d As Boolean)
                DirectCast(c, SalesOrder).stopVELSpecified = d
            End Sub
            Friend Shared Sub SetWorkDescriptionSpecified(c As Object, d As Boolean)
                DirectCast(c, SalesOrder).workDescriptionSpecified = d
            End Sub
            Friend Shared Sub SetShippingAgentCodeSpecified(c As Object, d As Boolean)
                DirectCast(c, SalesOrder).shippingAgentCodeSpecified = d
            End Sub
            Friend Shared Sub SetShipmentDateSpecified(c As Object, d As Boolean)
                DirectCast(c, SalesOrder).shipmentDateSpecified = d
            End Sub
            Friend Shared Sub SetShipToCodeSpecified(c As Object, d As Boolean)
                ' The last Set function. ResetAllSpecified calls it last, clearing
                ' shipToCodeSpecified.
                DirectCast(c, SalesOrder).shipToCodeSpecified = d
            End Sub

            ''' <summary>
            ''' The Is functions add no condition of their own: each returns exactly the matching
            ''' Get result.
            ''' </summary>
            Friend Shared Function IsIdSpecified(c As Object) As Boolean
                ' There are 23 Is functions, one for each Get from GetIdSpecified through
                ' GetPaymentTermSpecified. The other 14 flags are reached through the CanSerialize
                ' functions instead.
                Return GetIdSpecified(c)
            End Function
            Friend Shared Function IsNumberSpecified(c As Object) As Boolean
                ' Returns GetNumberSpecified unchanged, so the two can be used interchangeably.
                Return GetNumberSpecified(c)
            End Function
            Friend Shared Function IsExternalDocumentNumberSpecified(c As Object) As Boolean
                Return GetExternalDocumentNumberSpecified(c)
            End Function
            Friend Shared Function IsOrderDateSpecified(c As Object) As Boolean
                Return GetOrderDateSpecified(c)
            End Function
            Friend Shared Function IsPostingDateSpecified(c As Object) As Boolean
                Return GetPostingDateSpecified(c)
            End Function
            Friend Shared Function IsCustomerNumberSpecified(c As Object) As Boolean
                Return GetCustomerNumberSpecified(c)
            End Function
            Friend Shared Function IsCustomerNameSpecified(c As Object) As Boolean
                Return GetCustomerNameSpecified(c)
            End Function
            Friend Shared Function IsShipToNameSpecified(c As Object) As Boolean
                Return GetShipToNameSpecified(c)
            End Function
            Friend Shared Function IsShipToContactSpecified(c As Object) As Boolean
                Return GetShipToContactSpecified(c)
            End Function
            Friend Shared Function IsShipToAddressLine1Specified(c As Object) As Boolean
                Return GetShipToAddressLine1Specified(c)
            End Function
            Friend Shared Function IsShipToAddressLine2Specified(c As Object) As Boolean
                Return GetShipToAddressLine2Specified(c)
            End Function
            Friend Shared Function IsShipToCitySpecified(c As Object) As Boolean
                Return GetShipToCitySpecified(c)
            End Function
            Friend Shared Function IsShipToCountrySpecified(c As Object) As Boolean
                Return GetShipToCountrySpecified(c)
            End Function
            Friend Shared Function IsShipToStateSpecified(c As Object) As Boolean
                Return GetShipToStateSpecified(c)
            End Function
            Friend Shared Function IsShipToPostCodeSpecified(c As Object) As Boolean
                Return GetShipToPostCodeSpecified(c)
            End Function
            Friend Shared Function IsCurrencyCodeSpecified(c As Object) As Boolean
                Return GetCurrencyCodeSpecified(c)
            End Function
            Friend Shared Function IsPaymentTermsIdSpecified(c As Object) As Boolean
                Return GetPaymentTermsIdSpecified(c)
            End Function
            Friend Shared Function IsShipmentMethodIdSpecified(c As Object) As Boolean
                Return GetShipmentMethodIdSpecified(c)
            End Function
            Friend Shared Function IsSalespersonSpecified(c As Object) As Boolean
                Return GetSalespersonSpecified(c)
            End Function
            Friend Shared Function IsLastModifiedDateTimeSpecified(c As Object) As Boolean
                ' Note the order: this Is function comes before IsEmailSpecified, while in the Get
                ' list GetLastModifiedDateTimeSpecified comes after GetSalespersonSpecified. Each
                ' still calls its own Get.
                Return GetLastModifiedDateTimeSpecified(c)
            End Function
            Friend Shared Function IsEmailSpecified(c As Object) As Boolean
                Return GetEmailSpecified(c)
            End Function
            Friend Shared Function IsSalesOrderLinesvelSpecified(c As Object) As Boolean
                Return GetSalesOrderLinesvelSpecified(c)
            End Function
            Friend Shared Function IsPaymentTermSpecified(c As Object) As Boolean
                ' The last Is function. No Is function exists for shipmentMethod or the VEL fields
                ' that follow.
                Return GetPaymentTermSpecified(c)
            End Function
            ''' <summary>
            ''' The ShouldSerialize methods in SalesOrder call these functions. A condition added
            ''' here changes what is sent without touching the properties. Each one currently
            ''' returns only the matching Get result.
            ''' </summary>
            Friend Shared Function CanSerializeShipmentMethod(c As Object) As Boolean
                ' ShouldSerializeshipmentMethod reaches this function. It tests
                ' shipmentMethodSpecified only, never shipmentMethodIdSpecified, so the two fields
                ' can be sent independently.
                Return GetShipmentMethodSpecified(c)
            End Function
            Friend Shared Function CanSerializeHadataVEL(c As Object) As Boolean
                Return GetHadataVELSpecified(c)
            End Function
            Friend Shared Function CanSerializeHaFromQuoteNoVEL(c As Object) As Boolean
                Return GetHaFromQuoteNoVELSpecified(c)
            End Function
            Friend Shared Function CanSerializeHaPendingPODVEL(c As Object) As Boolean
                ' Any condition that should also look at the haPendingPODVEL value belongs here.
                ' The ShouldSerialize method in SalesOrder would pick it up unchanged.
                Return GetHaPendingPODVELSpecified(c)
            End Function
            Friend Shared Function CanSerializeHaJobNoVEL(c As Object) As Boolean
                Return GetHaJobNoVELSpecified(c)
            End Function
            Friend Shared Function CanSerializeHaSyncStampVEl(c As Object) As Boolean
                ' The function name carries the lower-case l as well. The ShouldSerialize method
                ' calls it by that name.
                Return GetHaSyncStampVElSpecified(c)
            End Function
            Friend Shared Function CanSerializeHaCustomerOrderNoVEL(c As Object) As Boolean
                Return GetHaCustomerOrderNoVELSpecified(c)
            End Function
            Friend Shared Function CanSerializeOmsNo(c As Object) As Boolean
                Return GetOmsNoSpecified(c)
            End Function
            Friend Shared Function CanSerializeRouteVEL(c As Object) As Boolean
                Return GetRouteVELSpecified(c)
            End Function
            Friend Shared Function CanSerializeStopVEL(c As Object) As Boolean
                Return GetStopVELSpecified(c)
            End Function
            Friend Shared Function CanSerializeWorkDescription(c As Object) As Boolean
                ' A rule such as sending workDescription only when it is not empty would be added
                ' here. Today the flag alone decides.
                Return GetWorkDescriptionSpecified(c)
            End Function
            Friend Shared Function CanSerializeShipmentDate(c As Object) As Boolean
                Return GetShipmentDateSpecified(c)
            End Function
            Friend Shared Function CanSerializeShippingAgentCode(c As Object) As Boolean
                Return GetShippingAgentCodeSpecified(c)
            End Function
            Friend Shared Function CanSerializeShipToCode(c As Object) As Boolean
                ' The last CanSerialize function, for shipToCode. It follows the same single-flag
                ' rule as the others.
                Return GetShipToCodeSpecified(c)
            End Function

            ''' <summary>
            ''' A field's flag is cleared on Initialize only if it has a Set call here. A flag left
            ''' out of this list keeps its last value, and its field goes on being sent. The order
            ''' of the calls does not matter, because each call writes one independent flag.
            ''' </summary>
            Friend Shared Sub ResetAllSpecified(c As Object)
                ' The calls cover all 37 Set functions in this class, one call each, so every flag
                ' with a Get function here is cleared.
                SetIdSpecified(c, False)
                SetNumberSpecified(c, False)
                SetExternalDocumentNumberSpecified(c, False)
                SetOrderDateSpecified(c, False)
                SetPostingDateSpecified(c, False)
                SetCustomerNumberSpecified(c, False)
                SetCustomerNameSpecified(c, False)
                SetShipToNameSpecified(c, False)
                SetShipToContactSpecified(c, False)
                SetShipToAddressLine1Specified(c, False)
                SetShipToAddressLine2Specified(c, False)
                SetShipToCitySpecified(c, False)
                SetShipToCountrySpecified(c, False)
                SetShipToStateSpecified(c, False)
                SetShipToPostCodeSpecified(c, False)
                SetCurrencyCodeSpecified(c, False)
                SetPaymentTermsIdSpecified(c, False)
                SetShipmentMethodIdSpecified(c, False)
                SetSalespersonSpecified(c, False)
                SetEmailSpecified(c, False)
                ' Clears paymentTermSpecified. The next call clears shipmentMethodSpecified;
                ' neither depends on the other.
                SetPaymentTermSpecified(c, False)
                SetShipmentMethodSpecified(c, False)
                SetSalesOrderLinesvelSpecified(c, False)
                SetLastModifiedDateTimeSpecified(c, False)
                SetHaCustomerOrderNoVELSpecified(c, False)
                SetHaSyncStampVElSpecified(c, False)
                SetHaJobNoVELSpecified(c, False)
                ' After this runs, a haPendingPODVEL of False is no longer written until
                ' SetHaPendingPODVELSpecified(c, True) is called again.
                SetHaPendingPODVELSpecified(c, False)
                SetHaFromQuoteNoVELSpecified(c, False)
                SetHadataVELSpecified(c, False)
                SetOmsNoSpecified(c, False)
                SetRouteVELSpecified(c, False)
                SetStopVELSpecified(c, False)
                SetWorkDescriptionSpecified(c, False)
                SetShippingAgentCodeSpecified(c, False)
                SetShipmentDateSpecified(c, False)
                ' The last flag cleared. Once this returns, no flag covered by this class is still
                ' True.
                SetShipToCodeSpecified(c, False)
            End Sub
        End Class
    End Class


    'Sales Order Lines
    Partial Public Class SalesOrderLine
        ''' <summary>
        ''' Sales order lines follow the same rule as SalesOrder: each property has a JsonIgnore
        ''' flag and a ShouldSerialize method. The method defers to
        ''' SalesOrderLineSerializationConditions, so the flag, not the value, decides whether the
        ''' field is written.
        ''' </summary>
        Private _unitPriceSpecified As Boolean
        Private _discountAmount As Decimal
        Private _discountAmountSpecified As Boolean
        Private _discountPercent As Decimal
        Private _discountPercentSpecified As Boolean
        Private _amountExcludingTax As Decimal
        Private _taxCode As String
        Private _taxCodeSpecified As Boolean
        Private _taxPercent As Decimal
        Private _totalTaxAmount As Decimal
        Private _invoiceDiscountAllocation As Decimal
        Private _amountIncludingTax As Decimal
        Private _amountIncludingTaxSpecified As Boolean
        Private _netAmount As Decimal
        Private _netAmountSpecified As Boolean
        Private _shipmentDate As String
        Private _shipmentDateSpecified As Boolean
        Private _shippedQuantity As Decimal
        Private _shipQuantity As Decimal
        Private _shipQuantitySpecified As Boolean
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
        ''' A Guid is a value type and cannot be Nothing, so idSpecified is the only way to keep id
        ''' out of the JSON.
        ''' </summary>
        Public Property id As Guid 'RecordID
        ''' <summary>
        ''' The SalesOrderLine flags have no CanSerialize layer. ShouldSerializeid calls
        ''' ReadIdSpecified directly, so a new condition for id would go into that Read function.
        ''' </summary>
        <JsonIgnore> Public Property idSpecified As Boolean
        Public Function ShouldSerializeid() As Boolean
            ' Me is a SalesOrderLine, so the DirectCast in ReadIdSpecified succeeds.
            Return SalesOrderLineSerializationConditions.ReadIdSpecified(Me)
        End Function
        ''' <summary>
        ''' Like id, documentId always holds some Guid value. Whether it is sent depends only on
        ''' documentIdSpecified.
        ''' </summary>
        Public Property documentId As Guid
        ''' <summary>
        ''' Without documentIdSpecified set True, documentId is left out even when a Guid has been
        ''' assigned to it.
        ''' </summary>
        <JsonIgnore> Public Property documentIdSpecified As Boolean
        Public Function ShouldSerializedocumentId() As Boolean
            ' Reads documentIdSpecified through ReadDocumentIdSpecified, with no check of the Guid
            ' value.
            Return SalesOrderLineSerializationConditions.ReadDocumentIdSpecified(Me)
        End Function
        ''' <summary>
        ''' An Integer never lacks a value. With the flag True a sequence of 0 is sent as 0, and
        ''' with the flag False the field is left out entirely.
        ''' </summary>
        Public Property sequence As Integer
        ''' <summary>
        ''' The flag is separate from the value. Assigning sequence = 5 does not set
        ''' sequenceSpecified, so the field stays out until the flag is set.
        ''' </summary>
        <JsonIgnore> Public Property sequenceSpecified As Boolean
        Public Function ShouldSerializesequence() As Boolean
            ' ReadSequenceSpecified returns the flag unchanged.
            Return SalesOrderLineSerializationConditions.ReadSequenceSpecified(Me)
        End Function
        ''' <summary>
        ''' lineType is free text here. This class does not restrict it to any list of values before
        ''' sending.
        ''' </summary>
        Public Property lineType As String
        <JsonIgnore> Public Property lineTypeSpecified As Boolean
        Public Function ShouldSerializelineType() As Boolean
            ' Reads lineTypeSpecified through ReadLineTypeSpecified only.
            Return SalesOrderLineSerializationConditions.ReadLineTypeSpecified(Me)
        End Function
        ''' <summary>
        ''' lineObjectNumber is gated by its own flag, apart from lineType. Either can be sent
        ''' without the other.
        ''' </summary>
        Public Property lineObjectNumber As String
        <JsonIgnore> Public Property lineObjectNumberSpecified As Boolean
        Public Function ShouldSerializelineObjectNumber() As Boolean
            ' Reads lineObjectNumberSpecified through ReadLineObjectNumberSpecified only.
            Return SalesOrderLineSerializationConditions.ReadLineObjectNumberSpecified(Me)
        End Function
        Public Property description As String
        ''' <summary>
        ''' With the flag True and description Nothing, Json.NET's default settings write
        ''' "description": null.
        ''' </summary>
        <JsonIgnore> Public Property descriptionSpecified As Boolean
        Public Function ShouldSerializedescription() As Boolean
            ' Reads descriptionSpecified through ReadDescriptionSpecified only.
            Return SalesOrderLineSerializationConditions.ReadDescriptionSpecified(Me)
        End Function
        Public Property unitOfMeasureCode As String
        ''' <summary>
        ''' unitOfMeasureCode is sent verbatim when this flag is True. No conversion between units
        ''' takes place here.
        ''' </summary>
        <JsonIgnore> Public Property unitOfMeasureCodeSpecified As Boolean
        Public Function ShouldSerializeunitOfMeasureCode() As Boolean
            ' Reads unitOfMeasureCodeSpecified through ReadUnitOfMeasureCodeSpecified only.
            Return SalesOrderLineSerializationConditions.ReadUnitOfMeasureCodeSpecified(Me)
        End Function
        ''' <summary>
        ''' Zero and absent differ in the JSON. For example, quantity 0 with quantitySpecified True
        ''' is written as "quantity": 0, while quantitySpecified False leaves the quantity field out
        ''' whatever the value is.
        ''' </summary>
        Public Property quantity As Decimal
        <JsonIgnore> Public Property quantitySpecified As Boolean
        Public Function ShouldSerializequantity() As Boolean
            ' A quantity of 2.5 with quantitySpecified True is written as "quantity": 2.5. With
            ' the flag False the same value is left out.
            Return SalesOrderLineSerializationConditions.ReadQuantitySpecified(Me)
        End Function
        Public Property unitPrice As Decimal


        ''' <summary>
        ''' Each Read function casts to SalesOrderLine, so passing a SalesOrder raises
        ''' InvalidCastException, even though both classes have flags with names such as
        ''' idSpecified.
        ''' </summary>
        Friend Class SalesOrderLineSerializationConditions
            Friend Shared Function ReadIdSpecified(c As Object) As Boolean
                ' Returns idSpecified as stored. Nothing here ever sets it, so it stays at False
                ' until a caller assigns it.
                Return DirectCast(c, SalesOrderLine).idSpecified
            End Function
            Friend Shared Function ReadDocumentIdSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrderLine).documentIdSpecified
            End Function
            Friend Shared Function ReadSequenceSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrderLine).sequenceSpecified
            End Function
            Friend Shared Function ReadLineTypeSpecified(c As Object) As Boolean
                ' Returns the lineType flag; the text in lineType is not examined.
                Return DirectCast(c, SalesOrderLine).lineTypeSpecified
            End Function
            Friend Shared Function ReadLineObjectNumberSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrderLine).lineObjectNumberSpecified
            End Function
            Friend Shared Function ReadDescriptionSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrderLine).descriptionSpecified
            End Function
            Friend Shared Function ReadUnitOfMeasureCodeSpecified(c As Object) As Boolean
                Return DirectCast(c, SalesOrderLine).unitOfMeasureCodeSpecified
            End Function
            Friend Shared Function ReadQuantitySpecified(c As Object) As Boolean
                ' Returns quantitySpecified. This last Read function, like the others, looks only
                ' at the flag and never at the Decimal value.
                Return DirectCast(c, SalesOrderLine).quantitySpecified
            End Function
        End Class
    End Class

End Module
End Namespace
