''' <summary>Viewing and searching saved quotations, opening one, New, and Delete.</summary>
Public Class SearchTests

    ''' <summary>Saves quotation 1 for Acme Labs and 2 for Medline Distributors today, and 3 for Beta Pharmaceuticals dated 01/01/2020.</summary>
    Private Shared Sub SaveThree()
        ' Restarting the numbers makes the three saves quotations 1, 2 and 3, in loop order.
        ClearQuotations()
        For Each party As String() In {({"txtManufacturer", "Acme Labs", "HidManufacturer", "M1"}), ({"txtSupplier", "Medline Distributors", "hidSupplier", "S1"}),
                                       ({"txtManufacturer", "Beta", "HidManufacturer", "M2"})}
            Dim page = PageClient.SignIn()
            ' The supplier-wise save must switch mode first, because until then the supplier box
            ' is not shown.
            If party(0) = "txtSupplier" Then page.PostBack("RadSupplierWise", "wise", "RadSupplierWise")
            page.AddItem("I1", "PARACETAMOL 500MG TAB", 10, 1.5D)
            ' Each representative is "Rep " plus the party's code, such as Rep S1 for the second
            ' quotation.
            page.PostBack("btnSave", party.Concat({"txtRepresentative", "Rep " & party(3), "txtExpiryDate", "31/12/2099"}).ToArray())
            Assert.Equal({"Info: Data saved successfully"}, page.Messages())
        Next
        ' Back-dating quotation 3 in the database leaves only 1 and 2 in today's list and gives
        ' the date search a separate target.
        Db.Execute("update quotationmastsupp set qud_date = '2020-01-01' where quc_slno = 3")
    End Sub

    Private Shared Function Numbers(ByVal page As PageClient) As String()
        ' Quotation numbers are read in page order from the list's number cells, whose style
        ' carries padding-right:1em.
        Return Regex.Matches(page.Html, "padding-right:1em;"">\s*(\d+)").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToArray()
    End Function

    Private Shared Function Search(ByVal page As PageClient, ByVal day As String, ByVal number As String, ByVal mode As String, ByVal name As String) As String()
        ' All four criteria are posted every time, so each search runs on the given values rather
        ' than on those left by the previous search.
        page.PostBack("BtnSearch", "txtDate", day, "txtQuotationNoSearch", number, "CmbSelection", mode, "txtSelection", name)
        Return Numbers(page)
    End Function

    <Fact>
    Public Sub View_ListsTodays_AndSearchFindsByDateNumberAndName()
        SaveThree()
        Dim page = PageClient.SignIn()
        ' View swaps the entry form for the list, fills in today's date and lists today's
        ' quotations newest first: 2, then 1.
        page.PostBack("BtnView")
        Assert.True(page.Shows("DivView"))
        Assert.False(page.Shows("divcontent"))
        Assert.Equal(Date.Today.ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture), page.Value("txtDate"))
        Assert.Equal({"2", "1"}, Numbers(page))
        Assert.Contains("MEDLINE DISTRIBUTORS", page.Html)
        Assert.Contains("Rep S1", page.Html)
        Assert.Contains("ANNA STOREKEEPER", page.Html)
        ' Mode B searches both kinds of party: "me" is inside quotation 1's manufacturer and
        ' quotation 2's supplier. S keeps only the supplier-wise match and M only the
        ' manufacturer-wise one.
        Assert.Equal({"3"}, Search(page, "01/01/2020", "", "B", ""))
        Assert.Equal({"3"}, Search(page, "", "3", "B", ""))
        Assert.Equal({"2", "1"}, Search(page, "", "", "B", "me"))
        Assert.Equal({"2"}, Search(page, "", "", "S", "me"))
        Assert.Equal({"1"}, Search(page, "", "", "M", "me"))
        Assert.Equal({"3"}, Search(page, "", "", "M", "beta"))
        Assert.Empty(page.Messages())
    End Sub

    <Fact>
    Public Sub Search_WarnsOnNoCriteriaABadDateAndNoResult()
        SaveThree()
        Dim page = PageClient.SignIn()
        page.PostBack("BtnView")
        Search(page, "", "", "B", "")
        Assert.Equal({"Warning: Please select any search criteria"}, page.Messages())
        ' 31 February does not exist, so the date fails even though its format fits.
        Search(page, "31/02/2026", "", "B", "")
        Assert.Equal({"Warning: Please enter a valid date"}, page.Messages())
        Assert.Empty(Search(page, "", "99", "B", ""))
        Assert.Equal({"Warning: No data found"}, page.Messages())
    End Sub

    <Fact>
    Public Sub OpenFromTheList_TheUsersRightsShowDeleteAndSave()
        SaveThree()
        ' Both users can open a quotation, but only U1 gets the cancel and save buttons.
        For Each user As String In {"U1", "U2"}
            Dim page = PageClient.SignIn(user)
            page.PostBack("BtnView")
            ' The list is newest first, so its second row, ctl02, is quotation 1.
            page.ClickImage("RptSearch$ctl02$ImageButton1")
            Assert.True(page.Shows("divcontent"))
            Assert.Equal("1", page.Value("hidQuSlno"))
            Assert.Equal("ACME LABS", page.Value("txtManufacturer"))
            Assert.Equal({"I1"}, page.Rows("hidItemCode"))
            Assert.Equal(user = "U1", page.Shows("BtnCancel"))
            Assert.Equal(user = "U1", page.Shows("btnSave"))
        Next
    End Sub

    <Fact>
    Public Sub ExpiredStartedOrCancelled_WarnsAndDisablesSavePrintAndDelete_AndNewEnablesThemAgain()
        SaveThree()
        ' Quotation 1 is made expired by its date, and a selection row for quotation 2 marks its
        ' selection as started.
        Db.Execute("update quotationmastsupp set qud_expiry = '2020-01-31' where quc_slno = 1; insert into supplierselection (quc_slno, su_code) values (2, 'S1')")
        Dim cancelling = PageClient.SignIn(query:="?QutSlno=3")
        ' Quotation 3 is cancelled through the page: BtnCancel opens the reason dialog and
        ' btnDelete posts the reason.
        cancelling.PostBack("BtnCancel")
        cancelling.PostBack("btnDelete", "txtDeleteReason", "Wrong manufacturer")
        Dim warnings As New List(Of String)
        For Each slno As String In {"1", "2", "3"}
            Dim page = PageClient.SignIn(query:="?QutSlno=" & slno)
            warnings.AddRange(page.Messages())
            ' And, unlike AndAlso, evaluates all three checks; each blocked quotation disables
            ' save, print and cancel.
            Assert.True(page.IsDisabled("btnSave") And page.IsDisabled("BTNprint") And page.IsDisabled("BtnCancel"))
        Next
        Assert.Equal({"Warning: Quotation already expired, cannot edit", "Warning: Selection process already started, cannot edit",
                      "Warning: Quotation already cancelled, cannot edit"}, warnings)
        Dim list = PageClient.SignIn()
        list.PostBack("BtnView")
        ' In today's list, a Cancelled label that follows an Expired one stays hidden, as neither
        ' listed quotation is cancelled.
        Assert.Matches("Expired\s*</div>\s*<div style='display:none;'>\s*Cancelled", list.Html)
        Search(list, "01/01/2020", "", "B", "")
        ' For quotation 3, found by its 2020 date, Expired is hidden and Cancelled shows with a
        ' border style.
        Assert.Matches("<div style='display:none;'>\s*Expired\s*</div>\s*<div style='border[^']*'>\s*Cancelled", list.Html)

        Dim expired = PageClient.SignIn(query:="?QutSlno=1")
        ' New on a blocked quotation gives a fresh, fully enabled form that saves as a new
        ' quotation.
        expired.PostBack("btnClear")
        Assert.False(expired.IsDisabled("btnSave") Or expired.IsDisabled("BtnCancel") Or expired.IsDisabled("txtExpiryDate") Or expired.IsDisabled("txtManufacturer"))
        expired.AddItem("I1", "PARACETAMOL 500MG TAB", 10, 1.5D)
        expired.PostBack("btnSave", "txtManufacturer", "Acme Labs", "HidManufacturer", "M1")
        Assert.Equal({"Info: Data saved successfully"}, expired.Messages())
    End Sub

    <Fact>
    Public Sub New_AfterASupplierWiseQuotation_GivesAFreshManufacturerWiseOneWithTheNextNumber()
        SaveThree()
        Dim page = PageClient.SignIn(query:="?QutSlno=2")
        page.PostBack("btnClear")
        ' Numbering continues past 3, so New shows 4. There is no saved number yet, manufacturer
        ' mode is back and print stays disabled until a save.
        Assert.Equal("4", page.Value("txtQuotationNo"))
        Assert.Equal("", page.Value("hidQuSlno"))
        Assert.True(page.IsChecked("RadManufWise"))
        Assert.Equal("", page.Value("txtManufacturer"))
        Assert.Empty(page.Rows("hidItemCode"))
        Assert.Equal("0.00", page.Value("txtNetAmount"))
        Assert.True(page.IsDisabled("BTNprint"))
        page.AddItem("I1", "PARACETAMOL 500MG TAB", 10, 1.5D)
        page.PostBack("btnSave", "txtManufacturer", "Acme Labs", "HidManufacturer", "M1")
        Assert.Equal({"Info: Data saved successfully"}, page.Messages())
    End Sub

    <Fact>
    Public Sub Delete_AsksAReason_ThenCancelsTheQuotation()
        SaveThree()
        Dim page = PageClient.SignIn(query:="?QutSlno=2")
        page.PostBack("BtnCancel")
        Assert.True(page.Shows("DivDelete"))
        ' An empty reason is refused; closing the dialog then hides it.
        page.PostBack("btnDelete", "txtDeleteReason", "")
        Assert.Equal({"Warning: Enter reason"}, page.Messages())
        page.ClickImage("BtnDeletClose")
        Assert.False(page.Shows("DivDelete"))
        page.PostBack("BtnCancel")
        page.PostBack("btnDelete", "txtDeleteReason", "Supplier closed")
        ' Deleting cancels quotation 2, and the reloaded page at once reports it as cancelled.
        Assert.Equal({"Info: Data deleted successfully", "Warning: Quotation already cancelled, cannot edit"}, page.Messages())
        Assert.False(page.Shows("DivDelete"))
        ' The record is flagged Y with the reason and the user's code, not removed.
        Assert.Equal("Y|Supplier closed|U1", Db.Execute("select quc_cancel || '|' || quc_cancelreason || '|' || quc_canceluser from quotationmastsupp where quc_slno = 2"))

        ' A fresh page holds no quotation, so deleting reports it as not found.
        Dim fresh = PageClient.SignIn()
        fresh.PostBack("BtnCancel")
        fresh.PostBack("btnDelete", "txtDeleteReason", "No reason")
        Assert.Equal({"Warning: Quotation Not Found"}, fresh.Messages())
        ' A number with no record gets an error, and the reason dialog stays open.
        Dim missing = PageClient.SignIn(query:="?QutSlno=99")
        missing.PostBack("BtnCancel")
        missing.PostBack("btnDelete", "txtDeleteReason", "Gone")
        Assert.Equal({"Error: Failed to Delete"}, missing.Messages())
        Assert.True(missing.Shows("DivDelete"))
    End Sub

End Class
