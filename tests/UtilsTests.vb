Imports SellaVik
Imports Xunit

Public Class UtilsTests
    <Fact>
    Public Sub DecodeXorsEachCharWithTheLengthAndUndoesItself()
        Assert.Equal("C@", Utils.Decode("AB".ToCharArray()))
        Assert.Equal("secret", Utils.Decode(Utils.Decode("secret".ToCharArray()).ToCharArray()))
    End Sub
End Class

''' <summary>The checks InsertDocs makes before it sends a document, when the database cannot answer.</summary>
Public Class DocumentCheckTests
    <Fact>
    Public Sub FailedLookupsSkipTheDocument()
        Assert.True(Utils.AttemptLimitReached("D1", "user", Nothing))
        Assert.True(Utils.NoLines("D1", "Order", "user", "HandDocHeader", Nothing))
    End Sub

    <Fact>
    Public Sub DecryptRefusesWhatItCannotRead()
        Dim data As String = "x", machineId As String = "x", expires As String = "x"
        Assert.False(Utils.Decrypt("bm90IGEgbGljZW5jZQ==", data, machineId, expires))
        Assert.Equal("", data & machineId & expires)
    End Sub
End Class

Public Class CompanyLockTests
    <Fact>
    Public Sub WithoutATokenTheLockIsNotHeld()
        Dim service As New Service1
        Assert.False(service.CompanyLock(True))
        Assert.False(service.BC_sync)
        Assert.False(service.syncFieldUpdated)
    End Sub
End Class
