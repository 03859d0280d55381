<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>A user's browser over HTTP: signs in, opens the page and posts it back with its own fields, as a browser does.</summary>
Public Class PageClient
    Public Shared ReadOnly BaseUrl As String = If(Environment.GetEnvironmentVariable("SITE_URL"), "http://127.0.0.1:8080")
    Public Const PagePath As String = "/PharmacyStore/QuotationManufAndSupplierWise.aspx"
    Private ReadOnly _client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer}) With {.BaseAddress = New Uri(BaseUrl)}
    Public Property Html As String
    Public Property Url As String

    Public Shared Function SignIn(Optional user As String = "U1", Optional store As String = "ST1", Optional query As String = "") As PageClient
        Dim page As New PageClient
        page.Open("/Login.aspx?UserCode=" & user & "&UserName=TESTER&HoCode=H1&StoreCounter=" & store & "&ReturnUrl=" & Uri.EscapeDataString(PagePath & query))
        Return page
    End Function

    Public Sub Open(ByVal path As String)
        Dim response As HttpResponseMessage = _client.GetAsync(path).Result
        Html = response.Content.ReadAsStringAsync().Result
        Url = response.RequestMessage.RequestUri.PathAndQuery
    End Sub

    ''' <summary>The page method LoadAjax's answer for the parameters.</summary>
    Public Function LoadAjax(ByVal ParamArray pairs As String()) As String
        Dim json As String = "{""paramData"":{" & String.Join(",", Enumerable.Range(0, pairs.Length \ 2).Select(Function(i) """" & pairs(2 * i) & """:""" & pairs(2 * i + 1) & """")) & "}}"
        Dim content As New StringContent(json, Text.Encoding.UTF8, "application/json")
        Dim answer As String = _client.PostAsync(PagePath & "/LoadAjax", content).Result.Content.ReadAsStringAsync().Result
        Return Text.Json.JsonDocument.Parse(answer).RootElement.GetProperty("d").GetString()
    End Function

    Private Shared Function Attributes(ByVal tag As String) As Dictionary(Of String, String)
        Return Regex.Matches(tag, "([\w$:-]+)=""([^""]*)""").Cast(Of Match)().GroupBy(Function(m) m.Groups(1).Value.ToLowerInvariant()) _
            .ToDictionary(Function(g) g.Key, Function(g) WebUtility.HtmlDecode(g.First().Groups(2).Value))
    End Function

    Private Function Inputs() As IEnumerable(Of Dictionary(Of String, String))
        Return Regex.Matches(Html, "<input\b[^>]*>").Cast(Of Match)().Select(Function(m) Attributes(m.Value))
    End Function

    ''' <summary>The form's fields as a browser posts them: no buttons, no disabled fields, only checked radios.</summary>
    Public Function Fields() As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)
        For Each field In Inputs()
            Dim type As String = If(field.GetValueOrDefault("type"), "text")
            If Not field.ContainsKey("name") OrElse field.ContainsKey("disabled") OrElse {"button", "image", "submit"}.Contains(type) Then Continue For
            If type = "radio" AndAlso Not field.ContainsKey("checked") Then Continue For
            result(field("name")) = If(field.GetValueOrDefault("value"), "")
        Next
        For Each area As Match In Regex.Matches(Html, "<textarea\b([^>]*)>([^<]*)</textarea>")
            result(Attributes(area.Groups(1).Value)("name")) = WebUtility.HtmlDecode(area.Groups(2).Value).TrimStart(ControlChars.Cr, ControlChars.Lf)
        Next
        For Each selection As Match In Regex.Matches(Html, "<select\b([^>]*)>(.*?)</select>", RegexOptions.Singleline)
            Dim options = Regex.Matches(selection.Groups(2).Value, "<option\b[^>]*>").Cast(Of Match)().Select(Function(m) Attributes(m.Value)).ToList()
            result(Attributes(selection.Groups(1).Value)("name")) = (If(options.FirstOrDefault(Function(o) o.ContainsKey("selected")), options.First()))("value")
        Next
        Return result
    End Function

    ''' <summary>Posts the form back with the changes (name, value pairs) and the event target.</summary>
    Public Sub PostBack(ByVal target As String, ByVal ParamArray changes As String())
        Dim form As Dictionary(Of String, String) = Fields()
        form("__EVENTTARGET") = target
        form("__EVENTARGUMENT") = ""
        For index As Integer = 0 To changes.Length - 2 Step 2
            form(changes(index)) = changes(index + 1)
        Next
        Dim action As String = Attributes(Regex.Match(Html, "<form\b[^>]*>").Value)("action")
        Dim response As HttpResponseMessage = _client.PostAsync(New Uri(New Uri(BaseUrl & Url), action), New FormUrlEncodedContent(form)).Result
        Html = response.Content.ReadAsStringAsync().Result
        Url = response.RequestMessage.RequestUri.PathAndQuery
    End Sub

    ''' <summary>Clicks an image button, such as a row's pencil, by its name.</summary>
    Public Sub ClickImage(ByVal name As String, ByVal ParamArray changes As String())
        PostBack("", changes.Concat({name & ".x", "5", name & ".y", "5"}).ToArray())
    End Sub

    Public Function Value(ByVal id As String) As String
        Dim found = Inputs().FirstOrDefault(Function(i) i.GetValueOrDefault("id") = id)
        If found IsNot Nothing Then Return If(found.GetValueOrDefault("value"), "")
        Return WebUtility.HtmlDecode(Regex.Match(Html, "id=""" & id & """[^>]*>([^<]*)<").Groups(1).Value).Trim()
    End Function

    Public Function Shows(ByVal id As String) As Boolean
        Return Html.Contains("id=""" & id & """")
    End Function

    Public Function IsDisabled(ByVal id As String) As Boolean
        Return Inputs().First(Function(i) i.GetValueOrDefault("id") = id).ContainsKey("disabled")
    End Function

    Public Function IsChecked(ByVal id As String) As Boolean
        Return Inputs().First(Function(i) i.GetValueOrDefault("id") = id).ContainsKey("checked")
    End Function

    ''' <summary>The messages the server sent to ShowError, as "Kind: message".</summary>
    Public Function Messages() As List(Of String)
        Return Regex.Matches(Html, "ShowError\('(\w+)','([^']*)'\)").Cast(Of Match)().Select(Function(m) m.Groups(1).Value & ": " & m.Groups(2).Value.Trim()).ToList()
    End Function

    ''' <summary>The named field of each shown row of a repeater (RptQuotationItems or RptSearch), its footer left out.</summary>
    Public Function Rows(ByVal field As String, Optional ByVal repeater As String = "RptQuotationItems") As List(Of String)
        Return Inputs().Where(Function(i) Regex.IsMatch(i.GetValueOrDefault("name", ""), "^" & repeater & "\$ctl\d+\$" & field & "$") AndAlso
                                  i("name") <> FooterName("") & field).Select(Function(i) i("value")).ToList()
    End Function

    ''' <summary>The posted name of a control of the item grid's entry row.</summary>
    Public Function FooterName(ByVal field As String) As String
        Return Regex.Match(Inputs().First(Function(i) i.GetValueOrDefault("id", "").EndsWith("_txtItemName"))("name"), "^.*\$").Value & field
    End Function

    ''' <summary>Fills the entry row (field, value pairs) and clicks its tick, as the page's script leaves it after picking and typing.</summary>
    Public Sub AddRow(ByVal ParamArray values As String())
        ClickImage(FooterName("ImageButton1"), values.Select(Function(v, i) If(i Mod 2 = 0, FooterName(v), v)).ToArray())
    End Sub

    ''' <summary>An item row as the script computes it: tax on the purchase at its percent, else on the MRP; no discount.</summary>
    Public Sub AddItem(ByVal code As String, ByVal name As String, ByVal qty As Decimal, ByVal rate As Decimal, Optional ByVal taxCode As String = "T1",
                       Optional ByVal taxPercent As Decimal = 12, Optional ByVal mrp As Decimal = 0, Optional ByVal mrpPercent As Decimal = 0)
        Dim amount As Decimal = qty * rate
        Dim tax As Decimal = Math.Round(If(taxPercent > 0, amount * taxPercent, mrp * qty * mrpPercent) / 100, 2)
        AddRow("txtItemName", name, "hidItemName", name, "hidItemCode", code, "hidManufName", "ACME", "hidmanufCode", "M1",
               "txtQuantity", qty.ToString(), "txtRate", rate.ToString(), "txtMRP", mrp.ToString(), "txtTax", "Tax " & taxCode, "hidTaxName", "Tax " & taxCode,
               "hidTaxid", taxCode, "hidTaxPurPercent", taxPercent.ToString(), "hidTaxMrpPercent", mrpPercent.ToString(), "hidFreeQtyTax", "N", "txtTaxAmount", tax.ToString(),
               "txtValue", (amount + tax).ToString(), "txtunitrate", Math.Round((amount + tax) / qty, 2).ToString(), "txtStrength", "500MG")
    End Sub
End Class

''' <summary>The test database: the same PostgreSQL that the site uses.</summary>
Public Module Db
    Public ReadOnly ConnectionString As String = If(Environment.GetEnvironmentVariable("PHARMACY_DB"), "Host=127.0.0.1;Port=5433;Database=pharmacy;Username=pharmacy;Password=pharmacy")

    Public Function Execute(ByVal sql As String) As String
        Using connection As New NpgsqlConnection(ConnectionString)
            connection.Open()
            Return Convert.ToString(New NpgsqlCommand(sql, connection).ExecuteScalar())
        End Using
    End Function

    ''' <summary>Takes out every quotation, so that a test starts with the store's first number.</summary>
    Public Sub ClearQuotations()
        Execute("truncate supplierselection, quotationeditlog, quotationdetsupp, quotationmastsupp; alter sequence quotationmastsupp_seq restart")
    End Sub
End Module
