' Defines records that Newtonsoft.Json converts to and from JSON: a settings record that writes
' only the members a caller has marked, and customer and item records made of flat values plus
' nested objects and lists. Each property is a plain get and set over a private backing field,
' with no validation or conversion, so whatever the serializer or the caller supplies is stored
' unchanged. SyncSettings pairs each data property with a Boolean flag hidden from JSON and a
' ShouldSerialize method that Json.NET consults, so a caller must set both the value and its flag
' for that member to appear in the output. Customer and Item have no such hooks, so which of their
' members are written, and how nulls are handled, depends on the serializer settings of the
' calling code. The classes are declared inside a module, so VB lets them be named without the
' ApiRecords prefix wherever App.Strings is in scope.
Imports Newtonsoft.Json


Namespace App.Strings
Partial Module ApiRecords
    ''' <summary>
    ''' Lets a caller choose exactly which of its four values go into the JSON: a member is written
    ''' only while its Specified flag is True. For example, set displayName = "North" and
    ''' displayNameSpecified = True and leave the rest untouched, and Json.NET writes an object
    ''' containing only displayName. Setting displayName without the flag writes nothing for it.
    ''' </summary>
    Public Class SyncSettings
        ''' <summary>
        ''' Guid is a value type and is never Nothing, so idSpecified, not the value itself, decides
        ''' whether an id is written.
        ''' </summary>
        Property id As Guid
            Get
                Return Me._id
            End Get
            Set(value As Guid)
                Me._id = value
            End Set
        End Property

        ''' <summary>
        ''' JsonIgnore keeps the flag itself out of the JSON; its only job is to steer
        ''' ShouldSerializeid.
        ''' </summary>
        <JsonIgnore>
        Public Property idSpecified As Boolean
            Get
                Return Me._idSpecified
            End Get
            Set(value As Boolean)
                Me._idSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Json.NET finds this method by its name, ShouldSerialize plus the property name, and
        ''' skips id when it returns False. Renaming id or this method breaks the link without any
        ''' error, and id would then be written whatever the flag says.
        ''' </summary>
        Public Function ShouldSerializeid() As Boolean
            Return Me.idSpecified
        End Function

        ''' <summary>
        ''' Only the flag gates this member; the string's content is not checked here, so an empty
        ''' string is written just like any other text once displayNameSpecified is True.
        ''' </summary>
        Property displayName As String
            Get
                Return Me._displayName
            End Get
            Set(value As String)
                Me._displayName = value
            End Set
        End Property

        ''' <summary>
        ''' Hidden from JSON for the same reason as idSpecified; it only feeds
        ''' ShouldSerializedisplayName.
        ''' </summary>
        <JsonIgnore>
        Public Property displayNameSpecified As Boolean
            Get
                Return Me._displayNameSpecified
            End Get
            Set(value As Boolean)
                Me._displayNameSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Consulted by Json.NET during writing only. Reading JSON into the object does not go
        ''' through this method.
        ''' </summary>
        Public Function ShouldSerializedisplayName() As Boolean
            Return Me.displayNameSpecified
        End Function

        ''' <summary>
        ''' Text stored as given; nothing here parses or checks it before it is sent.
        ''' </summary>
        Property haSyncUserVEL As String
            Get
                Return Me._haSyncUserVEL
            End Get
            Set(value As String)
                Me._haSyncUserVEL = value
            End Set
        End Property

        ''' <summary>
        ''' Must be set True after haSyncUserVEL is assigned, or the value stays out of the output.
        ''' </summary>
        <JsonIgnore>
        Public Property haSyncUserVELSpecified As Boolean
            Get
                Return Me._haSyncUserVELSpecified
            End Get
            Set(value As Boolean)
                Me._haSyncUserVELSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Same name-based hook as ShouldSerializeid; the suffix has to match the property name
        ''' exactly.
        ''' </summary>
        Public Function ShouldSerializehaSyncUserVEL() As Boolean
            Return Me.haSyncUserVELSpecified
        End Function

        ''' <summary>
        ''' Held as String, so any text, numeric or not, goes out as a JSON string; no day-count
        ''' check happens here.
        ''' </summary>
        Property haRemovalDaysVEL As String
            Get
                Return Me._haRemovalDaysVEL
            End Get
            Set(value As String)
                Me._haRemovalDaysVEL = value
            End Set
        End Property

        ''' <summary>
        ''' Flag for haRemovalDaysVEL; like the other flags it starts False on a new instance.
        ''' </summary>
        <JsonIgnore>
        Public Property haRemovalDaysVELSpecified As Boolean
            Get
                Return Me._haRemovalDaysVELSpecified
            End Get
            Set(value As Boolean)
                Me._haRemovalDaysVELSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the flag alone, so a Nothing value with the flag True is still handed to the
        ''' serializer, which then applies its own null handling.
        ''' </summary>
        Public Function ShouldSerializehaRemovalDaysVEL() As Boolean
            Return Me.haRemovalDaysVELSpecified
        End Function

        ''' <summary>
        ''' Clears all four flags, so the next serialization writes an empty object. The stored
        ''' values are kept, so setting a flag True again brings the old value back into the output.
        ''' A new instance already has every flag False, because Boolean fields default to False;
        ''' this call matters when an instance is reused.
        ''' </summary>
        Public Sub Initialize()
            idSpecified = False
            displayNameSpecified = False
            haSyncUserVELSpecified = False
            haRemovalDaysVELSpecified = False
        End Sub

        ''' <summary>
        ''' Backing fields for the properties above. Because the Specified fields start False,
        ''' nothing is written until a caller sets a flag.
        ''' </summary>
        Private _id As Guid
        Private _idSpecified As Boolean
        Private _displayName As String
        Private _displayNameSpecified As Boolean
        Private _haSyncUserVEL As String
        Private _haSyncUserVELSpecified As Boolean
        Private _haRemovalDaysVEL As String
        Private _haRemovalDaysVELSpecified As Boolean
    End Class
    ''' <summary>
    ''' Customer record with address, money, tax, discount and contact fields, plus a nested payment
    ''' term and a list of contacts. Unlike SyncSettings it has no Specified gating, so every member
    ''' is offered to the serializer.
    ''' </summary>
    Public Class Customer

        ''' <summary>
        ''' Plain string key; nothing here enforces a format or uniqueness.
        ''' </summary>
        Property number As String
            Get
                Return Me._number
            End Get
            Set(value As String)
                Me._number = value
            End Set
        End Property

        Property displayName As String
            Get
                Return Me._displayName
            End Get
            Set(value As String)
                Me._displayName = value
            End Set
        End Property

        Property addressLine1 As String
            Get
                Return Me._addressLine1
            End Get
            Set(value As String)
                Me._addressLine1 = value
            End Set
        End Property

        Property addressLine2 As String
            Get
                Return Me._addressLine2
            End Get
            Set(value As String)
                Me._addressLine2 = value
            End Set
        End Property

        Property city As String
            Get
                Return Me._city
            End Get
            Set(value As String)
                Me._city = value
            End Set
        End Property

        Property state As String
            Get
                Return Me._state
            End Get
            Set(value As String)
                Me._state = value
            End Set
        End Property

        Property country As String
            Get
                Return Me._country
            End Get
            Set(value As String)
                Me._country = value
            End Set
        End Property

        Property postalCode As String
            Get
                Return Me._postalCode
            End Get
            Set(value As String)
                Me._postalCode = value
            End Set
        End Property

        Property phoneNumber As String
            Get
                Return Me._phoneNumber
            End Get
            Set(value As String)
                Me._phoneNumber = value
            End Set
        End Property

        Property email As String
            Get
                Return Me._email
            End Get
            Set(value As String)
                Me._email = value
            End Set
        End Property

        Property website As String
            Get
                Return Me._website
            End Get
            Set(value As String)
                Me._website = value
            End Set
        End Property

        Property salespersonCode As String
            Get
                Return Me._salespersonCode
            End Get
            Set(value As String)
                Me._salespersonCode = value
            End Set
        End Property

        ''' <summary>
        ''' Decimal cannot be Nothing, so a balance missing from incoming JSON leaves 0 here, which
        ''' looks the same as a real zero balance.
        ''' </summary>
        Property balanceDue As Decimal
            Get
                Return Me._balanceDue
            End Get
            Set(value As Decimal)
                Me._balanceDue = value
            End Set
        End Property

        ''' <summary>
        ''' Stored independently of balanceDue; nothing here compares the two.
        ''' </summary>
        Property creditLimit As Decimal
            Get
                Return Me._creditLimit
            End Get
            Set(value As Decimal)
                Me._creditLimit = value
            End Set
        End Property

        ''' <summary>
        ''' If the JSON omits this member it reads as False, which cannot be told apart from an
        ''' explicit False.
        ''' </summary>
        Property taxLiable As Boolean
            Get
                Return Me._taxLiable
            End Get
            Set(value As Boolean)
                Me._taxLiable = value
            End Set
        End Property

        Property currencyCode As String
            Get
                Return Me._currencyCode
            End Get
            Set(value As String)
                Me._currencyCode = value
            End Set
        End Property

        ''' <summary>
        ''' Held as text here, whereas Item.blocked is a Boolean, so code that compares the two must
        ''' convert between them.
        ''' </summary>
        Property blocked As String
            Get
                Return _blocked
            End Get
            Set(value As String)
                _blocked = value
            End Set
        End Property

        ''' <summary>
        ''' VB's Date is the same type as DateTime used in Item. A missing value leaves the default
        ''' Date value rather than Nothing.
        ''' </summary>
        Property lastModifiedDateTime As Date
            Get
                Return _lastModifiedDateTime
            End Get
            Set(value As Date)
                _lastModifiedDateTime = value
            End Set
        End Property

        Property customerPriceGroup As String
            Get
                Return _customerPriceGroup
            End Get
            Set(value As String)
                _customerPriceGroup = value
            End Set
        End Property

        Property faxNo As String
            Get
                Return _faxNo
            End Get
            Set(value As String)
                _faxNo = value
            End Set
        End Property

        Property taxAreaCode As String
            Get
                Return _taxAreaCode
            End Get
            Set(value As String)
                _taxAreaCode = value
            End Set
        End Property

        Property locationCode As String
            Get
                Return _locationCode
            End Get
            Set(value As String)
                _locationCode = value
            End Set
        End Property

        Property billtoCustomerNo As String
            Get
                Return _billtoCustomerNo
            End Get
            Set(value As String)
                _billtoCustomerNo = value
            End Set
        End Property

        Property customerDiscGroup As String
            Get
                Return _customerDiscGroup
            End Get
            Set(value As String)
                _customerDiscGroup = value
            End Set
        End Property

        Property allowLineDisc As Boolean
            Get
                Return _allowLineDisc
            End Get
            Set(value As Boolean)
                _allowLineDisc = value
            End Set
        End Property

        Property shippingAgentCode As String
            Get
                Return _shippingAgentCode
            End Get
            Set(value As String)
                _shippingAgentCode = value
            End Set
        End Property

        ''' <summary>
        ''' Boolean stored as received and defaulting to False when absent.
        ''' </summary>
        Property haPrintDiscountVEL As Boolean
            Get
                Return _haPrintDiscountVEL
            End Get
            Set(value As Boolean)
                _haPrintDiscountVEL = value
            End Set
        End Property

        ''' <summary>
        ''' Nested object held by reference. It stays Nothing unless it is assigned or present in
        ''' the incoming JSON, so callers must check it before reading its members.
        ''' </summary>
        Property paymentTerm As ApiRecords.PaymentTerm
            Get
                Return _paymentTerm
            End Get
            Set(value As ApiRecords.PaymentTerm)
                _paymentTerm = value
            End Set
        End Property

        ''' <summary>
        ''' The setter keeps the caller's list reference, so later changes to that list are visible
        ''' through this property. The field starts as Nothing, not as an empty list, so null-check
        ''' it before iterating.
        ''' </summary>
        Property contactsInformation As List(Of Contact)
            Get
                Return _contactsInformation
            End Get
            Set(value As List(Of Contact))
                _contactsInformation = value
            End Set
        End Property

        ''' <summary>
        ''' Single contact string, separate from contactsInformation; nothing keeps the two in step.
        ''' </summary>
        Property contact As String
            Get
                Return _contact
            End Get
            Set(value As String)
                _contact = value
            End Set
        End Property

        Property otherPhone As String
            Get
                Return _otherPhone
            End Get
            Set(value As String)
                _otherPhone = value
            End Set
        End Property

        ''' <summary>
        ''' Second email kept apart from email; neither is checked for format.
        ''' </summary>
        Property email2 As String
            Get
                Return _email2
            End Get
            Set(value As String)
                _email2 = value
            End Set
        End Property

        Property taxID As String
            Get
                Return _taxID
            End Get
            Set(value As String)
                _taxID = value
            End Set
        End Property

        ''' <summary>
        ''' Stored exactly as received with no range check, so negative values or values above 100
        ''' pass through unchanged.
        ''' </summary>
        Property customerDiscountPerc As Decimal
            Get
                Return _customerDiscountPerc
            End Get
            Set(value As Decimal)
                _customerDiscountPerc = value
            End Set
        End Property

        Property defaultValueOfInclInShopify As String
            Get
                Return _defaultValueOfInclInShopify
            End Get
            Set(value As String)
                _defaultValueOfInclInShopify = value
            End Set
        End Property

        Property paymentMethod As String
            Get
                Return _paymentMethod
            End Get
            Set(value As String)
                _paymentMethod = value
            End Set
        End Property

        Property shipmentMethod As String
            Get
                Return _shipmentMethod
            End Get
            Set(value As String)
                _shipmentMethod = value
            End Set
        End Property

        ''' <summary>
        ''' Flag stored as given; no amounts in this record are recalculated when it changes.
        ''' </summary>
        Property pricesIncludingVAT As Boolean
            Get
                Return _pricesIncludingVAT
            End Get
            Set(value As Boolean)
                _pricesIncludingVAT = value
            End Set
        End Property

        ''' <summary>
        ''' Backing fields, one per property. Reference-typed fields start as Nothing and
        ''' value-typed ones at their defaults until set.
        ''' </summary>
        Private _number As String
        Private _displayName As String
        Private _addressLine1 As String
        Private _addressLine2 As String
        Private _city As String
        Private _state As String
        Private _country As String
        Private _postalCode As String
        Private _phoneNumber As String
        Private _email As String
        Private _website As String
        Private _salespersonCode As String
        Private _balanceDue As Decimal
        Private _creditLimit As Decimal
        Private _taxLiable As Boolean
        Private _currencyCode As String
        Private _blocked As String
        Private _lastModifiedDateTime As Date
        Private _customerPriceGroup As String
        Private _faxNo As String
        Private _taxAreaCode As String
        Private _locationCode As String
        Private _billtoCustomerNo As String
        Private _customerDiscGroup As String
        Private _allowLineDisc As Boolean
        Private _shippingAgentCode As String
        Private _haPrintDiscountVEL As Boolean
        Private _paymentTerm As ApiRecords.PaymentTerm
        Private _contactsInformation As List(Of Contact)
        Private _contact As String
        Private _otherPhone As String
        Private _email2 As String
        Private _taxID As String
        Private _customerDiscountPerc As Decimal
        Private _defaultValueOfInclInShopify As String
        Private _paymentMethod As String
        Private _shipmentMethod As String
        Private _pricesIncludingVAT As Boolean
    End Class
    ''' <summary>
    ''' Item record holding identifiers paired with codes for category, tax group, base unit of
    ''' measure and posting groups, plus prices, cost and stock figures, and nested lists for
    ''' variants, brands, units of measure and stockkeeping units. As in Customer, all members are
    ''' offered to the serializer with no gating.
    ''' </summary>
    Public Class Item

        ''' <summary>
        ''' Guid with no Specified flag, so it is always present on output, even when never
        ''' assigned.
        ''' </summary>
        Property id As Guid
            Get
                Return Me._id
            End Get
            Set(value As Guid)
                Me._id = value
            End Set
        End Property

        Property number As String
            Get
                Return Me._number
            End Get
            Set(value As String)
                Me._number = value
            End Set
        End Property

        Property displayName As String
            Get
                Return Me._displayName
            End Get
            Set(value As String)
                Me._displayName = value
            End Set
        End Property

        Property type As String
            Get
                Return Me._type
            End Get
            Set(value As String)
                Me._type = value
            End Set
        End Property

        ''' <summary>
        ''' The category id and its code and description are separate properties that nothing keeps
        ''' consistent; changing one leaves the others as they were.
        ''' </summary>
        Property itemCategoryId As Guid
            Get
                Return Me._itemCategoryId
            End Get
            Set(value As Guid)
                Me._itemCategoryId = value
            End Set
        End Property

        Property itemCategoryCode As String
            Get
                Return Me._itemCategoryCode
            End Get
            Set(value As String)
                Me._itemCategoryCode = value
            End Set
        End Property

        Property itemCategoryDescription As String
            Get
                Return Me._itemCategoryDescription
            End Get
            Set(value As String)
                Me._itemCategoryDescription = value
            End Set
        End Property

        ''' <summary>
        ''' Boolean here, unlike the String blocked in Customer; it is independent of salesBlocked.
        ''' </summary>
        Property blocked As Boolean
            Get
                Return Me._blocked
            End Get
            Set(value As Boolean)
                Me._blocked = value
            End Set
        End Property

        Property gtin As String
            Get
                Return Me._gtin
            End Get
            Set(value As String)
                Me._gtin = value
            End Set
        End Property

        ''' <summary>
        ''' Decimal that keeps fractional quantities; it defaults to 0 when absent from the JSON.
        ''' </summary>
        Property inventory As Decimal
            Get
                Return Me._inventory
            End Get
            Set(value As Decimal)
                Me._inventory = value
            End Set
        End Property

        ''' <summary>
        ''' Whether this price includes tax is carried only by priceIncludesTax; nothing here
        ''' adjusts the price when that flag changes.
        ''' </summary>
        Property unitPrice As Decimal
            Get
                Return Me._unitPrice
            End Get
            Set(value As Decimal)
                Me._unitPrice = value
            End Set
        End Property

        Property priceIncludesTax As Boolean
            Get
                Return Me._priceIncludesTax
            End Get
            Set(value As Boolean)
                Me._priceIncludesTax = value
            End Set
        End Property

        Property unitCost As Decimal
            Get
                Return Me._unitCost
            End Get
            Set(value As Decimal)
                Me._unitCost = value
            End Set
        End Property

        ''' <summary>
        ''' Id and code pair, like the category: both must be set to keep them in agreement.
        ''' </summary>
        Property taxGroupId As Guid
            Get
                Return Me._taxGroupId
            End Get
            Set(value As Guid)
                Me._taxGroupId = value
            End Set
        End Property

        Property taxGroupCode As String
            Get
                Return Me._taxGroupCode
            End Get
            Set(value As String)
                Me._taxGroupCode = value
            End Set
        End Property

        Property baseUnitOfMeasureId As Guid
            Get
                Return Me._baseUnitOfMeasureId
            End Get
            Set(value As Guid)
                Me._baseUnitOfMeasureId = value
            End Set
        End Property

        Property baseUnitOfMeasureCode As String
            Get
                Return Me._baseUnitOfMeasureCode
            End Get
            Set(value As String)
                Me._baseUnitOfMeasureCode = value
            End Set
        End Property

        Property generalProductPostingGroupId As Guid
            Get
                Return Me._generalProductPostingGroupId
            End Get
            Set(value As Guid)
                Me._generalProductPostingGroupId = value
            End Set
        End Property

        Property generalProductPostingGroupCode As String
            Get
                Return Me._generalProductPostingGroupCode
            End Get
            Set(value As String)
                Me._generalProductPostingGroupCode = value
            End Set
        End Property

        Property inventoryPostingGroupId As Guid
            Get
                Return Me._inventoryPostingGroupId
            End Get
            Set(value As Guid)
                Me._inventoryPostingGroupId = value
            End Set
        End Property

        Property inventoryPostingGroupCode As String
            Get
                Return Me._inventoryPostingGroupCode
            End Get
            Set(value As String)
                Me._inventoryPostingGroupCode = value
            End Set
        End Property

        ''' <summary>
        ''' DateTime that keeps the default value when the JSON omits it.
        ''' </summary>
        Property lastModifiedDateTime As DateTime
            Get
                Return Me._lastModifiedDateTime
            End Get
            Set(value As DateTime)
                Me._lastModifiedDateTime = value
            End Set
        End Property

        ''' <summary>
        ''' Held by reference and Nothing until assigned or filled by deserialization; callers must
        ''' check it before looping.
        ''' </summary>
        Property itemVariants As List(Of ItemDescription)
            Get
                Return Me._itemVariants
            End Get
            Set(value As List(Of ItemDescription))
                Me._itemVariants = value
            End Set
        End Property

        Property salesUnitofMeasure As String
            Get
                Return _salesUnitofMeasure
            End Get
            Set(value As String)
                _salesUnitofMeasure = value
            End Set
        End Property

        Property itemTrackingCode As String
            Get
                Return _itemTrackingCode
            End Get
            Set(value As String)
                _itemTrackingCode = value
            End Set
        End Property

        Property storageTypeVEL As String
            Get
                Return _storageTypeVEL
            End Get
            Set(value As String)
                _storageTypeVEL = value
            End Set
        End Property

        Property haImageFileNameVEL As String
            Get
                Return _haImageFileNameVEL
            End Get
            Set(value As String)
                _haImageFileNameVEL = value
            End Set
        End Property

        Property haSpecDocFileNameVEL As String
            Get
                Return _haSpecDocFileNameVEL
            End Get
            Set(value As String)
                _haSpecDocFileNameVEL = value
            End Set
        End Property

        Property salesOrderRemarkVEL As String
            Get
                Return _salesOrderRemarkVEL
            End Get
            Set(value As String)
                _salesOrderRemarkVEL = value
            End Set
        End Property

        Property searchDescription As String
            Get
                Return _searchDescription
            End Get
            Set(value As String)
                _searchDescription = value
            End Set
        End Property

        ''' <summary>
        ''' Lower-case c, unlike Customer.locationCode. By default Json.NET matches property names
        ''' without regard to case when reading, so incoming locationCode still lands here. When
        ''' writing, the name is used as declared unless the serializer settings change naming.
        ''' </summary>
        Property locationcode As String
            Get
                Return _locationcode
            End Get
            Set(value As String)
                _locationcode = value
            End Set
        End Property

        Property description2 As String
            Get
                Return _description2
            End Get
            Set(value As String)
                _description2 = value
            End Set
        End Property

        Property itemDiscGroup As String
            Get
                Return _itemDiscGroup
            End Get
            Set(value As String)
                _itemDiscGroup = value
            End Set
        End Property

        ''' <summary>
        ''' Single brand string, stored alongside brandName and the brandsVEL list with nothing
        ''' tying them together.
        ''' </summary>
        Property brandVEL As String
            Get
                Return _brandVEL
            End Get
            Set(value As String)
                _brandVEL = value
            End Set
        End Property

        Property brandName As String
            Get
                Return _brandName
            End Get
            Set(value As String)
                _brandName = value
            End Set
        End Property

        Property sizeDescriptionVEL As String
            Get
                Return _sizeDescriptionVEL
            End Get
            Set(value As String)
                _sizeDescriptionVEL = value
            End Set
        End Property

        Property haKDescriptonVEL As String
            Get
                Return _haKDescriptonVEL
            End Get
            Set(value As String)
                _haKDescriptonVEL = value
            End Set
        End Property

        ''' <summary>
        ''' Decimal stored unchanged with no range check on the percentage.
        ''' </summary>
        Property haPDCPercentVEL As Decimal
            Get
                Return _haPDCPercentVEL
            End Get
            Set(value As Decimal)
                _haPDCPercentVEL = value
            End Set
        End Property

        ''' <summary>
        ''' Not compared with unitPrice or unitCost here; any value is accepted.
        ''' </summary>
        Property bottomPriceVEL As Decimal
            Get
                Return _bottomPriceVEL
            End Get
            Set(value As Decimal)
                _bottomPriceVEL = value
            End Set
        End Property


        ''' <summary>
        ''' Separate from blocked; each flag is read and written on its own.
        ''' </summary>
        Property salesBlocked As Boolean
            Get
                Return _salesBlocked
            End Get
            Set(value As Boolean)
                _salesBlocked = value
            End Set
        End Property


        ''' <summary>
        ''' List of nested brand records, Nothing until set; it coexists with the brandVEL and
        ''' brandName strings.
        ''' </summary>
        Property brandsVEL As List(Of Brand)
            Get
                Return _brandsVEL
            End Get
            Set(value As List(Of Brand))
                _brandsVEL = value
            End Set
        End Property


        ''' <summary>
        ''' Nested unit-of-measure entries, Nothing until set; baseUnitOfMeasureCode and
        ''' salesUnitofMeasure are not derived from this list.
        ''' </summary>
        Property itemUnitofMeasuresvel As List(Of ItemUnitMeasure)
            Get
                Return _itemUnitofMeasuresvel
            End Get
            Set(value As List(Of ItemUnitMeasure))
                _itemUnitofMeasuresvel = value
            End Set
        End Property

        ''' <summary>
        ''' Stockkeeping-unit list, held by reference like the other lists, so the record and the
        ''' caller share the same list instance.
        ''' </summary>
        Property stockkeepingUnitsvel As List(Of StockKeepingUnit)
            Get
                Return _stockkeepingUnitsvel
            End Get
            Set(value As List(Of StockKeepingUnit))
                _stockkeepingUnitsvel = value
            End Set
        End Property

        ''' <summary>
        ''' Backing fields, one for each property above, in the same order as the first group of
        ''' properties.
        ''' </summary>
        Private _id As Guid
        Private _number As String
        Private _displayName As String
        Private _type As String
        Private _itemCategoryId As Guid
        Private _itemCategoryCode As String
        Private _itemCategoryDescription As String
        Private _blocked As Boolean
        Private _gtin As String
        Private _inventory As Decimal
        Private _unitPrice As Decimal
        Private _priceIncludesTax As Boolean
        Private _unitCost As Decimal
        Private _taxGroupId As Guid
        Private _taxGroupCode As String
        Private _baseUnitOfMeasureId As Guid
        Private _baseUnitOfMeasureCode As String
        Private _generalProductPostingGroupId As Guid
        Private _generalProductPostingGroupCode As String
        Private _inventoryPostingGroupId As Guid
        Private _inventoryPostingGroupCode As String
        Private _lastModifiedDateTime As DateTime
        ''' <summary>
        ''' List field with no initializer, so it starts as Nothing.
        ''' </summary>
        Private _itemVariants As List(Of ItemDescription)

        ''' <summary>
        ''' Backing fields for the string and number properties that follow itemVariants.
        ''' </summary>
        Private _salesUnitofMeasure As String
        Private _itemTrackingCode As String
        Private _storageTypeVEL As String
        Private _haImageFileNameVEL As String
        Private _haSpecDocFileNameVEL As String
        Private _salesOrderRemarkVEL As String
        Private _searchDescription As String
        Private _locationcode As String
        Private _description2 As String
        Private _itemDiscGroup As String
        Private _brandVEL As String

        Private _brandName As String
        Private _sizeDescriptionVEL As String
        Private _haKDescriptonVEL As String
        Private _haPDCPercentVEL As Decimal
        Private _bottomPriceVEL As Decimal
        Private _salesBlocked As Boolean

        ''' <summary>
        ''' Starts as Nothing, like the other list fields.
        ''' </summary>
        Private _brandsVEL As List(Of Brand)

        ''' <summary>
        ''' Shared by reference with any list passed to the setter.
        ''' </summary>
        Private _itemUnitofMeasuresvel As List(Of ItemUnitMeasure)

        ''' <summary>
        ''' Left as Nothing until assigned or filled by deserialization.
        ''' </summary>
        Private _stockkeepingUnitsvel As List(Of StockKeepingUnit)
    End Class

End Module
End Namespace
