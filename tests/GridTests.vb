''' <summary>The item grid, its entry row and the totals.</summary>
Public Class GridTests

    ''' <summary>
    ''' Both rows take the default 12% purchase tax: 10 × 1.5 = 15.00 with 1.80 tax, and 4 × 5 =
    ''' 20.00 with 2.40 tax, so the net is 35.00 + 4.20 = 39.20.
    ''' </summary>
    Private Shared Function PageWithTwoRows() As PageClient
        Dim page = PageClient.SignIn()
        page.AddItem("I1", "PARACETAMOL 500MG TAB", 10, 1.5D)
        page.AddItem("I2", "AMOXICILLIN 250MG CAP", 4, 5)
        Return page
    End Function

    <Fact>
    Public Sub AddTwoRows_ShowsThemWithTheTotals()
        Dim page = PageWithTwoRows()
        Assert.Empty(page.Messages())
        Assert.Equal({"I1", "I2"}, page.Rows("hidItemCode"))
        Assert.Equal({"10.000", "4.000"}, page.Rows("hidQty"))
        Assert.Equal({"1.80", "2.40"}, page.Rows("hidTaxAmount"))
        Assert.Equal("35.00", page.Value("txtTotalAmount"))
        Assert.Equal("4.20", page.Value("txtTaxAmount"))
        Assert.Equal("0.00", page.Value("txtDiscount"))
        Assert.Equal("39.20", page.Value("txtNetAmount"))
        ' The footer's posted name uses $ where its id uses _, so the replace gives the id. An
        ' empty item name shows that the entry row is cleared after each add.
        Assert.Equal("", page.Value(page.FooterName("txtItemName").Replace("$", "_")))
    End Sub

    <Fact>
    Public Sub AddRow_ChecksTheEntryRow()
        Dim page = PageWithTwoRows()
        ' A valid entry row. Each appended pair overrides one field, because PostBack writes the
        ' pairs in order and the later value for a name wins.
        Dim good As String() = {"txtItemName", "X", "hidItemCode", "I3", "txtQuantity", "1", "txtRate", "2", "txtTax", "T", "hidTaxName", "T", "hidTaxPurPercent", "12", "txtMRP", "0", "txtDiscPercent", ""}
        Dim warnings As New List(Of String)
        ' Each change breaks one rule. A missing item code is reported as a blank item name. Zero
        ' purchase tax with MRP 0 fails on the MRP, since the MRP then bears the tax.
        For Each change As String() In {({"txtItemName", " "}), ({"hidItemCode", ""}), ({"txtQuantity", "0"}), ({"txtRate", ""}), ({"hidTaxName", ""}),
                                      ({"hidTaxPurPercent", "0"}), ({"txtDiscPercent", "100.5"}), ({"hidItemCode", "I1"})}
            page.AddRow(good.Concat(change).ToArray())
            warnings.AddRange(page.Messages())
        Next
        Assert.Equal({"Warning: Item Name cannot be blank", "Warning: Item Name cannot be blank", "Warning: Quantity must be greater than zero",
                      "Warning: Rate must be greater than zero", "Warning: Tax cannot be blank", "Warning: MRP must be greater than zero",
                      "Warning: Discount Percentage Cannot be greater than 100", "Warning: Item Duplicate"}, warnings)
        Assert.Equal({"I1", "I2"}, page.Rows("hidItemCode"))
        ' Zero purchase tax passes once the MRP is positive, and a discount of exactly 100 is
        ' accepted.
        page.AddRow(good.Concat({"hidTaxPurPercent", "0", "txtMRP", "3", "txtDiscPercent", "100"}).ToArray())
        Assert.Empty(page.Messages())
        Assert.Equal({"I1", "I2", "I3"}, page.Rows("hidItemCode"))
    End Sub

    <Fact>
    Public Sub EditRow_LoadsItIntoTheEntryRow_AndTheTickStoresItBack()
        Dim page = PageWithTwoRows()
        ' The second item row's pencil loads that row into the entry row ctl03, whose
        ' HidFooterSlno of 2 names the row being edited.
        page.ClickImage("RptQuotationItems$ctl02$ImageButton1")
        Assert.Equal("AMOXICILLIN 250MG CAP", page.Value("RptQuotationItems_ctl03_txtItemName"))
        Assert.Equal("4.000", page.Value("RptQuotationItems_ctl03_txtQuantity"))
        Assert.Equal("2", page.Value("RptQuotationItems_ctl03_HidFooterSlno"))
        ' The posted fields override the loaded ones: 6 × 5 = 30.00 with 12% tax of 3.60, for a
        ' value of 33.60.
        page.AddRow("txtQuantity", "6", "txtTaxAmount", "3.60", "txtValue", "33.60")
        Assert.Empty(page.Messages())
        ' The edit replaces the row in place and marks it hidSaved 1. Totals become 15 + 30 =
        ' 45.00 and net 45 + 1.80 + 3.60 = 50.40.
        Assert.Equal({"I1", "I2"}, page.Rows("hidItemCode"))
        Assert.Equal({"10.000", "6.000"}, page.Rows("hidQty"))
        Assert.Equal({"0", "1"}, page.Rows("hidSaved"))
        Assert.Equal("45.00", page.Value("txtTotalAmount"))
        Assert.Equal("50.40", page.Value("txtNetAmount"))
    End Sub

    <Fact>
    Public Sub DeleteRow_HidesItAndTheTotalsDrop_ThenItsItemCanComeBack()
        Dim page = PageWithTwoRows()
        ' This is the first item row's bin; after it, 20.00 + 2.40 = 22.40 is left.
        page.ClickImage("RptQuotationItems$ctl01$imgDelete")
        Assert.Equal({"I2"}, page.Rows("hidItemCode"))
        Assert.Equal("20.00", page.Value("txtTotalAmount"))
        Assert.Equal("22.40", page.Value("txtNetAmount"))
        ' A deleted row no longer counts as a duplicate, so its item can be added again and comes
        ' back at the end.
        page.AddItem("I1", "PARACETAMOL 500MG TAB", 2, 1.5D)
        Assert.Empty(page.Messages())
        Assert.Equal({"I2", "I1"}, page.Rows("hidItemCode"))
    End Sub

    <Fact>
    Public Sub ClearTheEntryRow()
        Dim page = PageWithTwoRows()
        page.ClickImage("RptQuotationItems$ctl02$ImageButton1")
        ' The entry row's second button empties it, along with its edited row number and the mode,
        ' and leaves the grid rows alone.
        page.ClickImage("RptQuotationItems$ctl03$ImageButton2")
        Assert.Equal("", page.Value("RptQuotationItems_ctl03_txtItemName"))
        Assert.Equal("", page.Value("RptQuotationItems_ctl03_txtQuantity"))
        Assert.Equal("", page.Value("RptQuotationItems_ctl03_HidFooterSlno"))
        Assert.Equal("", page.Value("hdnMode"))
        Assert.Equal({"I1", "I2"}, page.Rows("hidItemCode"))
    End Sub

End Class
