Imports System.Text.RegularExpressions

''' <summary>Calling a patient from the list and recording the dispensing.</summary>
Public Class DispensingTests

    ''' <summary>Signs in at location L+key as user U+key, lists bill BA+key and posts its Call button with the room chosen.</summary>
    Private Shared Async Function CallFromTheList(client As HttpClient, key As String, room As String) As Task(Of String)
        ' Both UserCode and HoCode are put in the session, since saving records the user as
        ' BMC_DISPUSER.
        Dim page As String = Await Site.SignIn(client, "UserCode=U" & key & "&HoCode=L" & key)
        ' Narrowing by bill number BA+key leaves a single bill, so the Call button posted below is
        ' the first repeater row's (ctl01).
        Dim listed As String = Await Site.Search(client, page, key, "txtBillNO", "BA" & key)
        ' The room's value is read from the listed page, because TRN_SLNO is generated by the
        ' database; a Nothing room leaves "-Select-" chosen.
        If room IsNot Nothing Then room = Regex.Match(listed, "<option value=""(\d+)"">Room " & key).Groups(1).Value
        Return Await Site.PostBack(client, listed, "ddlRooms", If(room, "-Select-"), "RptPharmacyDispensing$ctl01$btnCall", "Call")
    End Function

    ''' <summary>
    ''' Counts calls of bill A (patient PA, token TA, serial SA) to this key's room, which is 1
    ''' after one Call and 0 when none was recorded.
    ''' </summary>
    Private Shared Function Calls(key As String) As Long
        Return CLng(Site.Sql("SELECT COUNT(*) FROM TV_CALL C JOIN TV_ROOM R ON R.TRN_SLNO = C.TRN_SLNO" &
                             " WHERE C.PT_NO = @p0 AND R.TRC_DISPLAYNAME = @p1 AND C.TCC_TOKENNO = @p2 AND C.BMC_SLNO = @p3",
                             "PA" & key, "Room " & key, "TA" & key, "SA" & key))
    End Function

    <Fact>
    Public Async Function CallingAPatientShowsThePopUpAndRecordsTheCallForTheTV() As Task
        Dim key As String = Site.Seed()
        Dim popUp As String = Await CallFromTheList(Site.NewClient(), key, "Room")
        ' Only the pop-up's markup, from divDispensing up to UpdatePanel2, is checked for the
        ' bill's token, numbers, name, amount and Save button.
        Dim dispensing As String = Regex.Match(popUp, "<div id=""divDispensing"">(.*?)<div id=""UpdatePanel2""", RegexOptions.Singleline).Groups(1).Value
        For Each shown As String In {"TA" & key, "BA" & key, "PA" & key, "Anna A" & key.ToLower(), "125.5", "ID='btSave'"}
            Assert.Contains(shown, dispensing)
        Next
        ' The seeded doctor text holds "&", which the page must HTML-encode; the raw text must not
        ' appear anywhere in the response.
        Assert.Contains("Dr Rao &amp; Dr Iyer", dispensing)
        Assert.DoesNotContain("Rao & Dr", popUp)
        Assert.Contains("$('#divDispensing').show();$('#divBackground').show();", popUp)
        Assert.Equal(1, Calls(key))

        Dim other As String = Site.Seed()
        ' A second key with no room chosen must only warn: no Save button and no TV_CALL row.
        Dim noRoom As String = Await CallFromTheList(Site.NewClient(), other, Nothing)
        Assert.Contains("ShowError('Warning','Please select room from the dropdown');", noRoom)
        Assert.DoesNotContain("ID='btSave'", noRoom)
        Assert.Equal(0, Calls(other))
    End Function

    <Fact>
    Public Async Function SavingMarksTheBillDispensedAndMovesItToCompleted() As Task
        Dim key As String = Site.Seed()
        Dim client As HttpClient = Site.NewClient()
        Dim popUp As String = Await CallFromTheList(client, key, "Room")

        ' Overriding hdnPTNo with patient PB makes the update match no row, because serial SA
        ' belongs to PA; zero rows gives "Error on Saving", and the bill stays "N".
        Dim failed As String = Await Site.PostBack(client, popUp, "__EVENTTARGET", "btnTempSave", "hdnPTNo", "PB" & key)
        Assert.Contains("ShowError('Error','Error on Saving');", failed)
        Assert.Equal("N", CStr(Site.Sql("SELECT BMC_DISPENSED FROM PHARMACY_BILL WHERE BMC_SLNO = @p0", "SA" & key)))

        ' Clearing the bill number means the list shown after saving holds all pending bills, so
        ' BA is gone and BB remains.
        Dim saved As String = Await Site.PostBack(client, popUp, "__EVENTTARGET", "btnTempSave", "txtBillNO", "")
        Assert.Contains("ShowError('Info','Data Saved Successfully');", saved)
        Assert.Equal("U" & key, CStr(Site.Sql("SELECT BMC_DISPUSER FROM PHARMACY_BILL WHERE BMC_SLNO = @p0 AND BMC_DISPENSED = 'Y'", "SA" & key)))
        Dim listed As String = Regex.Match(saved, "<div id=""divRpt"">.*?</table>", RegexOptions.Singleline).Value
        Assert.DoesNotContain("BA" & key, listed)
        Assert.Contains("BB" & key, listed)
        ' Searching with the completed status shows the saved bill again.
        Assert.Contains("BA" & key, Await Site.Search(client, saved, key, "rbStatus", "chkCompleted"))
    End Function
End Class
