''' <summary>
''' Without a Call parameter, the page renders only the form, the hidden decimals field and an empty
''' item area.
''' </summary>
Public Class PageTests
    <Fact>
    Public Sub PageWithoutCallHoldsTheFormAndTheDecimalsOnly()
        Dim Html As String = GetPage("")
        Assert.Contains("id=""form1""", Html)
        Assert.Contains("id=""hdnDecimal"" type=""hidden"" value=""2""", Html)
        Assert.Contains("<div id=""divItemSelection""></div>", Html)
    End Sub
End Class
