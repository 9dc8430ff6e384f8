Imports SellaVik
Imports Xunit

Public Class UtilsTests
    <Fact>
    Public Sub DecodeXorsEachCharWithTheLengthAndUndoesItself()
        Assert.Equal("C@", Utils.Decode("AB".ToCharArray()))
        Assert.Equal("secret", Utils.Decode(Utils.Decode("secret".ToCharArray()).ToCharArray()))
    End Sub
End Class
