''' <summary>
''' Checks the page's item tables against rows inserted straight into the database. Each test uses a
''' fresh module number, so rows from other tests never mix in. Rows turns the HTML into cell texts
''' for comparison. AddOPItem and AddIPItem fix gross, discount, deduct and Co-Pay % for every item.
''' </summary>
Public Class InvoiceTests
    <Fact>
    Public Sub OPBillsListItemsInOrderWithTotals()
        Dim ModuleNo As String = NewModuleNo()
        AddOPItem(ModuleNo, "OPD", "Consult <A&B>", 30, 200, 800, 0)
        AddOPItem(ModuleNo, "OPD", "CBC", 20, 150, 600, 0)
        Dim Html As String = GetPage("?Call=OPBills&ModuleNo=" & ModuleNo & "&Module=OPD&exzero=N")
        Dim Cells = Rows(Html)
        Assert.Equal(3, Cells.Count)
        ' The description is HTML-encoded, and the stored Copayment is not among the twelve cells.
        Assert.Equal({"1", "01/12/2026 02:05:00 PM", "99213", "Consult &lt;A&amp;B&gt;", "INT1", "1", "1,000.00", "10.00", "5.00", "20.00", "200.00", "800.00"}, Cells(0))
        Assert.Equal({"2", "CBC"}, {Cells(1)(0), Cells(1)(3)})
        ' Every column is summed, Co-Pay % included: 20 + 20 = 40, patient pay 200 + 150 = 350,
        ' and claim 800 + 600 = 1,400.
        Assert.Equal({"Total", "2,000.00", "20.00", "10.00", "40.00", "350.00", "1,400.00"}, Cells(2))
        Assert.DoesNotContain("#DivCeil", Html)
    End Sub

    <Fact>
    Public Sub OPCMovesTheCopayAboveTheCeilingToTheClaimTotal()
        Dim ModuleNo As String = NewModuleNo()
        AddOPItem(ModuleNo, "OPC", "Consult", 300, 400, 600, 350)
        AddOPItem(ModuleNo, "OPC", "CBC", 250, 300, 400, 400)
        Dim Html As String = GetPage("?Call=OPBills&ModuleNo=" & ModuleNo & "&Module=OPC&exzero=N")
        Dim Cells = Rows(Html)
        Assert.Contains("$('#DivCeil').css('display','block');", Html)
        Assert.Contains("<span id=""lblCeil"">400.00</span>", Html)
        Assert.Equal({"400.00", "600.00"}, Cells(0).Skip(10))
        Assert.Equal({"300.00", "400.00"}, Cells(1).Skip(10))
        ' Co-payments 300 + 250 = 550 pass the shown ceiling of 400 by 150. That leaves patient
        ' pay at 700 − 150 = 550 and raises the claim to 1,000 + 150 = 1,150, while item rows keep
        ' their stored values.
        Assert.Equal({"550.00", "1,150.00"}, Cells(2).Skip(5))
    End Sub

    <Fact>
    Public Sub OPCUnderTheCeilingShowsThePlainSums()
        Dim ModuleNo As String = NewModuleNo()
        AddOPItem(ModuleNo, "OPC", "Consult", 100, 100, 900, 400)
        AddOPItem(ModuleNo, "OPC", "CBC", 50, 50, 450, 400)
        Dim Cells = Rows(GetPage("?Call=OPBills&ModuleNo=" & ModuleNo & "&Module=OPC&exzero=N"))
        ' Co-payments 100 + 50 = 150 stay under the ceiling, so the totals are the stored sums.
        Assert.Equal({"150.00", "1,350.00"}, Cells(2).Skip(5))
    End Sub

    <Fact>
    Public Sub ExzeroDropsItemsWithoutAClaimFromRowsAndTotals()
        Dim ModuleNo As String = NewModuleNo()
        AddOPItem(ModuleNo, "OPD", "Paid", 0, 0, 500, 0)
        AddOPItem(ModuleNo, "OPD", "Nothing", 0, 0, 0, 0)
        AddOPItem(ModuleNo, "OPD", "Refund", 0, 0, -20, 0)
        ' With exzero=Y, both the zero and the negative claim are dropped, from the totals as
        ' well.
        Dim Kept = Rows(GetPage("?Call=OPBills&ModuleNo=" & ModuleNo & "&Module=OPD&exzero=Y"))
        Assert.Equal(2, Kept.Count)
        Assert.Equal("Paid", Kept(0)(3))
        Assert.Equal({"Total", "1,000.00", "10.00", "5.00", "20.00", "0.00", "500.00"}, Kept(1))
        Dim All = Rows(GetPage("?Call=OPBills&ModuleNo=" & ModuleNo & "&Module=OPD&exzero=N"))
        Assert.Equal(4, All.Count)
        ' Without the filter every item counts: claim 500 + 0 − 20 = 480.
        Assert.Equal({"3,000.00", "480.00"}, {All(3)(1), All(3)(6)})
    End Sub

    <Fact>
    Public Sub IPBillsHideItemsWhoseClaimRoundsToZeroButCountThemInTotals()
        Dim ModuleNo As String = NewModuleNo()
        AddIPItem(ModuleNo, "Smith", 450)
        AddIPItem(ModuleNo, "Jones", 0.004D)
        AddIPItem(ModuleNo, "Brown", 100)
        Dim Cells = Rows(GetPage("?Call=IPBills&ModuleNo=" & ModuleNo))
        ' Jones's 0.004 shows as 0.00, so his row is hidden, yet it still enters the totals: 450 +
        ' 0.004 + 100 shows as 550.00.
        Assert.Equal(3, Cells.Count)
        Assert.Equal({"1", "02/12/2026 09:30:00 AM", "99221", "Room", "Dr. Smith", "1", "1,000.00", "0.00", "0.00", "10.00", "100.00", "450.00"}, Cells(0))
        Assert.Equal({"2", "Dr. Brown"}, {Cells(1)(0), Cells(1)(4)})
        Assert.Equal({"Total", "3,000.00", "0.00", "0.00", "30.00", "300.00", "550.00"}, Cells(2))
    End Sub

    <Fact>
    Public Sub ClaimWithoutItemsShowsNoResults()
        Dim Html As String = GetPage("?Call=OPBills&ModuleNo=" & NewModuleNo() & "&Module=OPD&exzero=N")
        Assert.Contains("<td colspan='12' style='text-align:center;'>No Results Found..</td>", Html)
    End Sub

    <Fact>
    Public Sub AmountsFollowTheHospitalsDecimals()
        Dim ModuleNo As String = NewModuleNo()
        AddIPItem(ModuleNo, "Smith", 450)
        Execute("UPDATE HospitalSettings SET HospitalDecimal = 3")
        Try
            Dim Html As String = GetPage("?Call=IPBills&ModuleNo=" & ModuleNo)
            Assert.Contains("id=""hdnDecimal"" type=""hidden"" value=""3""", Html)
            Dim Item As String() = Rows(Html)(0)
            Assert.Equal({"1,000.000", "450.000"}, {Item(6), Item(11)})
        Finally
            ' The settings row is shared, so the value 2 that other tests expect is restored even
            ' when an assertion fails.
            Execute("UPDATE HospitalSettings SET HospitalDecimal = 2")
        End Try
    End Sub
End Class
