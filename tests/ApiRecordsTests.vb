Imports App.Strings
Imports Newtonsoft.Json
Imports Xunit

''' <summary>The JSON rules of the flagged ApiRecords classes that the API documents rest on.</summary>
Public Class ApiRecordsTests
    <Fact>
    Public Sub FlaggedClassWritesOnlyFlaggedFieldsEvenWhenEmpty()
        ' Only haSyncUserVEL has its flag set, so id and displayName are left out of the output
        ' even though they hold values, and haSyncUserVEL is written as null because it was never
        ' assigned.
        Dim settings As New ApiRecords.SyncSettings With {.id = Guid.NewGuid(), .displayName = "X", .haSyncUserVELSpecified = True}
        Assert.Equal("{""haSyncUserVEL"":null}", JsonConvert.SerializeObject(settings))
        ' Setting a flag after construction is enough to bring its field into the output.
        settings.displayNameSpecified = True
        Assert.Equal("{""displayName"":""X"",""haSyncUserVEL"":null}", JsonConvert.SerializeObject(settings))
    End Sub

    <Fact>
    Public Sub ReadingSetsTheFlagsOfFieldsPresentAndWritesThemBack()
        ' The sequence of 0 still sets its flag, so any field present in the JSON counts as
        ' specified, even with a default value.
        Dim line = JsonConvert.DeserializeObject(Of ApiRecords.SalesOrderLine)("{""sequence"":0,""description"":""Box""}")
        Assert.True(line.sequenceSpecified)
        Assert.True(line.descriptionSpecified)
        Assert.False(line.quantitySpecified)
        Assert.Equal("{""sequence"":0,""description"":""Box""}", JsonConvert.SerializeObject(line))
    End Sub

    <Fact>
    Public Sub InitializeClearsTheFlagsAndKeepsTheValues()
        Dim line = JsonConvert.DeserializeObject(Of ApiRecords.SalesOrderLine)("{""quantity"":5,""description"":""Box""}")
        ' Initialize clears every flag, so nothing is written.
        line.Initialize()
        Assert.Equal("{}", JsonConvert.SerializeObject(line))
        line.quantitySpecified = True
        ' The 5 read back is written as 5.0, which shows quantity is held as a non-integer number.
        Assert.Equal("{""quantity"":5.0}", JsonConvert.SerializeObject(line))
        Assert.Equal("Box", line.description)
    End Sub

    <Fact>
    Public Sub SerializationConditionsAnswerTheirOwnersFlagOnly()
        Dim memo As New ApiRecords.SalesCreditMemo With {.numberSpecified = True}
        ' Each check answers one flag of the memo: number is set here, and the flag behind check
        ' 12 is not.
        Assert.True(ApiRecords.SalesCreditMemo.SalesCreditMemoSerializationConditions.RouteSpecifiedCheck01(memo))
        Assert.False(ApiRecords.SalesCreditMemo.SalesCreditMemoSerializationConditions.RouteSpecifiedCheck12(memo))
        ' Each check casts its argument to its owning type, so passing another record type throws
        ' instead of returning false.
        Assert.Throws(Of InvalidCastException)(Function() ApiRecords.SalesCreditMemo.SalesCreditMemoSerializationConditions.RouteSpecifiedCheck01(New ApiRecords.SalesOrderLine))
    End Sub
End Class
