Imports System.Net

''' <summary>Opening the page and searching the outlet's bills.</summary>
Public Class PageTests

    <Fact>
    Public Async Function OpenedWithoutSignInItRedirectsToTheSignIn() As Task
        ' Redirects are not followed, so the 302 itself and its Location header can be checked.
        Dim response As HttpResponseMessage = Await Site.NewClient(follow:=False).GetAsync(Site.Page)
        Assert.Equal(HttpStatusCode.Found, response.StatusCode)
        ' HttpUtility.UrlEncode writes the slash of the RawUrl as lower-case %2f.
        Assert.Contains("/Login.aspx?ReturnUrl=%2ftvpharmacydispensing.aspx", response.Headers.Location.ToString())
    End Function

    <Fact>
    Public Async Function SignedInForTheTVModuleItShowsTodayAndTheRoomsOfTheLocation() As Task
        Dim key As String = Site.Seed()
        ' Only HoCode is put in the session, without UserCode, yet the page opens.
        Dim html As String = Await Site.SignIn(Site.NewClient(), "HoCode=L" & key)
        ' Both date boxes default to today in dd/MM/yyyy, the format the search parses.
        Dim today As String = Date.Today.ToString("dd/MM/yyyy")
        Assert.Contains("id=""txtFrom"" type=""text"" value=""" & today & """", html)
        Assert.Contains("id=""txtTo"" type=""text"" value=""" & today & """", html)
        ' With no outlet chosen, both rooms of the location are listed, ordered by display name,
        ' so "Other key" comes before "Room key".
        Assert.Matches("<option value=""-Select-"">-Select-</option>\s*<option value=""\d+"">Other " & key & "</option>\s*<option value=""\d+"">Room " & key & "</option>\s*</select>", html)
    End Function

    <Fact>
    Public Async Function OpenedFromPharmacyBillingItShowsTheOutletAndItsPendingBills() As Task
        Dim key As String = Site.Seed()
        ' Opened with Module=PB and an outlet in phcode, the outlet is preset and disabled, only
        ' its room is listed, and its pending bills are shown without a search; dispensed bill BC
        ' is not.
        Dim html As String = Await Site.SignIn(Site.NewClient(), "UserCode=U1&HoCode=L" & key & "&phcode=O" & key, Site.Page & "?Module=PB")
        Assert.Matches("<option value=""-Select-"">-Select-</option>\s*<option value=""\d+"">Room " & key & "</option>\s*</select>", html)
        Assert.Contains("id=""txtOutlet"" type=""text"" autocomplete=""off"" value=""Outlet " & key & """ disabled=""disabled""", html)
        Assert.Contains("BA" & key, html)
        Assert.Contains("BB" & key, html)
        Assert.DoesNotContain("BC" & key, html)
    End Function

    <Fact>
    Public Async Function SearchListsTheOutletsBillsByStatusAndNarrowsThem() As Task
        Dim key As String = Site.Seed()
        Dim client As HttpClient = Site.NewClient()
        Dim page As String = Await Site.SignIn(client, "HoCode=L" & key)
        ' The default status lists pending bills only.
        Dim pending As String = Await Site.Search(client, page, key)
        Assert.Contains("PA" & key, pending)
        Assert.Contains("PB" & key, pending)
        Assert.DoesNotContain("BC" & key, pending)
        Dim completed As String = Await Site.Search(client, page, key, "rbStatus", "chkCompleted")
        Assert.Contains("BC" & key, completed)
        Assert.DoesNotContain("BA" & key, completed)
        ' Three narrowings must each keep BB and drop BA: the exact bill number, the patient
        ' number typed with a leading space in lower case (matched once trimmed and upper-cased),
        ' and a fragment from inside the name.
        For Each narrowed As String In {Await Site.Search(client, page, key, "txtBillNO", "BB" & key), Await Site.Search(client, page, key, "txtPatientID", " pb" & key.ToLower()), Await Site.Search(client, page, key, "txtPatientName", "EN B" & key)}
            Assert.Contains("BB" & key, narrowed)
            Assert.DoesNotContain("BA" & key, narrowed)
        Next
    End Function

    <Fact>
    Public Async Function SearchWarnsOfAMissingOutletOrReversedDatesAndSaysWhenNothingIsFound() As Task
        Dim key As String = Site.Seed()
        Dim client As HttpClient = Site.NewClient()
        Dim page As String = Await Site.SignIn(client, "HoCode=L" & key)
        ' No outlet is posted, so the search only warns.
        Dim noOutlet As String = Await Site.PostBack(client, page, "btnSearch", "Search")
        Assert.Contains("ShowError('Warning','Please select Outlet');", noOutlet)
        ' A From date after today's To date warns and lists no bills.
        Dim reversed As String = Await Site.Search(client, page, key, "txtFrom", "16/12/2099")
        Assert.Contains("ShowError('Warning','To date must be greater than From date.');", reversed)
        Assert.DoesNotContain("BA" & key, reversed)
        ' A bill number that matches nothing shows the DivNoContent block, which a search that
        ' finds bills does not show.
        Dim none As String = Await Site.Search(client, page, key, "txtBillNO", "NONE")
        Assert.Contains("id=""DivNoContent""", none)
        Assert.DoesNotContain("id=""DivNoContent""", Await Site.Search(client, page, key))
    End Function
End Class
