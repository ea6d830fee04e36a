Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports Cylaza.Mediware.CAS.Domain
Imports Cylaza.Mediware.CAS.Core

''' <summary>
''' Page for the pharmacy dispensing queue: it lists bills for a date range, outlet, bill number,
''' patient and pending/completed status, lets staff call a patient from a row to a chosen display
''' room, shows a popup with that patient's details, and saves the bill as dispensed. Row values
''' move into page-level hidden fields when a patient is called, and the later save postback reads
''' them from there.
''' </summary>
Public Class TV_TVPharmacyDispensing
    Inherits System.Web.UI.Page

#Region "Global Declaration"
    ''' <summary>
    ''' Shared helper used throughout for session checks, date parsing, logging and sending client
    ''' script with the response; the catch blocks create their own local instance instead.
    ''' </summary>
    Dim _GenFun As New GenFunction
    ''' <summary>
    ''' Page-level business object used by FillDdlRooms and FillRepeater; callpt, btnTempSave and
    ''' the shared web methods create their own instance.
    ''' </summary>
    Dim _TVDisplaySystemBLL As New TVDisplaySystemBLL
#End Region

#Region "Page Event"
    ''' <summary>
    ''' In the "PB" module the outlet comes from Session("phcode") and the list loads at once.
    ''' Elsewhere the user must pick an outlet and press Search. The room dropdown is filled only on
    ''' the first request and keeps its items through view state after that.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Request("Module") = "PB" Then
            _GenFun.CheckSession()
        Else
            _GenFun.CheckTVSession()
        End If

        If Not IsPostBack Then
            ' "/" in a custom .NET date format is replaced by the culture's date separator, so the
            ' text matches the "dd/MM/yyyy" parse in FillRepeater only when that culture uses "/".
            txtFrom.Value = Date.Now.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InstalledUICulture)
            txtTo.Value = Date.Now.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InstalledUICulture)

            If Request("Module") = "PB" Then
                Dim _PharmacyBLL As New Cylaza.Mediware.CAS.Domain.PharmacyBLL
                Dim dtout As New DataTable

                ' Filter text handed to GetOutletDetails, built from the session outlet code.
                Dim sFilter As String = " OU_CODE='" & Session("phcode") & "' "
                dtout = _PharmacyBLL.GetOutletDetails(sFilter)

                ' If no outlet row matches, the outlet box stays empty and editable. FillRepeater
                ' then runs with an empty outlet code.
                If dtout.Rows.Count > 0 Then
                    txtOutlet.Value = dtout.Rows(0)("OUC_DESC").ToString()
                    hdnOutlet.Value = dtout.Rows(0)("OU_CODE").ToString()
                    txtOutlet.Disabled = True
                End If
                ' Runs after hdnOutlet is set, so the first list is already limited to the session
                ' outlet.
                Call FillRepeater()
            End If
            ' Called after the outlet prefill because FillDdlRooms reads hdnOutlet to choose the
            ' rooms.
            Call FillDdlRooms()
        End If

    End Sub

#End Region

#Region "Method"
    ''' <summary>
    ''' Loads "PDR" display rooms for the session HoCode into ddlRooms, limited to the outlet only
    ''' when both the outlet text and its hidden code are set. Index 0 is always the "-Select-"
    ''' entry, which RptPharmacyDispensing_ItemCommand rejects through SelectedIndex &lt;= 0.
    ''' </summary>
    Public Sub FillDdlRooms()
        Dim OutCode As String = ""
        Try
            ' Both values must be non-empty. If the text was cleared but the hidden code remains,
            ' an empty code is passed.
            If txtOutlet.Value <> "" And hdnOutlet.Value <> "" Then
                OutCode = hdnOutlet.Value
            End If

            ' Clearing first keeps repeated calls (btndummy_ServerClick) from appending rooms to
            ' the previous list.
            ddlRooms.Items.Clear()
            Dim _dtRooms As DataTable = _TVDisplaySystemBLL.GetDisplayRoomForEqAndDoc(Session("HoCode"), "", "", "PDR", OutCode)
            If _dtRooms.Rows.Count > 0 Then
                ddlRooms.DataSource = _dtRooms
                ddlRooms.DataTextField = "TRC_DISPLAYNAME"
                ddlRooms.DataValueField = "TRN_SLNO"
                ddlRooms.DataBind()
                ' Inserted after DataBind, because DataBind rebuilds the item list and would drop
                ' an item added earlier.
                ddlRooms.Items.Insert(0, "-Select-")
            Else
                ddlRooms.Items.Insert(0, "-Select-")
            End If
        Catch ex As Exception
            Dim _GenFun As New GenFunction
            ' The error is only logged. The dropdown may be left cleared with no "-Select-" entry.
            _GenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Reads the search fields, checks the date range, queries the bills and binds them to the
    ''' repeater. It also toggles the client-side "divRpt" block and the server-side no-content
    ''' panel so that only one of them is visible.
    ''' </summary>
    Private Sub FillRepeater()

        Dim dtFrom As Date
        Dim OutCode As String = ""
        Dim dtUp As Date

        Try

            ' dtFrom and dtUp are handed to ConvertToDate to receive the parsed "dd/MM/yyyy" dates
            ' used in the range check and the query.
            _GenFun.ConvertToDate(txtFrom.Value, dtFrom, "dd/MM/yyyy")
            _GenFun.ConvertToDate(txtTo.Value, dtUp, "dd/MM/yyyy")

            ' Equal dates pass. From 05/03/2024 with To 04/03/2024 is rejected with a warning, and
            ' the previously bound rows stay on screen.
            If dtFrom > dtUp Then
                _GenFun.RunScript(Me, "ShowError('Warning','To date must be greater than From date.');", True)
                Exit Sub
            End If


            If txtOutlet.Value <> "" And hdnOutlet.Value <> "" Then
                OutCode = hdnOutlet.Value
            End If

            Dim _dtBills As DataTable

            Dim Modules As String = ""

            ' The Module value is passed only when the request carries one; otherwise an empty
            ' string goes to the query.
            If Len(Request("Module")) > 0 Then
                Modules = Request("Module")
            End If
            ' The converted patient number is written back into the box, so the user sees the form
            ' that was actually searched.
            If txtPatientID.Value.Trim() <> "" Then
                Dim patientBLL As New PatientBLL
                txtPatientID.Value = patientBLL.PatientNumberConvert(txtPatientID.Value.Trim())
            End If

            Dim Types As String = ""

            ' A ticked Pending box queries type "P"; an unticked box queries "C".
            If ChkPending.Checked = True Then
                Types = "P"
            Else
                Types = "C"
            End If

            _dtBills = _TVDisplaySystemBLL.GetPharmacyDispensingDetl(dtFrom, dtUp, txtBillNO.Value, OutCode.Trim(), Modules, txtPatientID.Value, txtPatientName.Value, Types)
            ' Both display paths register a script and set DivNoContent, keeping the client block
            ' and the server panel in step.
            If Not IsNothing(_dtBills) And _dtBills.Rows.Count > 0 Then

                _GenFun.RunScript(Me, "$('#divRpt').css('display', 'block');", True)
                DivNoContent.Visible = False
                RptPharmacyDispensing.DataSource = _dtBills
                RptPharmacyDispensing.DataBind()
            Else
                _GenFun.RunScript(Me, "$('#divRpt').css('display', 'none');", True)
                DivNoContent.Visible = True
                ' Binding Nothing empties the repeater, so rows from an earlier search don't
                ' remain after a search with no results.
                RptPharmacyDispensing.DataSource = Nothing
                RptPharmacyDispensing.DataBind()
            End If
        Catch ex As Exception
            Dim _GenFun As New GenFunction
            _GenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try


    End Sub

#End Region

#Region "Events"
    ''' <summary>
    ''' Search needs outlet text. In the "PB" module that text is prefilled in Page_Load.
    ''' </summary>
    Protected Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        If txtOutlet.Value = "" Then
            _GenFun.RunScript(Me, "ShowError('Warning','Please select Outlet');", True)
        Else
            FillRepeater()
        End If
    End Sub

#End Region

#Region "Method"

    ''' <summary>
    ''' Shows the dispensing popup and its background overlay on the client after this response.
    ''' </summary>
    Private Sub dispDiv()
        Dim _jsString As String = "$('#divDispensing').show();$('#divBackground').show();"
        _GenFun.RunScript(Me, _jsString, True)
    End Sub

    ''' <summary>
    ''' Hides the popup and overlay that dispDiv shows.
    ''' </summary>
    Private Sub hideDiv()
        Dim _jsString As String = "$('#divDispensing').hide();$('#divBackground').hide();"
        _GenFun.RunScript(Me, _jsString, True)
    End Sub
#End Region

#Region "Events"

    ''' <summary>
    ''' The room check runs before CommandName is examined, so every command is blocked until a room
    ''' is chosen. For "CallPt" the row's hidden values are copied into page fields, the call is
    ''' recorded through callpt, and the popup HTML is built and shown.
    ''' </summary>
    Protected Sub RptPharmacyDispensing_ItemCommand(source As Object, e As RepeaterCommandEventArgs) Handles RptPharmacyDispensing.ItemCommand
        Dim strsex As String = ""
        Dim stradd1 As String = ""
        Dim stradd2 As String = ""
        Dim stradd3 As String = ""
        Dim strdoctor As String = ""
        Dim numamount As Double = 0.0
        Dim strImage As String = ""
        Dim _HospitalSetting As New HospitalSettingsDto
        Dim _SettingsBLL As New SettingsBLL
        ' SelectedIndex 0 is the "-Select-" placeholder added by FillDdlRooms; -1 means the list
        ' has no items.
        If ddlRooms.SelectedIndex <= 0 Then
            _GenFun.RunScript(Me, "ShowError('Warning','Please select room from the dropdown');", True)
            Exit Sub
        End If
        Try
            If e.CommandName = "CallPt" Then
                hdnPTNo.Value = CType(e.Item.FindControl("hdnPTno"), HtmlInputHidden).Value.Trim()
                hdnPtname.Value = CType(e.Item.FindControl("hdnPTname"), HtmlInputHidden).Value.Trim()
                hdncounter.Value = CType(e.Item.FindControl("hdnCNCode"), HtmlInputHidden).Value.Trim()
                ' This overwrites the page's outlet code with the row's outlet. Later room loads
                ' and searches then use that outlet.
                hdnOutlet.Value = CType(e.Item.FindControl("hdnOUCode"), HtmlInputHidden).Value.Trim()
                hdnTokenNo.Value = CType(e.Item.FindControl("hdnTokenNo"), HtmlInputHidden).Value.Trim()
                hidbmccacr.Value = CType(e.Item.FindControl("hdnbmccacr"), HtmlInputHidden).Value.Trim()
                hidbmcslno.Value = CType(e.Item.FindControl("hdnbmcslno"), HtmlInputHidden).Value.Trim()
                hidBmno.Value = CType(e.Item.FindControl("hdnBmno"), HtmlInputHidden).Value.Trim()
                Dim strage As String = CType(e.Item.FindControl("hdnAge"), HtmlInputHidden).Value.Trim()
                strsex = CType(e.Item.FindControl("hdnSex"), HtmlInputHidden).Value.Trim()
                stradd1 = CType(e.Item.FindControl("hdnAdd1"), HtmlInputHidden).Value.Trim()
                stradd2 = CType(e.Item.FindControl("hdnAdd2"), HtmlInputHidden).Value.Trim()
                stradd3 = CType(e.Item.FindControl("hdnAdd3"), HtmlInputHidden).Value.Trim()
                strdoctor = CType(e.Item.FindControl("hdnDoctor"), HtmlInputHidden).Value.Trim()
                ' With implicit VB conversion, non-numeric text throws here. The catch below logs
                ' it, and the popup is not shown.
                numamount = CType(e.Item.FindControl("hdnAmount"), HtmlInputHidden).Value.Trim()
                strImage = CType(e.Item.FindControl("hdnImage"), HtmlInputHidden).Value.Trim()
                Dim sbheader As New System.Text.StringBuilder
                ' Hospital settings supply WebImagePath, which is used to build the patient photo
                ' URL.
                _HospitalSetting = _SettingsBLL.GetHospitalSettings()

                sbheader.AppendLine("<h3 class='EntryDivH3'>Pharmacy Dispense Calling</h3>")
                sbheader.AppendLine("<div>")

                sbheader.AppendLine("<div class='bedshift_popup_lft' id='divLeft' style='width: 68%; float: left;margin-top: -11px; height: 265px; border: 1px solid rgba(53, 79, 24, 0.52); box-shadow: 6px 6px 5px #A19A9A;'>")
                sbheader.AppendLine("<div class='bedshift_popup_lft' id='divLeft' style='width: 60%; float: left;margin-left: 15px;font-size: 14px;font-weight:bolder;'>")
                sbheader.AppendLine("<table>")

                ' Only the token row is left out when it has no value; the other rows are always
                ' written, with empty cells when their values are blank.
                If Len(Me.hdnTokenNo.Value) > 0 Then
                    sbheader.AppendLine("<tr>")
                    sbheader.AppendLine("<td style='width: 65%;height: 25px;'>Token No.:")
                    sbheader.AppendLine("</td>")
                    sbheader.AppendLine("<td style='color:red;'>")
                    sbheader.AppendLine("<span class='spnToken'>")
                    sbheader.AppendLine(HttpUtility.HtmlEncode(hdnTokenNo.Value.Trim()))
                    sbheader.AppendLine("</span>")
                    sbheader.AppendLine("</td>")
                    sbheader.AppendLine("</tr>")
                End If
                sbheader.AppendLine("<tr>")
                sbheader.AppendLine("<td style='width: 65%;height: 25px;'>Bill#:")
                sbheader.AppendLine("</td>")
                sbheader.AppendLine("<td style='color:red;'>")
                If Len(hidBmno.Value) > 0 Then
                    sbheader.AppendLine(HttpUtility.HtmlEncode(hidBmno.Value.Trim()))
                End If
                sbheader.AppendLine("</td>")
                sbheader.AppendLine("</tr>")

                sbheader.AppendLine("<tr>")
                sbheader.AppendLine("<td style='width: 65%;height: 25px;'>Patient#:")
                sbheader.AppendLine("</td>")
                sbheader.AppendLine("<td style='color:red;'>")
                If Len(hdnPTNo.Value) > 0 Then
                    sbheader.AppendLine(HttpUtility.HtmlEncode(hdnPTNo.Value.Trim()))
                End If
                sbheader.AppendLine("</td>")
                sbheader.AppendLine("</tr>")

                sbheader.AppendLine("<tr>")
                sbheader.AppendLine("<td style='width: 65%;height: 25px;'>Name:")
                sbheader.AppendLine("</td>")
                sbheader.AppendLine("<td style=''>")
                If Len(Me.hdnPtname.Value) > 0 Then
                    ' ProperCase capitalises each word, e.g. "MAIN STREET" becomes "Main Street";
                    ' the result is HTML-encoded afterwards.
                    sbheader.AppendLine(HttpUtility.HtmlEncode(StrConv(hdnPtname.Value.Trim(), VbStrConv.ProperCase)))
                End If
                sbheader.AppendLine("</td>")
                sbheader.AppendLine("</tr>")

                sbheader.AppendLine("<tr>")
                sbheader.AppendLine("<td style='width: 65%;height: 25px;'>Gender/Age:")
                sbheader.AppendLine("</td>")
                sbheader.AppendLine("<td>")
                If Len(strsex) > 0 Then
                    ' Append without a line break keeps gender and age together in one cell, e.g.
                    ' "M" and "45" give "M/45"; a missing gender gives "/45".
                    sbheader.Append(HttpUtility.HtmlEncode(strsex))
                End If
                If Len(strage) > 0 Then
                    sbheader.Append("/" + HttpUtility.HtmlEncode(strage))
                End If
                sbheader.AppendLine("</td>")
                sbheader.AppendLine("</tr>")

                sbheader.AppendLine("<tr>")
                sbheader.AppendLine("<td style='width: 65%;height: 25px;'>Address:")
                sbheader.AppendLine("</td>")
                sbheader.AppendLine("<td>")
                If Len(stradd1) > 0 Then
                    sbheader.AppendLine(HttpUtility.HtmlEncode(StrConv(stradd1, VbStrConv.ProperCase)))
                End If
                sbheader.AppendLine("</td>")
                sbheader.AppendLine("</tr>")

                sbheader.AppendLine("<tr>")
                sbheader.AppendLine("<td>")
                sbheader.AppendLine("</td>")
                sbheader.AppendLine("<td>")
                If Len(stradd2) > 0 Then
                    sbheader.AppendLine(HttpUtility.HtmlEncode(StrConv(stradd2, VbStrConv.ProperCase)))
                End If
                sbheader.AppendLine("</td>")
                sbheader.AppendLine("</tr>")

                sbheader.AppendLine("<tr>")
                sbheader.AppendLine("<td>")
                sbheader.AppendLine("</td>")
                sbheader.AppendLine("<td>")
                If Len(stradd3) > 0 Then
                    sbheader.AppendLine(HttpUtility.HtmlEncode(StrConv(stradd3, VbStrConv.ProperCase)))
                End If
                sbheader.AppendLine("</td>")
                sbheader.AppendLine("</tr>")

                sbheader.AppendLine("</table>")
                sbheader.AppendLine("</div>")

                sbheader.AppendLine("<div class='bedshift_popup_lft' id='divLeft' style='width: 13%; float: right;margin-top: 2%;padding-right:50px;'>")
                sbheader.AppendLine("<div style='height: 68px;'>")
                If Len(strImage) > 0 Then
                    ' The photo is loaded from WebImagePath plus "/PatientPhoto/" plus the encoded
                    ' file name. When there is no image name, the placeholder picture is used.
                    sbheader.AppendLine("<img src='" + _HospitalSetting.WebImagePath + "/PatientPhoto/" + HttpUtility.HtmlEncode(strImage) + "' style='width:50px;' id='imgPatient'/>")
                Else
                    sbheader.AppendLine("<img src='img/nophoto.png' style='width:50px;' id='imgPatient'/>")
                End If
                sbheader.AppendLine("</div>")

                sbheader.AppendLine("</div>")
                sbheader.AppendLine("</div>")

                sbheader.AppendLine("<div class='bedshift_popup_lft' id='divLeft' style='width: 28%;margin-left: 2%; float: left; height: 265px;margin-top: -11px; border: 1px solid rgba(53, 79, 24, 0.52);box-shadow: 6px 6px 5px #A19A9A;'>")

                sbheader.AppendLine("<div style='height: 77px;'>")
                ' The markup is plain text placed into InnerHtml, so runat='server' here creates
                ' no server control. These elements exist only in the browser.
                sbheader.AppendLine(" <img id='btnclptnt' runat='server'  src='../Img/callpatient.png' alt='Edit img' Style='padding: 1px;margin-left: 37px; margin-top: 1px;cursor:pointer;'  class='NewButton editbtn' />")
                sbheader.AppendLine("</div>")
                sbheader.AppendLine("<div style='margin-left: 37px;'>")
                sbheader.AppendLine("<table>")

                sbheader.AppendLine("<tr>")
                sbheader.AppendLine("<td style='width: 15%;height: 25px;'>Doctor:")
                sbheader.AppendLine("</td>")
                sbheader.AppendLine("<td style='font-weight:bolder;'>")
                If Len(strdoctor) > 0 Then
                    sbheader.AppendLine(HttpUtility.HtmlEncode(strdoctor))
                End If
                sbheader.AppendLine("</td>")
                sbheader.AppendLine("</tr>")

                sbheader.AppendLine("<tr>")
                sbheader.AppendLine("<td style='width: 15%;height: 25px;'>Amount:")
                sbheader.AppendLine("</td>")
                sbheader.AppendLine("<td style='font-weight:bolder;'>")
                If Len(numamount) > 0 Then
                    sbheader.AppendLine("<span class='spnDispensing'>")
                    sbheader.AppendLine(numamount)
                    sbheader.AppendLine("</span>")
                End If
                sbheader.AppendLine("</td>")
                sbheader.AppendLine("</tr>")

                sbheader.AppendLine("</table>")
                sbheader.AppendLine("</div>")
                sbheader.AppendLine("<div style='margin-left: 37px;height: 41px;font-size: 14px;font-weight:bolder;'>")
                ' The Dispensed box starts checked. It is a client-only element, so the server
                ' never reads its state.
                sbheader.AppendLine("<input type='checkbox' id='chkDispensed' checked='checked' runat='server' />&nbsp;&nbsp;&nbsp; <label title='Dispensed' for='chkDispensed'>Dispensed</label>")
                sbheader.AppendLine("</div>")
                sbheader.AppendLine("<div style='margin-left: 37px;'>")
                ' Save and Close are client-only inputs; no server handler is bound to them in
                ' this class.
                sbheader.AppendLine("<input type='Button' ID='btSave' class='NewButton' runat='server' Value='Save' ToolTip='Save' Style='margin-right: 5px; width: 60px;' />")
                sbheader.AppendLine("<input type='Button' ID='btnClose' class='NewButton' runat='server' Value='Close' ToolTip='Close' Style='margin-right: 5px; width: 60px;' />")
                sbheader.AppendLine("</div>")

                sbheader.AppendLine("<div style='margin-left: 37px;'>")
                sbheader.AppendLine("</div>")

                sbheader.AppendLine("</div>")
                sbheader.AppendLine("</div>")

                ' The call is recorded before the popup is shown. If callpt fails, it shows an
                ' error and calls dispDiv itself, and the popup still appears with its contents.
                callpt() 'call the procedure TV_SavePatient
                dispDiv()
                ' The finished HTML replaces the popup container's contents in this response,
                ' which the dispDiv script then makes visible.
                divDispensing.InnerHtml = sbheader.ToString()
            End If
        Catch ex As Exception
            Dim _GenFun As New GenFunction
            _GenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Records the call of the current patient to the selected room, using the token and bill
    ''' serial saved in hidden fields by RptPharmacyDispensing_ItemCommand. Nothing happens if the
    ''' UserCode session is missing.
    ''' </summary>
    Private Sub callpt()
        Try
            Dim _TVDisplaySystemBLL = New TVDisplaySystemBLL
            Dim isValid As Boolean
            If IsNothing(System.Web.HttpContext.Current.Session("UserCode")) Then
                Return
            End If

            isValid = _TVDisplaySystemBLL.TV_SavePatient(Me.hdnPTNo.Value, Me.ddlRooms.SelectedValue.Trim(), Me.hdnTokenNo.Value, Me.hidbmcslno.Value)

            ' A successful call shows no message; only a failure is reported to the user.
            If isValid Then '------Checks boolean condition
            Else
                _GenFun.RunScript(Me, "ShowError('Error','Error on Saving');", True)
                dispDiv() 'displays the div
            End If
        Catch ex As Exception
            Dim _GenFun As New GenFunction
            _GenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Saves the bill or bills held in hidbmcslno against the current patient, user and location.
    ''' On success it hides the popup and reloads the list; on failure it keeps the popup open with
    ''' an error.
    ''' </summary>
    Protected Sub btnTempSave_ServerClick(sender As Object, e As EventArgs) Handles btnTempSave.ServerClick
        Try
            Dim _TVDisplaySystemBLL = New TVDisplaySystemBLL
            Dim isValid As Boolean
            If IsNothing(System.Web.HttpContext.Current.Session("UserCode")) Then
                Return
            End If

            Dim UserId As String = System.Web.HttpContext.Current.Session("UserCode")
            Dim LocationCode As String = System.Web.HttpContext.Current.Session("HoCode")
            ' Quotes are doubled and each comma becomes "','", so "12,15" turns into "12','15",
            ' ready to sit inside a quoted list. The escaped value is also stored back in the
            ' hidden field.
            Me.hidbmcslno.Value = Me.hidbmcslno.Value.Replace("'", "''").Replace(",", "','")

            isValid = _TVDisplaySystemBLL.TV_SaveDataBill(Me.hidbmcslno.Value, Me.hdnPTNo.Value, UserId, LocationCode)

            If isValid Then '------Checks boolean condition
                ' Success refreshes the list with the current search fields, so the list reflects
                ' the save.
                _GenFun.RunScript(Me, "ShowError('Info','Data Saved Successfully');", False)
                hideDiv()
                FillRepeater()
            Else
                _GenFun.RunScript(Me, "ShowError('Error','Error on Saving');", True)
                dispDiv() 'displays the div
            End If

        Catch ex As Exception
            Dim _GenFun As New GenFunction
            _GenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

#End Region

#Region "WebMethod"
    ''' <summary>
    ''' Returns an HTML list of outlets for the client autocomplete. An expired HoCode session
    ''' returns a single red "Session Expired" item, and a Type other than "Outlet" returns an empty
    ''' string.
    ''' </summary>
    <System.Web.Services.WebMethod()>
    Public Shared Function LoadAjax(ByVal paramData As Dictionary(Of String, String)) As String
        Dim dt As New DataTable

        Dim sbAuto As New System.Text.StringBuilder
        sbAuto.Append("")
        Try
            If IsNothing(System.Web.HttpContext.Current.Session("HoCode")) Then
                sbAuto.AppendLine("<Ul>")
                sbAuto.AppendLine("<li><a><span style='color:red'>Session Expired</span></a><li>")
                sbAuto.AppendLine("</Ul>")
                Return sbAuto.ToString()
            End If

            Select Case paramData("Type")

                Case "Outlet"
                    Dim _TVDisplaySystem = New TVDisplaySystemBLL

                    ' The filter is upper-cased and its quotes doubled before being handed to the
                    ' outlet lookup.
                    dt = _TVDisplaySystem.GetOutletforDispensing(paramData("sFilter").ToUpper().Replace("'", "''"))

                    If dt.Rows.Count > 0 Then
                        sbAuto.AppendLine("<Ul>")
                    End If

                    For Each dr As DataRow In dt.Rows
                        ' Each item calls InsertOutlet with the description (single quotes escaped
                        ' for the JavaScript string) and the code. Regex.Escape makes the typed
                        ' text match literally and without regard to case. The match is replaced
                        ' by the typed text itself, so "med" typed against "CENTRAL MEDICAL" shows
                        ' "CENTRAL med ICAL" with "med" in red.
                        sbAuto.AppendLine("<li><a href=""javascript:void(0)"" onclick=""javascript:InsertOutlet('" & dr("OUC_DESC").Replace("'", "\'") & "','" & dr("OU_CODE") & "');"">" & Regex.Replace(dr("OUC_DESC").ToString(), Regex.Escape(paramData("sFilter")), "<span style='color:red'>" + HttpUtility.HtmlEncode(paramData("sFilter")) + "</span>", RegexOptions.IgnoreCase) & "</a></li>")
                    Next

                    If dt.Rows.Count > 0 Then
                        sbAuto.AppendLine("</Ul>")
                    End If

            End Select

            Return sbAuto.ToString()

        Catch ex As Exception
            Dim _GenFun As New GenFunction
            _GenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            Return 0
        End Try
    End Function
#End Region

#Region "Event"

    ''' <summary>
    ''' Lets the client reload the room dropdown on a postback, for example after an outlet has been
    ''' chosen through the autocomplete.
    ''' </summary>
    Protected Sub btndummy_ServerClick(sender As Object, e As EventArgs) Handles btndummy.ServerClick
        Call FillDdlRooms()
    End Sub
#End Region
#Region "WebMethod"
    ''' <summary>
    ''' AJAX form of callpt: it records a patient call from the posted ptno, room, token and bmcslno
    ''' values. It returns "S" on success and "F" when the session is missing, the save fails or an
    ''' exception is logged.
    ''' </summary>
    <System.Web.Services.WebMethod()>
    Public Shared Function CallDispense(ByVal paramData As Dictionary(Of String, String)) As String

        Try

            Dim _TVDisplaySystemBLL = New TVDisplaySystemBLL
            Dim isValid As Boolean
            If IsNothing(System.Web.HttpContext.Current.Session("UserCode")) Then
                Return "F"
            End If
            isValid = _TVDisplaySystemBLL.TV_SavePatient(paramData("ptno"), paramData("room"), paramData("token"), paramData("bmcslno"))

            If isValid Then '------Checks boolean condition
                Return "S"
            End If

            Return "F"

        Catch ex As Exception
            Dim _GenFun As New GenFunction
            _GenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            Return "F"
        End Try


    End Function
#End Region
End Class
