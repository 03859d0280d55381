''' <summary>The look-ups that the search boxes call while the user types.</summary>
Public Class LoadAjaxTests

    <Fact>
    Public Sub SupplierManufacturerAndTaxes_ListTheirMatchesHighlighted()
        Dim page = PageClient.SignIn()
        ' Matching ignores case. The highlight wraps the filter as it was typed, while the rest of
        ' the name keeps its own case.
        Dim suppliers As String = page.LoadAjax("Type", "Supplier", "sFilter", "ME")
        Assert.Contains("InsertSupplier('Medline Distributors','S1');", suppliers)
        Assert.Contains("<span style='color:red'>ME</span>dline Distributors", suppliers)
        Assert.DoesNotContain("Healthway", suppliers)
        ' "ac" also matches inside a word, so a name that starts with it and a name that merely
        ' contains it are both listed.
        Dim manufacturers As String = page.LoadAjax("Type", "Manufacturer", "sFilter", "ac")
        Assert.Contains("InsertManufacturer('Acme Labs','M1');", manufacturers)
        Assert.Contains("InsertManufacturer('Beta Pharmaceuticals','M2');", manufacturers)
        Assert.DoesNotContain("Cure", manufacturers)
        ' CtrlId is echoed in each InsertTaxes call so the script fills the box that asked. Only
        ' taxes whose name contains the filter are listed.
        Dim taxes As String = page.LoadAjax("Type", "Taxes", "sFilter", "mrp", "CtrlId", "RptQuotationItems_ctl01_txtTax")
        Assert.Contains("InsertTaxes('Gst 5% On Mrp','T2','RptQuotationItems_ctl01_txtTax','0.0000','5.0000','Y','5.0000');", taxes)
        Assert.DoesNotContain("T1", taxes)
    End Sub

    <Fact>
    Public Sub Suppliers_AreTheStoresOwn()
        ' Suppliers belong to a store: the same filter finds nothing for ST1 but finds a match for
        ' ST2.
        Assert.Contains("No Data Found", PageClient.SignIn().LoadAjax("Type", "Supplier", "sFilter", "north"))
        Assert.Contains("InsertSupplier('North Pharma Supply','S3');", PageClient.SignIn(store:="ST2").LoadAjax("Type", "Supplier", "sFilter", "north"))
    End Sub

    <Fact>
    Public Sub Items_ByNameAndByCode_WithTheStoresStock()
        Dim page = PageClient.SignIn()
        ' An empty SupCode puts no supplier limit on the items.
        Dim byName As String = page.LoadAjax("Type", "ItemName", "sFilter", "para", "SupCode", "")
        Assert.Contains("SelectMedicine('PARACETAMOL 500MG TAB','I1', 'PCM500', 'TAB','C1','1200.0000','P','1.5000','2.5000','NOS','N1','ACME LABS' ,'F','Y','Y','M','P','F','2.2500','1.5000','ACME','M1','500MG' );", byName)
        Assert.Contains("SelectMedicine('PARACETAMOL SYRUP 60ML','I4'", byName)
        Assert.Contains("<span style='color:red'>para</span>CETAMOL", byName)
        Dim byCode As String = page.LoadAjax("Type", "ItemCode", "sFilter", "amx")
        Assert.Contains("SelectMedicineCode('AMOXICILLIN 250MG CAP','I2', 'AMX250'", byCode)
        Assert.Contains("<span style='color:red'>amx</span>250", byCode)
        ' The stock figure in each SelectMedicine call is the signed-in store's, so ST2 shows a
        ' different one for the same item.
        Assert.Contains("'100.0000'", PageClient.SignIn(store:="ST2").LoadAjax("Type", "ItemName", "sFilter", "500mg", "SupCode", ""))
    End Sub

    <Fact>
    Public Sub ItemsOfASupplier_AreOnlyItsOwn()
        ' With SupCode set, only that supplier's items come back, even though "m" matches more
        ' items.
        Dim items As String = PageClient.SignIn().LoadAjax("Type", "ItemName", "sFilter", "m", "SupCode", "S1")
        Assert.Contains("'I1'", items)
        Assert.Contains("'I3'", items)
        Assert.DoesNotContain("'I2'", items)
        Assert.DoesNotContain("'I4'", items)
    End Sub

    <Fact>
    Public Sub NoMatch_SaysNoDataFound_AndNoSession_SaysSessionExpired()
        Dim page = PageClient.SignIn()
        For Each type As String In {"Supplier", "Manufacturer", "Taxes"}
            Assert.Contains("No Data Found", page.LoadAjax("Type", type, "sFilter", "zzz", "CtrlId", "x"))
        Next
        ' An item search with no match is only checked to list nothing.
        Assert.DoesNotContain("<li>", page.LoadAjax("Type", "ItemName", "sFilter", "zzz", "SupCode", ""))
        ' A client that never signed in has no session, and the lookup says so.
        Assert.Contains("Session Expired", New PageClient().LoadAjax("Type", "Taxes", "sFilter", "gst"))
    End Sub

End Class
