''' <summary>What the page's browser script calls on the server: the outlet look-up, the room list refresh and the call again.</summary>
Public Class BrowserSideTests

    <Fact>
    Public Async Function LoadAjaxListsTheMatchingOutletsOrSaysTheSessionExpired() As Task
        ' Each test seeds rows under a new random key, so its assertions see only its own outlet,
        ' rooms, patients and bills.
        Dim key As String = Site.Seed()
        Dim client As HttpClient = Site.NewClient()
        Await Site.SignIn(client, "HoCode=L" & key)
        ' The filter is typed in lower case; the expected link passes the stored description and
        ' code to InsertOutlet, while the highlighted part shows the filter's text as typed.
        Dim list As String = Await Site.CallMethod(client, "LoadAjax", "Type", "Outlet", "sFilter", "tlet " & key.ToLower())
        Assert.Contains("InsertOutlet('Outlet " & key & "','O" & key & "');"">Ou<span style='color:red'>tlet " & key.ToLower() & "</span></a>", list)
        ' A new client has no session, so the same call answers "Session Expired" instead of a
        ' list.
        Assert.Contains("Session Expired", Await Site.CallMethod(Site.NewClient(), "LoadAjax", "Type", "Outlet", "sFilter", key))
    End Function

    <Fact>
    Public Async Function ChoosingAnOutletListsOnlyItsRooms() As Task
        Dim key As String = Site.Seed()
        Dim client As HttpClient = Site.NewClient()
        Dim page As String = Await Site.SignIn(client, "HoCode=L" & key)
        ' Posting btndummy with an outlet chosen reloads the room list; Seed's "Other" room
        ' belongs to outlet OTHER, so only "Room key" follows "-Select-".
        Dim rooms As String = Await Site.PostBack(client, page, "__EVENTTARGET", "btndummy", "txtOutlet", "Outlet " & key, "hdnOutlet", "O" & key)
        Assert.Matches("<option value=""-Select-"">-Select-</option>\s*<option value=""\d+"">Room " & key & "</option>\s*</select>", rooms)
    End Function

    <Fact>
    Public Async Function CallDispenseRecordsTheCallAgainForASignedInUserOnly() As Task
        Dim key As String = Site.Seed()
        Dim room As String = CStr(Site.Sql("SELECT TRN_SLNO FROM TV_ROOM WHERE TRC_DISPLAYNAME = @p0", "Room " & key))
        Dim client As HttpClient = Site.NewClient()
        Await Site.SignIn(client, "UserCode=U1&HoCode=L" & key)
        ' The room is sent as its TRN_SLNO; "S" means the TV_CALL row was inserted, as the count
        ' below checks.
        Assert.Equal("S", Await Site.CallMethod(client, "CallDispense", "ptno", "PB" & key, "room", room, "token", "TB" & key, "bmcslno", "SB" & key))
        Assert.Equal(1L, CLng(Site.Sql("SELECT COUNT(*) FROM TV_CALL WHERE PT_NO = @p0 AND TRN_SLNO = @p1 AND TCC_TOKENNO = @p2 AND BMC_SLNO = @p3",
                                      "PB" & key, room, "TB" & key, "SB" & key)))
        ' A client that is not signed in gets "F", and no call is recorded for patient PA+key.
        Assert.Equal("F", Await Site.CallMethod(Site.NewClient(), "CallDispense", "ptno", "PA" & key, "room", room, "token", "TA" & key, "bmcslno", "SA" & key))
        Assert.Equal(0L, CLng(Site.Sql("SELECT COUNT(*) FROM TV_CALL WHERE PT_NO = @p0", "PA" & key)))
    End Function
End Class
