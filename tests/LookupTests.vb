''' <summary>The pickers' endpoint.</summary>
Public Class LookupTests
    Private ReadOnly _site As New SiteClient

    <Fact>
    Public Sub StoresWhoseNameHoldsTheText()
        ' ILIKE finds "surg" inside "Surgical Supplies Store"; the JSON keys are the query's code
        ' and label aliases.
        Assert.Equal("[{""code"":""MS02"",""label"":""Surgical Supplies Store""}]", _site.Send("Lookup.ashx?kind=store&term=surg"))
    End Sub

    <Fact>
    Public Sub FeeServicesWhoseNameHoldsTheTextInAnyCase()
        Assert.Equal("[{""code"":""SV03"",""label"":""Anesthesia Gas Charges""},{""code"":""SV02"",""label"":""Anesthesiologist Visit Fee""}]",
                     _site.Send("Lookup.ashx?kind=fee&term=ANEST"))
    End Sub

    <Fact>
    Public Sub NothingMatches()
        ' No name holds the text, so the endpoint answers an empty JSON array.
        Assert.Equal("[]", _site.Send("Lookup.ashx?kind=store&term=xyz"))
    End Sub
End Class
