Imports SellaVik
Imports Xunit

Public Class UtilsTests
    <Fact>
    Public Sub DecodeXorsEachCharWithTheLengthAndUndoesItself()
        ' With length 2, 'A' (0x41) XOR 2 gives 'C' (0x43), and 'B' (0x42) XOR 2 gives '@' (0x40).
        Assert.Equal("C@", Utils.Decode("AB".ToCharArray()))
        ' Decoding twice gives back the input, because the length, and so the XOR value, stays the
        ' same.
        Assert.Equal("secret", Utils.Decode(Utils.Decode("secret".ToCharArray()).ToCharArray()))
    End Sub
End Class

''' <summary>The document checks (InsertDocs' attempt limit, Utils.NoLines), when the database cannot answer.</summary>
Public Class DocumentCheckTests
    <Fact>
    Public Sub FailedLookupsSkipTheDocument()
        ' With Nothing as the last argument no lookup can succeed, and both checks answer True,
        ' which skips the document.
        Assert.True(Utils.AttemptLimitReached("D1", "user", Nothing))
        Assert.True(Utils.NoLines("D1", "Order", "user", "HandDocHeader", Nothing))
    End Sub

    <Fact>
    Public Sub DecryptRefusesWhatItCannotRead()
        ' Each output starts as "x", so the test can see that Decrypt cleared it.
        Dim data As String = "x", machineId As String = "x", expires As String = "x"
        ' An input it cannot read makes Decrypt return False.
        Assert.False(Utils.Decrypt("bm90IGEgbGljZW5jZQ==", data, machineId, expires))
        Assert.Equal("", data & machineId & expires)
    End Sub
End Class

Public Class DocumentBodyTests
    <Fact>
    Public Sub NullColumnsAreNotSent()
        Dim docs As New DataTable, lines As New DataTable
        For Each c In {"DocNo", "UserName", "DocType", "CustomerNo", "ExternalDocNo", "DocDate"} : docs.Columns.Add(c) : Next
        For Each c In {"LineNumber", "ItemNo", "UnitOfMeasure", "Quantity", "UnitPrice"} : lines.Columns.Add(c) : Next
        ' DocNo D1 comes back as haSyncStampVEl, and the two null columns leave no key.
        docs.Rows.Add("D1", "user", "Order", "C1", DBNull.Value, DBNull.Value)
        lines.Rows.Add("1", "I1", DBNull.Value, "2", "3")
        ' UnitOfMeasure is null and is left out. The text "2" and "3" become the numbers 2.0 and
        ' 3.0, and LineNumber becomes the integer sequence.
        Assert.Equal("{""customerNumber"":""C1"",""salesOrderLinesvel"":[{""sequence"":1,""lineType"":""Item"",""lineObjectNumber"":""I1"",""quantity"":2.0,""unitPrice"":3.0}],""haSyncStampVEl"":""D1""}",
                     DataFlowManager.DocumentBody(docs.Rows(0), lines))
    End Sub
End Class

Public Class CompanyLockTests
    <Fact>
    Public Sub WithoutATokenTheLockIsNotHeld()
        Dim service As New Service1
        ' Without a token, CompanyLock(True) fails and both flags stay False.
        Assert.False(service.CompanyLock(True))
        Assert.False(service.BC_sync)
        Assert.False(service.syncFieldUpdated)
    End Sub
End Class
