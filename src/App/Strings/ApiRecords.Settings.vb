' Holds data objects for a remote API: a date-range filter, a print-settings record and the
' connection settings that build request URLs. PrintSettings pairs every value with a Boolean
' "Specified" flag, and its ShouldSerialize functions return that flag. Newtonsoft.Json finds
' these functions by name and writes a value only when its flag is True, while the flags
' themselves are kept out of the JSON. ApiConnectionSettings fills some defaults in its
' constructor, and the caller sets the rest before calling getURI. getURI picks a format string by
' the URI type and by which optional parts are empty, then fills it with the stored fields.
Imports System.Xml.Serialization
Imports System.Reflection

Imports System.Windows.Forms

Namespace App.Strings
Partial Module ApiRecords
    Partial Public Class DateRangeFilter

        ''' <summary>
        ''' Has no Specified flag or ShouldSerialize function, unlike the PrintSettings members
        ''' below, so the JSON serializer writes this value whenever the object is serialized.
        ''' </summary>
        Public Property referenceTypeNo() As String
            Get
                Return Me._referenceTypeNo
            End Get
            Set(value As String)
                Me._referenceTypeNo = value
            End Set
        End Property

        ''' <summary>
        ''' Together with endingDate this gives the two ends of the range; neither setter checks
        ''' that startingDate comes before endingDate.
        ''' </summary>
        Public Property startingDate() As Date
            Get
                Return Me._startingDate
            End Get
            Set(value As Date)
                Me._startingDate = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as given; the setter does not check it against startingDate, so a reversed range
        ''' is passed on unchanged.
        ''' </summary>
        Public Property endingDate() As Date
            Get
                Return Me._endingDate
            End Get
            Set(value As Date)
                Me._endingDate = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Each value here has a matching Boolean Specified flag and a ShouldSerialize function.
    ''' Setting a value does not set its flag. For example, assigning printOnInvoice = True while
    ''' printOnInvoiceSpecified is still False leaves printOnInvoice out of the serialized JSON, so
    ''' the caller must set both.
    ''' </summary>
    Public Class PrintSettings

        ''' <summary>
        ''' Guid is a value type, so an unset id reads as Guid.Empty; only _systemIdSpecified shows
        ''' whether it was really given.
        ''' </summary>
        Private _systemId As System.Guid
        Private _systemIdSpecified As Boolean

        Private _code As String

        Private _codeSpecified As Boolean

        Private _comment As String

        Private _commentSpecified As Boolean

        Private _date As String

        Private _dateSpecified As Boolean

        Private _documentLineNo As Integer

        Private _documentLineNoSpecified As Boolean

        Private _documentType As String

        Private _documentTypeSpecified As Boolean

        Private _lineNo As Integer

        Private _lineNoSpecified As Boolean

        Private _no As String

        Private _noSpecified As Boolean

        Private _printOnCreditMemo As Boolean

        Private _printOnCreditMemoSpecified As Boolean

        Private _printOnInvoice As Boolean

        Private _printOnInvoiceSpecified As Boolean

        Private _printOnOrderConfirmation As Boolean

        Private _printOnOrderConfirmationSpecified As Boolean

        Private _printOnPickTicket As Boolean

        Private _printOnPickTicketSpecified As Boolean

        Private _printOnQuote As Boolean

        Private _printOnQuoteSpecified As Boolean

        Private _printOnReturnAuthorization As Boolean

        Private _printOnReturnAuthorizationSpecified As Boolean

        Private _printOnReturnReceipt As Boolean

        Private _printOnReturnReceiptSpecified As Boolean

        Private _printOnShipment As Boolean

        Private _printOnShipmentSpecified As Boolean

        Private _systemCreatedAt As Date

        Private _systemCreatedAtSpecified As Boolean

        Private _systemModifiedAt As Date

        Private _systemModifiedAtSpecified As Boolean

        ''' <summary>
        ''' Sets no values or flags, so every Specified flag starts at the Boolean default of False
        ''' and nothing is serialized until the caller sets flags.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Property systemId() As System.Guid
            Get
                Return Me._systemId
            End Get
            Set(value As System.Guid)
                Me._systemId = value
            End Set
        End Property

        ''' <summary>
        ''' Marked JsonIgnore so the flag controls output without being sent as a field of its own.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore>
        Public Property systemIdSpecified() As Boolean
            Get
                Return Me._systemIdSpecified
            End Get
            Set(value As Boolean)
                Me._systemIdSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Newtonsoft.Json calls a public function named ShouldSerialize followed by the property
        ''' name; when it returns False, the systemId property is skipped.
        ''' </summary>
        Public Function ShouldSerializesystemId() As Boolean
            Return systemIdSpecified
        End Function

        ''' <summary>
        ''' A reference-type value; a Nothing code with codeSpecified True is still passed to the
        ''' serializer, because the flag alone decides whether the value is written.
        ''' </summary>
        Public Property code() As String
            Get
                Return Me._code
            End Get
            Set(value As String)
                Me._code = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property codeSpecified() As Boolean
            Get
                Return Me._codeSpecified
            End Get
            Set(value As Boolean)
                Me._codeSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Returns only the flag and does not look at the code value, so an empty or Nothing code
        ''' is written whenever the flag is True.
        ''' </summary>
        Public Function ShouldSerializecode() As Boolean
            Return codeSpecified
        End Function

        Public Property comment() As String
            Get
                Return Me._comment
            End Get
            Set(value As String)
                Me._comment = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property commentSpecified() As Boolean
            Get
                Return Me._commentSpecified
            End Get
            Set(value As Boolean)
                Me._commentSpecified = value
            End Set
        End Property

        Public Function ShouldSerializecomment() As Boolean
            Return commentSpecified
        End Function

        ''' <summary>
        ''' Bracketed because Date is a Visual Basic keyword. The value is held as a String and
        ''' never parsed, unlike systemCreatedAt and systemModifiedAt, which are typed Date.
        ''' </summary>
        Public Property [date]() As String
            Get
                Return Me._date
            End Get
            Set(value As String)
                Me._date = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property dateSpecified() As Boolean
            Get
                Return Me._dateSpecified
            End Get
            Set(value As Boolean)
                Me._dateSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' The name must stay exactly ShouldSerialize plus "date" for the serializer to find it;
        ''' renaming either the function or the property breaks the pairing silently.
        ''' </summary>
        Public Function ShouldSerializedate() As Boolean
            Return dateSpecified
        End Function

        ''' <summary>
        ''' An Integer cannot be Nothing, so without documentLineNoSpecified an unset line number
        ''' and a real 0 would look the same when serialized.
        ''' </summary>
        Public Property documentLineNo() As Integer
            Get
                Return Me._documentLineNo
            End Get
            Set(value As Integer)
                Me._documentLineNo = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property documentLineNoSpecified() As Boolean
            Get
                Return Me._documentLineNoSpecified
            End Get
            Set(value As Boolean)
                Me._documentLineNoSpecified = value
            End Set
        End Property

        Public Function ShouldSerializedocumentLineNo() As Boolean
            Return documentLineNoSpecified
        End Function

        Public Property documentType() As String
            Get
                Return Me._documentType
            End Get
            Set(value As String)
                Me._documentType = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property documentTypeSpecified() As Boolean
            Get
                Return Me._documentTypeSpecified
            End Get
            Set(value As Boolean)
                Me._documentTypeSpecified = value
            End Set
        End Property

        Public Function ShouldSerializedocumentType() As Boolean
            Return documentTypeSpecified
        End Function

        ''' <summary>
        ''' The same rule applies here: lineNo 0 is written only if lineNoSpecified is True, which
        ''' lets a sender tell an explicit 0 apart from leaving the field out.
        ''' </summary>
        Public Property lineNo() As Integer
            Get
                Return Me._lineNo
            End Get
            Set(value As Integer)
                Me._lineNo = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property lineNoSpecified() As Boolean
            Get
                Return Me._lineNoSpecified
            End Get
            Set(value As Boolean)
                Me._lineNoSpecified = value
            End Set
        End Property

        Public Function ShouldSerializelineNo() As Boolean
            Return lineNoSpecified
        End Function

        Public Property no() As String
            Get
                Return Me._no
            End Get
            Set(value As String)
                Me._no = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property noSpecified() As Boolean
            Get
                Return Me._noSpecified
            End Get
            Set(value As Boolean)
                Me._noSpecified = value
            End Set
        End Property

        Public Function ShouldSerializeno() As Boolean
            Return noSpecified
        End Function

        ''' <summary>
        ''' The printOn flags are Booleans, so an unset value reads as False. The Specified flag
        ''' decides whether False is sent as a value or the field is left out.
        ''' </summary>
        Public Property printOnCreditMemo() As Boolean
            Get
                Return Me._printOnCreditMemo
            End Get
            Set(value As Boolean)
                Me._printOnCreditMemo = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property printOnCreditMemoSpecified() As Boolean
            Get
                Return Me._printOnCreditMemoSpecified
            End Get
            Set(value As Boolean)
                Me._printOnCreditMemoSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Like the other ShouldSerialize functions, it simply returns the paired flag; the
        ''' serializer ignores the printOnCreditMemo value itself when making this choice.
        ''' </summary>
        Public Function ShouldSerializeprintOnCreditMemo() As Boolean
            Return printOnCreditMemoSpecified
        End Function

        Public Property printOnInvoice() As Boolean
            Get
                Return Me._printOnInvoice
            End Get
            Set(value As Boolean)
                Me._printOnInvoice = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property printOnInvoiceSpecified() As Boolean
            Get
                Return Me._printOnInvoiceSpecified
            End Get
            Set(value As Boolean)
                Me._printOnInvoiceSpecified = value
            End Set
        End Property

        Public Function ShouldSerializeprintOnInvoice() As Boolean
            Return printOnInvoiceSpecified
        End Function

        Public Property printOnOrderConfirmation() As Boolean
            Get
                Return Me._printOnOrderConfirmation
            End Get
            Set(value As Boolean)
                Me._printOnOrderConfirmation = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property printOnOrderConfirmationSpecified() As Boolean
            Get
                Return Me._printOnOrderConfirmationSpecified
            End Get
            Set(value As Boolean)
                Me._printOnOrderConfirmationSpecified = value
            End Set
        End Property

        Public Function ShouldSerializeprintOnOrderConfirmation() As Boolean
            Return printOnOrderConfirmationSpecified
        End Function

        Public Property printOnPickTicket() As Boolean
            Get
                Return Me._printOnPickTicket
            End Get
            Set(value As Boolean)
                Me._printOnPickTicket = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property printOnPickTicketSpecified() As Boolean
            Get
                Return Me._printOnPickTicketSpecified
            End Get
            Set(value As Boolean)
                Me._printOnPickTicketSpecified = value
            End Set
        End Property

        Public Function ShouldSerializeprintOnPickTicket() As Boolean
            Return printOnPickTicketSpecified
        End Function

        Public Property printOnQuote() As Boolean
            Get
                Return Me._printOnQuote
            End Get
            Set(value As Boolean)
                Me._printOnQuote = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property printOnQuoteSpecified() As Boolean
            Get
                Return Me._printOnQuoteSpecified
            End Get
            Set(value As Boolean)
                Me._printOnQuoteSpecified = value
            End Set
        End Property

        Public Function ShouldSerializeprintOnQuote() As Boolean
            Return printOnQuoteSpecified
        End Function

        Public Property printOnReturnAuthorization() As Boolean
            Get
                Return Me._printOnReturnAuthorization
            End Get
            Set(value As Boolean)
                Me._printOnReturnAuthorization = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property printOnReturnAuthorizationSpecified() As Boolean
            Get
                Return Me._printOnReturnAuthorizationSpecified
            End Get
            Set(value As Boolean)
                Me._printOnReturnAuthorizationSpecified = value
            End Set
        End Property

        Public Function ShouldSerializeprintOnReturnAuthorization() As Boolean
            Return printOnReturnAuthorizationSpecified
        End Function

        Public Property printOnReturnReceipt() As Boolean
            Get
                Return Me._printOnReturnReceipt
            End Get
            Set(value As Boolean)
                Me._printOnReturnReceipt = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property printOnReturnReceiptSpecified() As Boolean
            Get
                Return Me._printOnReturnReceiptSpecified
            End Get
            Set(value As Boolean)
                Me._printOnReturnReceiptSpecified = value
            End Set
        End Property

        Public Function ShouldSerializeprintOnReturnReceipt() As Boolean
            Return printOnReturnReceiptSpecified
        End Function

        Public Property printOnShipment() As Boolean
            Get
                Return Me._printOnShipment
            End Get
            Set(value As Boolean)
                Me._printOnShipment = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property printOnShipmentSpecified() As Boolean
            Get
                Return Me._printOnShipmentSpecified
            End Get
            Set(value As Boolean)
                Me._printOnShipmentSpecified = value
            End Set
        End Property

        Public Function ShouldSerializeprintOnShipment() As Boolean
            Return printOnShipmentSpecified
        End Function

        ''' <summary>
        ''' An unset Date holds its type's default value. If systemCreatedAtSpecified is False, that
        ''' default is never written, so it cannot reach the output by accident.
        ''' </summary>
        Public Property systemCreatedAt() As Date
            Get
                Return Me._systemCreatedAt
            End Get
            Set(value As Date)
                Me._systemCreatedAt = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property systemCreatedAtSpecified() As Boolean
            Get
                Return Me._systemCreatedAtSpecified
            End Get
            Set(value As Boolean)
                Me._systemCreatedAtSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' The serializer checks this before writing systemCreatedAt; it returns False after
        ''' construction or after Initialize.
        ''' </summary>
        Public Function ShouldSerializesystemCreatedAt() As Boolean
            Return systemCreatedAtSpecified
        End Function

        Public Property systemModifiedAt() As Date
            Get
                Return Me._systemModifiedAt
            End Get
            Set(value As Date)
                Me._systemModifiedAt = value
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property systemModifiedAtSpecified() As Boolean
            Get
                Return Me._systemModifiedAtSpecified
            End Get
            Set(value As Boolean)
                Me._systemModifiedAtSpecified = value
            End Set
        End Property

        Public Function ShouldSerializesystemModifiedAt() As Boolean
            Return systemModifiedAtSpecified
        End Function

        ''' <summary>
        ''' Clears all eighteen Specified flags but leaves the stored values untouched, so the next
        ''' serialization omits every field until the caller sets flags again. Reading a value
        ''' afterward still returns the old data.
        ''' </summary>
        Public Sub Initialize()
            systemIdSpecified = False
            codeSpecified = False
            commentSpecified = False
            dateSpecified = False
            documentLineNoSpecified = False
            documentTypeSpecified = False
            lineNoSpecified = False
            noSpecified = False
            printOnCreditMemoSpecified = False
            printOnInvoiceSpecified = False
            printOnOrderConfirmationSpecified = False
            printOnPickTicketSpecified = False
            printOnQuoteSpecified = False
            printOnReturnAuthorizationSpecified = False
            printOnReturnReceiptSpecified = False
            printOnShipmentSpecified = False
            systemCreatedAtSpecified = False
            systemModifiedAtSpecified = False
        End Sub
    End Class
    ''' <summary>
    ''' ApiConnectionSettings: Api 변수 Checklist 설정관리
    ''' </summary>
    Public Class ApiConnectionSettings

        ''' <summary>
        ''' ClientId, ClientSecret, tenantId, companyId and instanceName get no default in the
        ''' constructor, so they stay Nothing until a caller sets them.
        ''' </summary>
        Private _ClientId As String

        Private _ClientSecret As String

        ''' <summary>
        ''' tenantId is the first argument in every format call in getURI, so every URI it builds
        ''' depends on it.
        ''' </summary>
        Private _tenantId As String

        Private _companyId As String

        Private _apiPublisher As String

        ''' <summary>
        ''' An empty apiGroup picks the shorter URI format in getURI; any non-empty value adds a
        ''' group argument.
        ''' </summary>
        Private _apiGroup As String

        Private _apiVersion As String

        ''' <summary>
        ''' An empty apiEndpoint makes getURI use the format without a company or endpoint; a
        ''' non-empty value adds both companyId and the endpoint.
        ''' </summary>
        Private _apiEndpoint As String

        Private _instanceName As String

        Private _apiScope As String

        ''' <summary>
        ''' Gives defaults only to the parts that getURI reads whatever the branch. apiGroup and
        ''' apiEndpoint start empty, so a fresh instance that is not changed takes the shortest
        ''' non-special branch in getURI.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            apiPublisher = StringTable.DecodeStringAt27626Len6()
            ' Set to "" rather than left as Nothing, to match the empty-string checks in getURI.
            ' The Visual Basic = operator also treats Nothing as equal to "".
            apiGroup = ""
            apiVersion = StringTable.DecodeStringAt27692Len8()
            apiEndpoint = ""
            ' apiScope is set here but never read by getURI; it is kept for whatever code requests
            ' the token or calls the API.
            apiScope = StringTable.DecodeStringAt41628Len98()
        End Sub

        Public Property ClientId() As String
            Get
                Return Me._ClientId
            End Get
            Set(value As String)
                Me._ClientId = value
            End Set
        End Property

        Public Property ClientSecret() As String
            Get
                Return Me._ClientSecret
            End Get
            Set(value As String)
                Me._ClientSecret = value
            End Set
        End Property

        Public Property tenantId() As String
            Get
                Return Me._tenantId
            End Get
            Set(value As String)
                Me._tenantId = value
            End Set
        End Property

        Public Property companyId() As String
            Get
                Return Me._companyId
            End Get
            Set(value As String)
                Me._companyId = value
            End Set
        End Property

        Public Property apiPublisher() As String
            Get
                Return Me._apiPublisher
            End Get
            Set(value As String)
                Me._apiPublisher = value
            End Set
        End Property

        Public Property apiGroup() As String
            Get
                Return Me._apiGroup
            End Get
            Set(value As String)
                Me._apiGroup = value
            End Set
        End Property

        Public Property apiVersion() As String
            Get
                Return Me._apiVersion
            End Get
            Set(value As String)
                Me._apiVersion = value
            End Set
        End Property

        Public Property apiEndpoint() As String
            Get
                Return Me._apiEndpoint
            End Get
            Set(value As String)
                Me._apiEndpoint = value
            End Set
        End Property

        Public Property instanceName() As String
            Get
                Return Me._instanceName
            End Get
            Set(value As String)
                Me._instanceName = value
            End Set
        End Property

        Public Property apiScope() As String
            Get
                Return Me._apiScope
            End Get
            Set(value As String)
                Me._apiScope = value
            End Set
        End Property
        ''' <summary>io의 타입에 따른 uri 조합</summary>
        Public Function getURI(uriType As String) As String
            ' Every branch below assigns this, so the starting empty value is always replaced with
            ' a formatted string.
            Dim urlString As String = ""

            ' Select Case compares strings with Visual Basic equality. Any uriType that does not
            ' match the single special case, including Nothing or "", goes to Case Else.
            Select Case uriType
                Case StringTable.DecodeStringAt38730Len10()
                    ' The special case passes only tenantId and apiVersion, as arguments 0 and 1.
                    ' The publisher, company, endpoint and instance name are ignored for this URI
                    ' type.
                    urlString = String.Format(StringTable.DecodeStringAt38632Len108(), tenantId, apiVersion)
                Case Else
                    ' Because Visual Basic treats Nothing as equal to "", an apiEndpoint of
                    ' Nothing also takes this branch. Four arguments are passed in the order
                    ' tenantId, apiPublisher, apiVersion, instanceName, and companyId is left out.
                    If apiEndpoint = "" Then
                        urlString = String.Format(StringTable.DecodeStringAt35488Len142(), tenantId, apiPublisher, apiVersion, instanceName)
                    ElseIf apiGroup = "" Then
                        ' Reached when an endpoint is set but apiGroup is empty. For example, with
                        ' apiEndpoint "items" and apiGroup "", six arguments are passed as indexes
                        ' 0 to 5: tenantId, apiPublisher, apiVersion, companyId, "items",
                        ' instanceName.
                        urlString = String.Format(StringTable.DecodeStringAt32078Len160(), tenantId, apiPublisher, apiVersion, companyId, apiEndpoint, instanceName)
                    Else
                        ' With both group and endpoint set, seven arguments are passed and
                        ' apiGroup goes in at index 2, which moves apiVersion to 3, companyId to
                        ' 4, apiEndpoint to 5 and instanceName to 6. The placeholder indexes in
                        ' each format string must match its own argument order, or String.Format
                        ' throws a FormatException.
                        urlString = String.Format(StringTable.DecodeStringAt27610Len168(), tenantId, apiPublisher, apiGroup, apiVersion, companyId, apiEndpoint, instanceName)
                    End If
            End Select

            ' Any field still Nothing at this point is formatted as an empty string by
            ' String.Format, so a missing tenantId or companyId leaves an empty piece in the URL
            ' and raises no error.
            Return urlString
        End Function

    End Class

End Module
End Namespace
