Imports LORVAVEX.EVRERA.BusinessLayer

Public Class CodesAndJsonTests

    <Fact>
    Public Sub GetNextCode36_CarriesAndGrows()
        ' Base-36 increment over 0-9 then A-Z: Z wraps to 0 and carries, and 9 steps to A, so A9Z
        ' gives AA0; an all-Z code grows by one place, ZZZ to 1000.
        Assert.Equal("AA0", CLS_AlphaNumericCodes.GetNextCode36("A9Z"))
        Assert.Equal("1000", CLS_AlphaNumericCodes.GetNextCode36("ZZZ"))
        ' Letters only, with lower case kept: z wraps to a and carries, so az gives ba.
        Assert.Equal("ba", CLS_AlphaNumericCodes.GetNextLetter("az"))
    End Sub

    Public Class Sample
        Public Property Name As String
        Public Property Count As Integer
    End Class

    <Fact>
    Public Sub Json_RoundTrip()
        Dim json = CLS_Json.SerializeObject(New Sample With {.Name = "tarea", .Count = 3})
        Dim back = CType(CLS_Json.DeserializeObject(json, GetType(Sample)), Sample)
        Assert.Equal("tarea", back.Name)
        Assert.Equal(3, back.Count)
    End Sub

End Class
