Imports System.Web.Services
Imports Cylaza.Sysatro.CAS.Core
Imports Cylaza.Sysatro.CAS.Domain
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Text
Imports System.Web

Partial Class OP_VisitClosePendingList
    Inherits System.Web.UI.Page
    Dim _GenFun As New GenFunction
    Private mhcode As String = ""

    Private _FDate As DateTime
    Private _TDate As DateTime
#Region "Page Event"
    ''' <summary>
    ''' Each request disables the save button in the browser through a startup script, reads the
    ''' hospital code from session into mhcode, and then checks the session. Only the first load
    ''' runs the search and loads rights.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' This is registered again on every round trip, so the button comes back disabled after
        ' each postback, partial or full.
        _GenFun.RunScript(Me, "$('#btSave').attr('disabled', 'disabled');", True)
        ' SaveVisitCloseEntry copies mhcode into every DTO, so saving depends on this assignment
        ' having run earlier in the same request. Page_Load always runs before the button handler.
        mhcode = Session("HoCode")
        _GenFun.CheckSession()
        If Not IsPostBack Then
            ' SearchVisit runs while txtFrom and txtTo are still empty, so the first list uses
            ' today's date for both bounds. The boxes are filled only after the search.
            SearchVisit()
            LoadRights()
            Me.txtFrom.Text = New OPVisitCloseBLL().GetDate()
            Me.txtTo.Text = New OPVisitCloseBLL().GetDate()
        End If

    End Sub
#End Region

#Region "Rights Check"
    ''' <summary>
    ''' Fetches the user's menu rights for module "OP" and keeps the table in ViewState("Rights").
    ''' The save button is shown only when some row has CMENU_UNIQUEID ALLOW_VISIT_CLOSE. btnadvsav
    ''' calls this again before saving, so the check uses freshly loaded rights each time.
    ''' </summary>
    Private Sub LoadRights()
        'Check Save Button Roll to Work
        Dim objMenuBLL As New MenuBLL
        Dim dtRights As New DataTable
        dtRights = objMenuBLL.GetUserMenuData(Session("HoCode"), Session("UserCode"), Session("UserName"), "OP", "S", "")
        ViewState("Rights") = dtRights
        ' DataTable.Select returns an array, and Count > 0 means at least one matching rights row
        ' exists.
        If dtRights.Select("CMENU_UNIQUEID='ALLOW_VISIT_CLOSE'").Count > 0 Then
            btSave.Visible = True
        Else
            btSave.Visible = False
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Both dates must be present and parse as dd/MM/yyyy into _FDate and _TDate. Each failure
    ''' shows a warning, focuses the faulty box, re-registers dateload and stops before any search.
    ''' </summary>
    Protected Sub BtnShow_Click(sender As Object, e As System.EventArgs) Handles BtnShow.Click

        If Me.txtFrom.Text.Trim.Length > 0 Then
            If _GenFun.ConvertToDate(Me.txtFrom.Text.Trim, _FDate, "dd/MM/yyyy") = False Then
                _GenFun.RunScript(Me, "ShowError('Warning','Error in From Date Format !')", False)
                Me.txtFrom.Focus()
                ' Every exit path registers dateload again, as the other handlers do after a
                ' postback.
                RunScript("dateload();")
                Exit Sub
            End If
        Else
            _GenFun.RunScript(Me, "ShowError('Warning','Must Enter From Date ')", False)
            Me.txtFrom.Focus()
            RunScript("dateload();")
            Exit Sub
        End If

        If Me.txtTo.Text.Trim.Length > 0 Then
            If _GenFun.ConvertToDate(Me.txtTo.Text.Trim, _TDate, "dd/MM/yyyy") = False Then
                _GenFun.RunScript(Me, "ShowError('Warning','Error in To Date Format !')", False)
                Me.txtTo.Focus()
                RunScript("dateload();")
                Exit Sub
            End If
        Else
            _GenFun.RunScript(Me, "ShowError('Warning','Must Enter To Date ')", False)
            Me.txtTo.Focus()
            RunScript("dateload();")
            Exit Sub
        End If

        ' An inverted range, for example a From day after the To day, clears the repeater and
        ' shows the empty-data panel instead of searching. Equal dates pass and search a single
        ' day.
        If _FDate > _TDate Then
            _GenFun.RunScript(Me, "ShowError('Warning','From Date Must be Less than To Date ')", False)
            Me.txtFrom.Focus()
            rptvisit.DataSource = Nothing
            rptvisit.DataBind()
            emty_data.Visible = True
            RunScript("dateload();")
        Else
            SearchVisit()
        End If
    End Sub
    ''' <summary>
    ''' Builds a SQL filter string from the session hospital code, the date range, the patient
    ''' number and the user code. It passes the string to GetVisitPendingList, adds a Photo column,
    ''' binds the repeater and, when rows exist, fills the reason dropdowns.
    ''' </summary>
    Private Sub SearchVisit()
        Dim _HospitalSettingsBLL As New SettingsBLL
        Dim _HspSetting As New HospitalSettingsDto
        Dim strFDate As String = ""
        Dim strTDate As String = ""
        Dim strCriteria As String = ""
        Dim dtVisihist As New DataTable
        Dim _OPVisitCloseBLL As New OPVisitCloseBLL
        ' The repeater is unbound first, so an exception later leaves an empty list on screen
        ' rather than the previous results.
        rptvisit.DataSource = Nothing
        rptvisit.DataBind()

        Try

            'from date in the format '01/01/2013 00:00:00' & to date as '01/01/2014 23:59:59'
            If txtFrom.Text = "" Then
                ' An empty box falls back to today. The lower bound gets 00:00:00 and the upper
                ' bound 23:59:59, so the range spans whole days.
                strFDate = Date.Now.ToString("dd/MM/yyyy") + " 00:00:00"
            Else
                strFDate = txtFrom.Text + " 00:00:00"
            End If
            If txtTo.Text = "" Then
                strTDate = Date.Now.ToString("dd/MM/yyyy") + " 23:59:59"
            Else
                strTDate = txtTo.Text + " 23:59:59"
            End If
            ' load Visit Parameters
            _HspSetting = _HospitalSettingsBLL.GetHospitalSettings
            ' The filter always starts with the hospital code. When the session value is Nothing,
            ' the code is compared with an empty string.
            strCriteria = " VISITKEY.vsc_mhcode ='" & IIf(Session("HoCode") <> Nothing, Session("HoCode"), "") & "'"
            ' The defaults above make both strings non-empty, so the date clause is always added.
            ' Single quotes in user text are doubled before being placed in the SQL literal. TRUNC
            ' drops the time of day from VSD_DATE before the comparison.
            If strFDate.Trim.Length > 0 And strTDate.Trim.Length > 0 Then
                strCriteria = strCriteria & "and TRUNC (VISITKEY.VSD_DATE) BETWEEN TO_DATE ('" & strFDate.Replace("'", "''") & "',  'dd-MM-yyyy hh24:mi:ss') " & " And TO_DATE ('" & strTDate.Replace("'", "''") & "',  'dd-MM-yyyy hh24:mi:ss')  "
            End If
            'check for patient id values 
            Dim strPatid As String = txtPtNo.Text.Trim
            Dim _objPat As New PatientBLL
            ' A blank entry or "0" skips the patient filter. The entry is converted with
            ' PatientNumberConvert and echoed back to the box and to the client field, while the
            ' LIKE filter matches the text as typed, anywhere in PT_NO.
            If strPatid.Trim.Length > 0 And strPatid <> "0" Then
                txtPtNo.Text = _objPat.PatientNumberConvert(strPatid.Trim)
                RunScript("$('#txtPtNo').val('" & HttpUtility.JavaScriptStringEncode(txtPtNo.Text) & "')")
                strCriteria = strCriteria & " and VISITKEY.PT_NO Like ('%" & strPatid.Replace("'", "''") & "%')  "
            End If

            ' The user code comes from a hidden field, not a visible box, and is matched as a
            ' substring of visitmast.us_code.
            Dim _userCode As String = hidUserCode.Value.Trim()
            If _userCode.Trim.Length > 0 Then
                strCriteria = strCriteria & "and visitmast.us_code Like('%" & _userCode.Replace("'", "''") & "%') "
            End If


            dtVisihist = _OPVisitCloseBLL.GetVisitPendingList(strCriteria)
            Dim ImageDataColumn As DataColumn
            ImageDataColumn = New DataColumn

            ImageDataColumn.ColumnName = "Photo"

            ' Only DefaultValue is set, so every row gets the same folder path: WebImagePath
            ' followed by \PatientPhoto\.
            ImageDataColumn.DefaultValue = _HspSetting.WebImagePath & "\PatientPhoto\"

            ' The column is added after the query returns, so the business layer does not have to
            ' supply it.
            dtVisihist.Columns.Add(ImageDataColumn)

            ' An empty result still binds the empty table, so the repeater renders no items
            ' alongside the emty_data panel and the warning.
            If dtVisihist.Rows.Count = 0 Then
                rptvisit.Visible = True
                rptvisit.DataSource = dtVisihist
                rptvisit.DataBind()
                emty_data.Visible = True
                _GenFun.RunScript(Me, "ShowError('Warning','No details found in given criteria');", False)
                txtPtNo.Focus()
                RunScript("dateload();")
            Else
                emty_data.Visible = False
                rptvisit.DataSource = dtVisihist
                rptvisit.DataBind()
                ' The row count goes to a hidden field, and setPageNation is registered as a
                ' startup script for the client-side paging.
                hdgrowscount.Value = dtVisihist.Rows.Count
                RunScript("dateload();")

                _GenFun.RunScript(Me, "setPageNation();", True)
                ' This must follow DataBind, because find_reason looks up drp_reason inside the
                ' bound repeater items.
                find_reason()
            End If

        Catch ex As Exception
            ' The log entry holds the method name, the message and the raw URL, while the user
            ' sees only a generic error.
            _GenFun.AddToLogFile("Method : " & System.Reflection.MethodInfo.GetCurrentMethod.Name & _
                                            " , Exception: " & ex.Message _
                                            & " Exception Path : " & Web.HttpContext.Current.Request.RawUrl(), ex, "", "")
            dtVisihist.Dispose()
            _GenFun.RunScript(Me, "ShowError('Error','The visits could not be loaded')", False)
        End Try
    End Sub


    ''' <summary>
    ''' For each repeater item, loads the closing reasons with GetClosingReason("") and binds them
    ''' to that item's drp_reason, with RSC_DESC as text and RS_CODE as value. The reasons are
    ''' queried once per item. An empty reason table leaves that dropdown unbound and registers a
    ''' warning for each item.
    ''' </summary>
    Private Sub find_reason()
        For i As Integer = 0 To rptvisit.Items.Count - 1
            Dim _VisitBLL As New VisitBLL
            Dim _DrpdwnControl As DropDownList
            Dim dt As New DataTable
            dt = _VisitBLL.GetClosingReason("")

            If dt.Rows.Count > 0 Then
                _DrpdwnControl = DirectCast(rptvisit.Items(i).FindControl("drp_reason"), DropDownList)
                _DrpdwnControl.DataSource = dt
                _DrpdwnControl.DataTextField = "RSC_DESC"
                _DrpdwnControl.DataValueField = "RS_CODE"
                _DrpdwnControl.DataBind()
                ' The placeholder is inserted after DataBind, which would otherwise replace it. A
                ' row the user never changes posts back the value "empty" as its reason.
                _DrpdwnControl.Items.Insert(0, New ListItem("--select--", "empty"))
                _DrpdwnControl.SelectedIndex = 0
            Else
                _GenFun.RunScript(Me, "ShowError('Warning','Closing Reasons empty');", False)
            End If

        Next
    End Sub

    ''' <summary>
    ''' A page method called from client script with the keys vscslno, docode and ptnum. It returns
    ''' a dictionary with docode, msg and pendbills. It returns Nothing on any exception, including
    ''' a missing key or a missing hospital record.
    ''' </summary>
    <WebMethod()>
    Public Shared Function GetOPBills(ByVal paramData As Dictionary(Of String, String)) As Dictionary(Of String, String)
        Dim _ChecklinkDic As New Dictionary(Of String, String)
        Dim _OPVisitcloseBLL As New OPVisitCloseBLL
        Dim dtdetails As New DataTable
        Dim _Vscslno As String = ""
        Dim _HospitalD As New HospitalDto
        Dim _HospitalB As New HospitalBLL
        Dim _Criteria As New Criteria
        Dim _ObjGen As New GenFunction
        Dim dt As New DataTable
        Dim _Value As Decimal
        Dim dic As Dictionary(Of String, String)
        Dim tbl As New StringBuilder()
        Dim grantot As Double
        Dim _count As Integer = 0

        Try

            ' The first hospital record supplies the number of decimal places, and Retrieve must
            ' return at least one record or the catch returns Nothing.
            _HospitalD = _HospitalB.Retrieve(_Criteria)(0)

            ' HospitalDecimal sets how many digits FormatNumber shows after the decimal point. For
            ' example, with 2 an amount of 12.5 renders as 12.50.
            _Value = Convert.ToDecimal(_HospitalD.HospitalDecimal)

            _Vscslno = paramData.Item("vscslno")
            dtdetails = _OPVisitcloseBLL.GetOPBills(_Vscslno, paramData.Item("docode"), "")

            ' Any row from GetOPBills means bills are still uncollected. In that case docode comes
            ' from the first row and msg embeds that row's 'OPBILLS' column. With no rows, docode
            ' is "0" and msg is empty, which the caller can test for.
            If dtdetails.Rows.Count > 0 Then
                _ChecklinkDic.Add("docode", dtdetails.Rows(0)("do_code").ToString)
                _ChecklinkDic.Add("msg", "Can't Close the Visit," & dtdetails.Rows(0)("'OPBILLS'").ToString & "Yet Not Collected")
            Else
                _ChecklinkDic.Add("docode", "0")
                _ChecklinkDic.Add("msg", "")
            End If

            ' The same vscslno is used here, and ptnum is trimmed before the bill lookup.
            dt = _OPVisitcloseBLL.GetBillDetails(paramData.Item("vscslno"), paramData.Item("ptnum").Trim())
            If dt.Rows.Count > 0 Then


                ' An outer four-column table holds the patient ID and name from the first row,
                ' then thin black separator rows, then a nested eight-column bill table.
                tbl.AppendLine("    <table id='tblvisitbill'>")
                tbl.AppendLine("     <tbody >")
                tbl.AppendLine(" <tr>")
                ' Text from the database is HTML-encoded. The serial number, the formatted date
                ' and the amounts are produced here, so they are written as they are.
                tbl.AppendLine("<td> Patient ID : " & HttpUtility.HtmlEncode(dt.Rows(0)("PT_NO").ToString) & "</td>")
                tbl.AppendLine("<td> Patient Name : " & HttpUtility.HtmlEncode(dt.Rows(0)("pt_ptname").ToString))
                tbl.AppendLine("</td>")
                tbl.AppendLine("<td></td>")
                tbl.AppendLine("<td></td>")

                tbl.AppendLine(" </tr>")
                tbl.AppendLine("<tr style='background-color :Black  ; height :.5px;'>")

                tbl.AppendLine("<td colspan ='4'>")

                tbl.AppendLine("</td>")
                tbl.AppendLine("</tr>")

                tbl.AppendLine(" <tr>")
                tbl.AppendLine("<td colspan ='4'>")
                tbl.AppendLine("    <table>")

                tbl.AppendLine("    <thead>")
                tbl.AppendLine("      <tr>")
                tbl.AppendLine("        <th> Sl#</th>")
                tbl.AppendLine("        <th> Type</th>")
                tbl.AppendLine("        <th>Bill#</th>")
                tbl.AppendLine("        <th>Bill Date</th>")
                tbl.AppendLine("        <th>Counter</th>")
                tbl.AppendLine("        <th>Amount</th>")
                tbl.AppendLine("        <th>Insured</th>")
                tbl.AppendLine("        <th>User</th>")
                tbl.AppendLine("      </tr>")
                tbl.AppendLine("     </thead>")
                tbl.AppendLine("     <tbody >")

                tbl.AppendLine("<tr style='background-color :Black  ; height :.5px;'>")

                tbl.AppendLine("<td colspan ='8'>")

                tbl.AppendLine("</td>")
                tbl.AppendLine("</tr>")

                ' _count numbers rows from 1, and grantot sums NETAMT as a Double. For example,
                ' amounts of 100.25 and 50 give a grand total of 150.25, shown with the hospital's
                ' decimal places.
                For Each drow1 As DataRow In dt.Rows
                    _count = _count + 1
                    tbl.AppendLine("<tr>")
                    tbl.AppendLine("<td>" & _count & "</td>")
                    tbl.AppendLine("<td style='width: 35%;'>" & HttpUtility.HtmlEncode(Convert.ToString(drow1("type"))) & "</td>")
                    tbl.AppendLine("<td style='width: 15%;'>" & HttpUtility.HtmlEncode(Convert.ToString(drow1("RP_NO"))) & "</td>")
                    ' A null RPD_DATE or NETAMT makes the conversion throw, and the whole call
                    ' then returns Nothing instead of a partial table.
                    tbl.AppendLine("<td style='width: 15%;'>" & Convert.ToDateTime(drow1("RPD_DATE")).ToString("dd/MM/yyyy") & "</td>")
                    tbl.AppendLine("<td style='width: 20%;'>" & HttpUtility.HtmlEncode(Convert.ToString(drow1("COUNTER"))) & "</td>")
                    tbl.AppendLine("<td style='width: 15%;'>" & FormatNumber(drow1("NETAMT"), Convert.ToInt32(_Value)) & "</td>")

                    tbl.AppendLine("<td>" & HttpUtility.HtmlEncode(Convert.ToString(drow1("insured"))) & "</td>")
                    tbl.AppendLine("<td>" & HttpUtility.HtmlEncode(Convert.ToString(drow1("USC_NAME"))) & "</td>")

                    grantot = grantot + Convert.ToDouble(drow1("NETAMT"))
                    tbl.AppendLine("</tr>")
                Next

                tbl.AppendLine("<tr style='background-color :Black  ; height :.5px;'>")

                tbl.AppendLine("<td colspan ='8'>")

                tbl.AppendLine("</td>")
                tbl.AppendLine("</tr>")
                tbl.AppendLine("<tr>")
                ' The spans 3, 1 and 2 plus the amount cell add up to 8, which places the total
                ' under the Amount column.
                tbl.AppendLine("<td colspan ='3'></td>")
                tbl.AppendLine("<td colspan ='2'> Grand Total :</td>")
                tbl.AppendLine("<td>" & FormatNumber(grantot, Convert.ToInt32(_Value)) & "</td>")
                tbl.AppendLine("<td colspan ='2'></td>")
                tbl.AppendLine("</tr>")
                tbl.AppendLine("        </tbody></table>")
                tbl.AppendLine("</td>")

                tbl.AppendLine(" </tr>")
                tbl.AppendLine("<tr style='background-color :Black  ; height :.5px;'>")

                tbl.AppendLine("<td colspan ='4'>")

                tbl.AppendLine("</td>")
                tbl.AppendLine("</tr>")

                tbl.AppendLine("        </tbody></table>")
                _ChecklinkDic.Add("pendbills", tbl.ToString)
            Else
                ' With no bill rows, pendbills is plain text instead of HTML, so the client
                ' receives either form.
                _ChecklinkDic.Add("pendbills", "No Pending Bills")
            End If


            ' dic is assigned only once the dictionary is complete, so callers get either every
            ' key or Nothing.
            dic = _ChecklinkDic
        Catch ex As Exception
            _ObjGen.AddToLogFile("Method : " & System.Reflection.MethodInfo.GetCurrentMethod.Name & _
                                            " , Exception: " & ex.Message _
                                            & " Exception Path : " & Web.HttpContext.Current.Request.RawUrl(), ex, "", "")
            dic = Nothing
        End Try

        Return dic
    End Function

    ''' <summary>
    ''' LoadRights runs again before saving. AndAlso skips SaveVisitCloseEntry entirely when the
    ''' button is hidden, and the user then sees "cannot be saved". After a successful save the list
    ''' is re-queried. Exceptions are only logged, with no message shown to the user.
    ''' </summary>
    Protected Sub btnadvsav_ServerClick(sender As Object, e As EventArgs) Handles btnadvsav.ServerClick
        Try
            LoadRights()
            If btSave.Visible AndAlso SaveVisitCloseEntry() Then
                RunScript("dateload();")
                SearchVisit()
                RunScript("ShowError('Info','Data saved successfully')")
            Else
                RunScript("ShowError('Info','Data cannot be saved')")
            End If

        Catch ex As Exception
            _GenFun.AddToLogFile("Method : " & System.Reflection.MethodInfo.GetCurrentMethod.Name & _
                                            " , Exception: " & ex.Message _
                                            & " Exception Path : " & Web.HttpContext.Current.Request.RawUrl(), ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' The key joins the current time to the second with Rnd(1500), which returns the next random
    ''' Single. Several scripts registered in one request therefore get distinct keys and are not
    ''' dropped. ScriptManager registration also emits them during partial postbacks.
    ''' </summary>
    Private Sub RunScript(Script As String)
        ScriptManager.RegisterClientScriptBlock(Me, Me.[GetType](), Date.Now.ToString("yyyyMMddHHmmss") & Rnd(1500), Script, True)
    End Sub
    ''' <summary>
    ''' Walks the repeater and handles only checked rows. A visit with receipts yields one DTO per
    ''' receipt, carrying that receipt's RPC fields. A visit without receipts yields one DTO without
    ''' them. For example, two checked visits, one with three receipts and one with none, give four
    ''' DTOs, all saved in a single call whose Boolean result is returned.
    ''' </summary>
    Private Function SaveVisitCloseEntry() As Boolean

        RunScript("dateload();")
        Dim lstEntity As New List(Of OPVisitCloseDto)
        Dim _OpvisitCloseBLL As New OPVisitCloseBLL
        Dim _dtreceipts As New DataTable
        For i As Integer = 0 To rptvisit.Items.Count - 1
            ' DirectCast throws if an item lacks one of these controls. The caller's catch then
            ' logs the error and nothing is saved.
            Dim chksel As Boolean = DirectCast(rptvisit.Items(i).FindControl("chkclose"), CheckBox).Checked
            Dim remarks As TextBox
            Dim rsdrpdwn As DropDownList
            Dim docode As HtmlControls.HtmlInputHidden
            Dim viscd As HtmlControls.HtmlInputHidden
            Dim lblptno As Label

            If chksel Then
                remarks = DirectCast(rptvisit.Items(i).FindControl("txtremarks"), TextBox)
                rsdrpdwn = DirectCast(rptvisit.Items(i).FindControl("drp_reason"), DropDownList)
                docode = DirectCast(rptvisit.Items(i).FindControl("docode"), HtmlControls.HtmlInputHidden)
                viscd = DirectCast(rptvisit.Items(i).FindControl("vscslno"), HtmlControls.HtmlInputHidden)
                lblptno = DirectCast(rptvisit.Items(i).FindControl("lblptno"), Label)

                ' Receipts are looked up by the visit number held in the row's vscslno hidden
                ' field.
                _dtreceipts = _OpvisitCloseBLL.GetRecieptDetails(viscd.Value)

                If _dtreceipts.Rows.Count > 0 Then

                    For k As Integer = 0 To _dtreceipts.Rows.Count - 1
                        Dim _OPVisitCloseDto As New OPVisitCloseDto

                        _OPVisitCloseDto.RPCCNT = _dtreceipts.Rows(k)("RPC_CNT").ToString
                        _OPVisitCloseDto.RPCCODE = _dtreceipts.Rows(k)("RPC_CODE").ToString
                        _OPVisitCloseDto.RPCSLNO = _dtreceipts.Rows(k)("RPC_SLNO").ToString

                        _OPVisitCloseDto.MHCODE = mhcode
                        _OPVisitCloseDto.REMARKS = remarks.Text
                        _OPVisitCloseDto.DOCODE = docode.Value
                        _OPVisitCloseDto.VSCSLNOUNIQ = viscd.Value
                        ' Both the cash and the credit fields get the same fixed ten-character
                        ' string, and the other branch sets them the same way.
                        _OPVisitCloseDto.OPCSLNOCASH = "0000000000"
                        _OPVisitCloseDto.OPCSLNOCREDIT = "0000000000"
                        _OPVisitCloseDto.CLOSEDUSCODE = Session("UserCode")
                        ' The close time is sent as text: server local time in 12-hour form with
                        ' AM/PM.
                        _OPVisitCloseDto.CLOSEDDATE = DateTime.Now.ToString("dd/MM/yyyy hh:mm:ss tt")
                        ' GetVisitDetails runs once per receipt, with the same visit number on
                        ' each pass.
                        _OPVisitCloseDto.VISITDTLSLNO = _OpvisitCloseBLL.GetVisitDetails(viscd.Value)
                        ' If the user left the dropdown untouched, this is the placeholder value
                        ' "empty".
                        _OPVisitCloseDto.REASON = rsdrpdwn.SelectedValue
                        _OPVisitCloseDto.PAT_id = lblptno.Text
                        _OPVisitCloseDto.IP = _GenFun.GetClientIPAddress()
                        _OPVisitCloseDto.BillStatus = "Y"
                        lstEntity.Add(_OPVisitCloseDto)

                    Next

                Else

                    ' Same fields as the receipt branch, except RPCCNT, RPCCODE and RPCSLNO, which
                    ' keep the DTO's defaults.
                    Dim _OPVisitCloseDto As New OPVisitCloseDto
                    _OPVisitCloseDto.REMARKS = remarks.Text
                    _OPVisitCloseDto.MHCODE = mhcode
                    _OPVisitCloseDto.DOCODE = docode.Value
                    _OPVisitCloseDto.VSCSLNOUNIQ = viscd.Value
                    _OPVisitCloseDto.OPCSLNOCASH = "0000000000"
                    _OPVisitCloseDto.OPCSLNOCREDIT = "0000000000"
                    _OPVisitCloseDto.CLOSEDUSCODE = Session("UserCode")
                    _OPVisitCloseDto.CLOSEDDATE = DateTime.Now.ToString("dd/MM/yyyy hh:mm:ss tt")
                    _OPVisitCloseDto.VISITDTLSLNO = _OpvisitCloseBLL.GetVisitDetails(viscd.Value)
                    _OPVisitCloseDto.REASON = rsdrpdwn.SelectedValue
                    _OPVisitCloseDto.PAT_id = lblptno.Text
                    _OPVisitCloseDto.BillStatus = "Y"
                    _OPVisitCloseDto.IP = _GenFun.GetClientIPAddress()
                    lstEntity.Add(_OPVisitCloseDto)

                End If
            End If
        Next

        ' The list goes to the business layer even when no row was checked, so the result then
        ' depends entirely on SaveVisitCloseEntryfromPendingList.
        Dim blnSaved As Boolean = _OpvisitCloseBLL.SaveVisitCloseEntryfromPendingList(lstEntity, "")
        Return blnSaved


    End Function

    ''' <summary>
    ''' Builds the same pending-bill HTML as GetOPBills, with full-width styling added, but skips
    ''' the uncollected-bill check. The returned dictionary holds only pendbills. It returns Nothing
    ''' on any exception, including a missing vscslno or ptnum key.
    ''' </summary>
    <WebMethod()>
    Public Shared Function GetPendBills(ByVal paramData As Dictionary(Of String, String)) As Dictionary(Of String, String)
        Dim _OPVisitcloseBLL As New OPVisitCloseBLL
        Dim _HospitalD As New HospitalDto
        Dim _HospitalB As New HospitalBLL
        Dim _Criteria As New Criteria
        Dim _ObjGen As New GenFunction
        Dim dt As New DataTable
        Dim _Value As Decimal
        Dim _ChecklinkDic As New Dictionary(Of String, String)
        Dim tbl As New StringBuilder()
        Dim grantot As Double
        Dim _count As Integer = 0

        Try

            ' Index 0 requires at least one hospital record, and its decimal count drives every
            ' FormatNumber call below.
            _HospitalD = _HospitalB.Retrieve(_Criteria)(0)

            _Value = Convert.ToDecimal(_HospitalD.HospitalDecimal)

            dt = _OPVisitcloseBLL.GetBillDetails(paramData.Item("vscslno"), paramData.Item("ptnum").Trim())
            If dt.Rows.Count > 0 Then


                tbl.AppendLine("    <table id='tblvisitbill' width='100%'>")
                tbl.AppendLine("     <tbody >")
                tbl.AppendLine(" <tr>")
                tbl.AppendLine("<td> Patient ID : " & HttpUtility.HtmlEncode(dt.Rows(0)("PT_NO").ToString) & "</td>")
                tbl.AppendLine("<td> Patient Name : " & HttpUtility.HtmlEncode(dt.Rows(0)("pt_ptname").ToString))
                tbl.AppendLine("</td>")
                tbl.AppendLine("<td></td>")
                tbl.AppendLine("<td></td>")

                tbl.AppendLine(" </tr>")
                tbl.AppendLine("<tr style='background-color :Black  ; height :.5px;width:100%;'>")

                tbl.AppendLine("<td colspan ='4'>")

                tbl.AppendLine("</td>")
                tbl.AppendLine("</tr>")

                tbl.AppendLine(" <tr>")
                tbl.AppendLine("<td colspan ='4'>")
                tbl.AppendLine("    <table>")

                tbl.AppendLine("    <thead>")
                tbl.AppendLine("      <tr>")
                tbl.AppendLine("        <th> Sl#</th>")
                tbl.AppendLine("        <th> Type</th>")
                tbl.AppendLine("        <th>Bill#</th>")
                tbl.AppendLine("        <th>Bill Date</th>")
                tbl.AppendLine("        <th>Counter</th>")
                tbl.AppendLine("        <th>Amount</th>")
                tbl.AppendLine("        <th>Insured</th>")
                tbl.AppendLine("        <th>User</th>")
                tbl.AppendLine("      </tr>")
                tbl.AppendLine("     </thead>")
                tbl.AppendLine("     <tbody >")

                tbl.AppendLine("<tr style='background-color :Black  ; height :.5px;width:100%;'>")

                tbl.AppendLine("<td colspan ='8'>")

                tbl.AppendLine("</td>")
                tbl.AppendLine("</tr>")

                ' Rows are numbered from 1, and their NETAMT values are summed into grantot. A
                ' null amount or date throws, and the catch below returns Nothing.
                For Each drow1 As DataRow In dt.Rows
                    _count = _count + 1
                    tbl.AppendLine("<tr>")
                    tbl.AppendLine("<td>" & _count & "</td>")
                    tbl.AppendLine("<td style='width: 35%;'>" & HttpUtility.HtmlEncode(Convert.ToString(drow1("type"))) & "</td>")
                    tbl.AppendLine("<td style='width: 15%;'>" & HttpUtility.HtmlEncode(Convert.ToString(drow1("RP_NO"))) & "</td>")
                    tbl.AppendLine("<td style='width: 15%;'>" & Convert.ToDateTime(drow1("RPD_DATE")).ToString("dd/MM/yyyy") & "</td>")
                    tbl.AppendLine("<td style='width: 20%;'>" & HttpUtility.HtmlEncode(Convert.ToString(drow1("COUNTER"))) & "</td>")
                    tbl.AppendLine("<td style='width: 15%;'>" & FormatNumber(drow1("NETAMT"), Convert.ToInt32(_Value)) & "</td>")

                    tbl.AppendLine("<td>" & HttpUtility.HtmlEncode(Convert.ToString(drow1("insured"))) & "</td>")
                    tbl.AppendLine("<td>" & HttpUtility.HtmlEncode(Convert.ToString(drow1("USC_NAME"))) & "</td>")

                    grantot = grantot + Convert.ToDouble(drow1("NETAMT"))
                    tbl.AppendLine("</tr>")
                Next

                tbl.AppendLine("<tr style='background-color :Black  ; height :.5px;width:100%;'>")

                tbl.AppendLine("<td colspan ='8'>")

                tbl.AppendLine("</td>")
                tbl.AppendLine("</tr>")
                tbl.AppendLine("<tr>")
                tbl.AppendLine("<td colspan ='3'></td>")
                tbl.AppendLine("<td colspan ='2'> Grand Total :</td>")
                ' This total cell falls under the Amount column: 3 and 2 spanned cells come first,
                ' then 2 spanned cells follow, for 8 columns in all.
                tbl.AppendLine("<td>" & FormatNumber(grantot, Convert.ToInt32(_Value)) & "</td>")
                tbl.AppendLine("<td colspan ='2'></td>")
                tbl.AppendLine("</tr>")
                tbl.AppendLine("        </tbody></table>")
                tbl.AppendLine("</td>")

                tbl.AppendLine(" </tr>")
                tbl.AppendLine("<tr style='background-color :Black  ; height :.5px;width:100%;'>")

                tbl.AppendLine("<td colspan ='4'>")

                tbl.AppendLine("</td>")
                tbl.AppendLine("</tr>")

                tbl.AppendLine("        </tbody></table>")
                _ChecklinkDic.Add("pendbills", tbl.ToString)
            Else
                ' The plain "No Pending Bills" text replaces the HTML table when the visit has no
                ' bill rows.
                _ChecklinkDic.Add("pendbills", "No Pending Bills")
            End If


            Return _ChecklinkDic
        Catch ex As Exception
            _ObjGen.AddToLogFile("Method : " & System.Reflection.MethodInfo.GetCurrentMethod.Name & _
                                            " , Exception: " & ex.Message _
                                            & " Exception Path : " & Web.HttpContext.Current.Request.RawUrl(), ex, "", "")
            Return Nothing
        End Try

    End Function


End Class
