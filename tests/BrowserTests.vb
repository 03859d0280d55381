''' <summary>The page in a browser, its scripts included: look-ups, the entry row's sums, the grid and search tables, the Alt keys, the calendar and the messages, in Debian's headless Chromium.</summary>
Public Class BrowserTests
    Implements IDisposable

    Private ReadOnly _driver As ChromeDriver
    Private ReadOnly _wait As WebDriverWait

    Public Sub New()
        Dim options As New ChromeOptions With {.BinaryLocation = "/usr/bin/chromium"}
        ' The fixed window size gives every test the same layout.
        options.AddArguments("--headless", "--no-sandbox", "--disable-gpu", "--disable-quic", "--no-first-run", "--disable-background-networking",
                             "--disable-component-update", "--disable-sync", "--window-size=1600,900")
        _driver = New ChromeDriver(ChromeDriverService.CreateDefaultService("/usr/bin", "chromedriver"), options)
        ' Every Until below gives up after 15 seconds by throwing, which fails the test.
        _wait = New WebDriverWait(_driver, TimeSpan.FromSeconds(15))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _driver.Quit()
    End Sub

    ''' <summary>
    ''' Matches on the end of the id, because ASP.NET prefixes the ids of controls inside
    ''' containers. The first match on the page is the one used.
    ''' </summary>
    Private Function Box(ByVal idEnd As String) As IWebElement
        Return _driver.FindElement(By.CssSelector("input[id$='" & idEnd & "']"))
    End Function

    ''' <summary>Types into the box and clicks the entry of the list whose pick function names the code.</summary>
    Private Sub Pick(ByVal idEnd As String, ByVal typed As String, ByVal code As String)
        Box(idEnd).SendKeys(typed)
        ' The code is matched with its quotes around it, so 'M1' does not also match an entry for
        ' 'M10'.
        _wait.Until(Function(d) d.FindElements(By.XPath("//div[@id='divAutoList']//a[contains(@onclick, ""'" & code & "'"")]")).Any(Function(a) a.Displayed)).ToString()
        _driver.FindElement(By.XPath("//div[@id='divAutoList']//a[contains(@onclick, ""'" & code & "'"")]")).Click()
    End Sub

    Private Sub Retype(ByVal idEnd As String, ByVal text As String)
        Box(idEnd).Clear()
        Box(idEnd).SendKeys(text)
    End Sub

    Private Sub SignIn()
        ' With no ReturnUrl, the sign-in stub goes on to the quotation page.
        _driver.Navigate().GoToUrl(PageClient.BaseUrl & "/Login.aspx?UserCode=U1&UserName=ANNA&HoCode=H1&StoreCounter=ST1")
    End Sub

    ''' <summary>Signs in and opens quotation 1, saved over HTTP by SaveTests as the only quotation.</summary>
    Private Sub OpenANewlySavedQuotation()
        ClearQuotations()
        SaveTests.NewManufacturerQuotation()
        ' The ReturnUrl is escaped so that its own "?QutSlno=1" stays inside that one parameter.
        _driver.Navigate().GoToUrl(PageClient.BaseUrl & "/Login.aspx?UserCode=U1&UserName=ANNA&HoCode=H1&StoreCounter=ST1&ReturnUrl=" & Uri.EscapeDataString(PageClient.PagePath & "?QutSlno=1"))
    End Sub

    Private Sub WaitForMessage(ByVal message As String)
        ' The text must match exactly. Messages of more than one line are compared with vbLf
        ' between them.
        _wait.Until(Function(d) d.FindElements(By.Id("divShowError")).Any(Function(e) e.Displayed AndAlso e.Text = message))
    End Sub

    <Fact>
    Public Sub PickTypeAndAdd_TheEntryRowComputes_TheGridShowsTheRow_AndTheAltKeysSavePrintAndClose()
        SignIn()
        Pick("txtManufacturer", "acme", "M1")
        Assert.Equal("M1", _driver.FindElement(By.Id("HidManufacturer")).GetAttribute("value"))
        Pick("_txtItemName", "para", "I1")
        Assert.Equal("I1", Box("_hidItemCode").GetAttribute("value"))
        ' These values are filled in by picking the item, before anything is typed.
        Assert.Equal("1.50", Box("_txtRate").GetAttribute("value"))
        Assert.Equal("2.25", Box("_txtMRP").GetAttribute("value"))
        Pick("_txtTax", "12", "T1")
        Retype("_txtQuantity", "1x0.5.")
        Retype("_txtRate", "2")
        Retype("_txtMRP", "3")
        Retype("_txtDiscPercent", "10")
        ' Typed "1x0.5." reads back as "10.5".
        Assert.Equal("10.5", Box("_txtQuantity").GetAttribute("value"))
        ' With quantity 10.5 and rate 2, the gross is 21.00 and 10% discount is 2.10. The value is
        ' 21.00 − 2.10 + 2.27 = 21.17, and the unit rate is 21.17 ÷ 10.5 ≈ 2.02.
        Assert.Equal({"2.27", "2.10", "2.02", "21.17"}, {"_txtTaxAmount", "_txtDiscountAmount", "_txtunitrate", "_txtValue"}.Select(Function(id) Box(id).GetAttribute("value")))

        ' The last ImageButton1 on the page is clicked as the add button.
        _driver.FindElements(By.CssSelector("input[id$='_ImageButton1']")).Last().Click()
        ' Two item-code inputs means the added row plus the empty entry row.
        _wait.Until(Function(d) d.FindElements(By.CssSelector("input[name$='$hidItemCode']")).Count = 2)
        Assert.Equal("I1", _driver.FindElements(By.CssSelector("input[name$='$hidItemCode']")).First().GetAttribute("value"))
        ' With one row in the grid, the totals equal that row's figures.
        Assert.Equal({"21.00", "2.27", "2.10", "21.17"}, {"txtTotalAmount", "txtTaxAmount", "txtDiscount", "txtNetAmount"}.Select(Function(id) _driver.FindElement(By.Id(id)).Text))

        _driver.FindElements(By.CssSelector("input[id$='_ImageButton1']")).Last().Click()
        WaitForMessage("Warning: Item Name cannot be blank")

        Call New Interactions.Actions(_driver).KeyDown(Keys.Alt).SendKeys("s").KeyUp(Keys.Alt).Perform()
        WaitForMessage("Info: Data saved successfully")
        ' A missing disabled attribute reads as Null, meaning save has enabled the print button.
        Assert.Null(_driver.FindElement(By.Id("BTNprint")).GetAttribute("disabled"))
        _driver.ExecuteScript("window.print = function () { window.printed = true; }; window.close = function () { window.closed2 = true; };")
        ' Alt is held for both keys, so p and then c are each sent as Alt chords.
        Call New Interactions.Actions(_driver).KeyDown(Keys.Alt).SendKeys("p").SendKeys("c").KeyUp(Keys.Alt).Perform()
        Assert.Equal(True, _driver.ExecuteScript("return window.printed && window.closed2;"))
    End Sub

    <Fact>
    Public Sub NamesWithAnApostrophe_ArePickedFromTheLookUps()
        ' The inserts are positional, so they depend on each table's column order.
        Execute("insert into medmanuf values ('M9', 'D''SOUZA & SONS', 'DSZ'); insert into supplier values ('S9', 'O''NEIL PHARMA');" &
                "insert into supplierstore values ('S9', 'ST1'); insert into meddesc values ('I9', 'ZINC 20MG TAB', 'ZN20', '20MG', 'P', 'F', 'M', 'C1', 'N1', 'M9');" &
                "insert into itemstore values ('I9', 'ST1', 10, 1, 2, 2)")
        ' The Finally deletes the rows even when an assertion fails, deleting each referencing row
        ' before the row it refers to.
        Try
            SignIn()
            Pick("txtManufacturer", "souza", "M9")
            ' The name stored in capitals shows in title case, with the apostrophe kept.
            Assert.Equal("D'souza & Sons", _driver.FindElement(By.Id("txtManufacturer")).GetAttribute("value"))
            Pick("_txtItemName", "zinc", "I9")
            Assert.Equal("I9", Box("_hidItemCode").GetAttribute("value"))
            _driver.FindElement(By.Id("RadSupplierWise")).Click()
            _wait.Until(Function(d) d.FindElements(By.Id("txtSupplier")).Any(Function(e) e.Displayed)).ToString()
            Pick("txtSupplier", "neil", "S9")
            Assert.Equal("O'neil Pharma", _driver.FindElement(By.Id("txtSupplier")).GetAttribute("value"))
        Finally
            Execute("delete from itemstore where it_code = 'I9'; delete from meddesc where it_code = 'I9'; delete from supplierstore where su_code = 'S9';" &
                    "delete from supplier where su_code = 'S9'; delete from medmanuf where mf_code = 'M9'")
        End Try
    End Sub

    ''' <summary>The cell count of each row of the table that holds the element, or Nothing when no table holds it.</summary>
    Private Function RowCells(ByVal css As String) As Object
        ' WebDriver hands JavaScript integers back as Long, hence the 16L literals below.
        Return _driver.ExecuteScript("var t = document.querySelector(arguments[0]).closest('table'); return t && Array.from(t.rows, function (r) { return r.cells.length; });", css)
    End Function

    <Fact>
    Public Sub TheItemGridAndTheSearchList_AreTablesWithAHeaderRow()
        OpenANewlySavedQuotation()
        ' Every row of the item grid, the header row included, has 16 cells.
        Assert.Equal({16L, 16L, 16L, 16L}, RowCells("input[id$='_txtQuantity']"))
        _driver.FindElement(By.Id("BtnView")).Click()
        _wait.Until(Function(d) d.FindElements(By.CssSelector("input[name$='$hidCanceled']")).Any()).ToString()
        ' A header row plus the one saved quotation, each with 8 cells.
        Assert.Equal({8L, 8L}, RowCells("input[name$='$hidCanceled']"))
    End Sub

    <Fact>
    Public Sub TaxOnTheMrp_TaxesTheFreeQuantityToo()
        SignIn()
        Pick("_txtItemName", "cough", "I3")
        Pick("_txtTax", "mrp", "T2")
        Retype("_txtQuantity", "2")
        Retype("_txtFreeQty", "1")
        Retype("_txtMRP", "80")
        ' The unit rate of 61.00 is 122.00 ÷ 2 paid units, so the free unit does not divide the
        ' value.
        Assert.Equal({"12.00", "0.00", "61.00", "122.00"}, {"_txtTaxAmount", "_txtDiscountAmount", "_txtunitrate", "_txtValue"}.Select(Function(id) Box(id).GetAttribute("value")))
    End Sub

    <Fact>
    Public Sub ExpiryDate_PickedFromTheCalendar_IsWrittenDdMmYyyy()
        SignIn()
        _driver.FindElement(By.Id("txtExpiryDate")).Click()
        _wait.Until(Function(d) d.FindElement(By.Id("ui-datepicker-div")).Displayed)
        _driver.FindElement(By.XPath("//div[@id='ui-datepicker-div']//a[text()='20']")).Click()
        ' The calendar opens on the current month, so the 20th picked is this month's.
        Assert.Equal(New Date(Date.Today.Year, Date.Today.Month, 20).ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture),
                     _driver.FindElement(By.Id("txtExpiryDate")).GetAttribute("value"))
    End Sub

    <Fact>
    Public Sub Delete_ShowsBothMessagesOfItsResponse_AndTheNextActionShowsOnlyItsOwn()
        OpenANewlySavedQuotation()
        _driver.FindElement(By.Id("BtnCancel")).Click()
        _wait.Until(Function(d) d.FindElements(By.Id("txtDeleteReason")).Any(Function(e) e.Displayed)).ToString()
        _driver.FindElement(By.Id("txtDeleteReason")).SendKeys("Supplier closed")
        _driver.FindElement(By.Id("btnDelete")).Click()
        ' The delete response carries two messages, shown together with a line feed between them.
        WaitForMessage("Info: Data deleted successfully" & vbLf & "Warning: Quotation already cancelled, cannot edit")
        _driver.FindElements(By.CssSelector("input[id$='_ImageButton1']")).Last().Click()
        ' Only the add's own warning shows, so the earlier two-line message has been replaced.
        WaitForMessage("Warning: Item Name cannot be blank")
    End Sub

End Class
