''' <summary>Saving a new quotation, and editing a saved one with a reason.</summary>
Public Class SaveTests

    ''' <summary>
    ''' Signs in, adds the same two rows as the grid tests (net 39.20) and saves them
    ''' manufacturer-wise. The expiry date is posted as dd/MM/yyyy.
    ''' </summary>
    Friend Shared Function NewManufacturerQuotation() As PageClient
        Dim page = PageClient.SignIn()
        page.AddItem("I1", "PARACETAMOL 500MG TAB", 10, 1.5D)
        page.AddItem("I2", "AMOXICILLIN 250MG CAP", 4, 5)
        page.PostBack("btnSave", "txtManufacturer", "Acme Labs", "HidManufacturer", "M1", "txtRepresentative", "Mr Rao", "txtExpiryDate", "31/12/2099")
        Return page
    End Function

    <Fact>
    Public Sub Save_ChecksExpiryDateManufacturerSupplierAndItems()
        Dim page = PageClient.SignIn()
        ' With no rows, saving warns about the items even though a manufacturer is given.
        page.PostBack("btnSave", "txtManufacturer", "Acme Labs", "HidManufacturer", "M1")
        Assert.Equal({"Warning: No item found"}, page.Messages())
        page.AddItem("I1", "PARACETAMOL 500MG TAB", 10, 1.5D)
        ' The manufacturer posted earlier stays in the form, so only the date's format is wrong
        ' here.
        page.PostBack("btnSave", "txtExpiryDate", "2099-12-31")
        Assert.Equal({"Warning: Expiry date should ne be in valid format"}, page.Messages())
        ' Clearing the hidden code alone is enough to fail: the name box still holds text, but the
        ' code decides.
        page.PostBack("btnSave", "txtExpiryDate", "31/12/2099", "HidManufacturer", "")
        Assert.Equal({"Warning: Manufacturer cannot be blank"}, page.Messages())
        ' Posting the radio group's event switches the party label and shows the supplier box
        ' instead of the manufacturer box.
        page.PostBack("RadSupplierWise", "wise", "RadSupplierWise")
        Assert.Equal("Supplier", page.Value("labManufSupplier"))
        Assert.True(page.Shows("txtSupplier"))
        Assert.False(page.Shows("txtManufacturer"))
        ' A supplier name without its hidSupplier code counts as blank.
        page.PostBack("btnSave", "txtSupplier", "Medline Distributors")
        Assert.Equal({"Warning: Supplier cannot be blank"}, page.Messages())
        ' Switching back empties the manufacturer box.
        page.PostBack("RadManufWise", "wise", "RadManufWise")
        Assert.Equal("Manufacturer", page.Value("labManufSupplier"))
        Assert.Equal("", page.Value("txtManufacturer"))
        Assert.False(page.Shows("txtSupplier"))
    End Sub

    <Fact>
    Public Sub SaveNewManufacturerWise_ShowsItAgainAsSaved()
        ' Truncating the tables and restarting the sequence makes this save quotation 1.
        ClearQuotations()
        Dim page = NewManufacturerQuotation()
        Assert.Equal({"Info: Data saved successfully"}, page.Messages())
        Assert.Equal("1", page.Value("hidQuSlno"))
        Assert.True(page.IsChecked("RadManufWise"))
        ' The name comes back in capitals from the stored record, not as it was typed.
        Assert.Equal("ACME LABS", page.Value("txtManufacturer"))
        Assert.Equal("M1", page.Value("HidManufacturer"))
        Assert.Equal("Mr Rao", page.Value("txtRepresentative"))
        Assert.Equal("31/12/2099", page.Value("txtExpiryDate"))
        Assert.Equal({"I1", "I2"}, page.Rows("hidItemCode"))
        Assert.Equal({"1", "1"}, page.Rows("hidSaved"))
        Assert.Equal({"12", "12"}, page.Rows("hidTaxPurPercent"))
        Assert.Equal("39.20", page.Value("txtNetAmount"))
        Assert.False(page.IsDisabled("BTNprint"))
        ' Only the manufacturer code is stored. The supplier code is null, which the query shows
        ' as -.
        Assert.Equal("M1|-", Db.Execute("select quc_mfcode || '|' || coalesce(su_code, '-') from quotationmastsupp"))
    End Sub

    <Fact>
    Public Sub SaveNewSupplierWise_OpensAgainInSupplierMode()
        ClearQuotations()
        Dim page = PageClient.SignIn()
        page.PostBack("RadSupplierWise", "wise", "RadSupplierWise")
        ' Tax falls on the MRP because the purchase percent is zero: 80 × 2 × 5% = 8.00, on an
        ' amount of 2 × 55 = 110.00.
        page.AddItem("I3", "COUGH SYRUP 100ML", 2, 55, "T2", 0, 80, 5)
        page.PostBack("btnSave", "txtSupplier", "Medline Distributors", "hidSupplier", "S1")
        Assert.Equal({"Info: Data saved successfully"}, page.Messages())
        ' Reopening by QutSlno from a fresh sign-in restores supplier mode and the row's tax
        ' percents.
        Dim opened = PageClient.SignIn(query:="?QutSlno=1")
        Assert.True(opened.IsChecked("RadSupplierWise"))
        Assert.Equal("Supplier", opened.Value("labManufSupplier"))
        Assert.Equal("MEDLINE DISTRIBUTORS", opened.Value("txtSupplier"))
        Assert.False(opened.Shows("txtManufacturer"))
        Assert.Equal({"I3"}, opened.Rows("hidItemCode"))
        Assert.Equal({"0"}, opened.Rows("hidTaxPurPercent"))
        Assert.Equal({"5"}, opened.Rows("hidTaxMrpPercent"))
        Assert.Equal("S1|-", Db.Execute("select su_code || '|' || coalesce(quc_mfcode, '-') from quotationmastsupp"))
    End Sub

    <Fact>
    Public Sub EditSaved_AsksAReason_ThenStoresTheAddedChangedAndRemovedRows()
        ClearQuotations()
        NewManufacturerQuotation()
        Dim page = PageClient.SignIn(query:="?QutSlno=1")
        ' Saving a quotation that already exists opens the reason dialog instead of saving.
        page.PostBack("btnSave")
        Assert.True(page.Shows("DivReasonDialog"))
        ' A reason made only of a space counts as blank.
        page.PostBack("BtnSaveEdit", "txtReason", " ")
        Assert.Equal({"Warning: Reason cannot be blank"}, page.Messages())
        page.ClickImage("btnResonDialogClose")
        Assert.False(page.Shows("DivReasonDialog"))

        ' Three edits come before saving: add a row (55 × 1, tax 6.60), change the second row to
        ' quantity 6 (tax 3.60), and delete the first row.
        page.AddItem("I3", "COUGH SYRUP 100ML", 1, 55)
        page.ClickImage("RptQuotationItems$ctl02$ImageButton1")
        page.AddRow("txtQuantity", "6", "txtTaxAmount", "3.60", "txtValue", "33.60")
        page.ClickImage("RptQuotationItems$ctl01$imgDelete")
        ' Saving again reopens the dialog, and the reason given next completes the save.
        page.PostBack("btnSave", "txtRepresentative", "Ms Iyer")
        page.PostBack("BtnSaveEdit", "txtReason", "Rates revised")
        Assert.Equal({"Info: Data saved successfully"}, page.Messages())
        Assert.False(page.Shows("DivReasonDialog"))

        Dim opened = PageClient.SignIn(query:="?QutSlno=1")
        ' The totals are 30.00 + 55.00 = 85.00 and 3.60 + 6.60 = 10.20. The quotation keeps number
        ' 1, and the log holds the reason with the editing user's code.
        Assert.Equal({"I2", "I3"}, opened.Rows("hidItemCode"))
        Assert.Equal({"6.000", "1.000"}, opened.Rows("hidQty"))
        Assert.Equal("Ms Iyer", opened.Value("txtRepresentative"))
        Assert.Equal("85.00", opened.Value("txtTotalAmount"))
        Assert.Equal("10.20", opened.Value("txtTaxAmount"))
        Assert.Equal("1", opened.Value("txtQuotationNo"))
        Assert.Equal("Rates revised|U1", Db.Execute("select qul_reason || '|' || us_code from quotationeditlog"))
    End Sub

End Class
