Imports System.Data
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.Page
Imports System.Web.UI.ScriptManager
Imports System.Math
Imports System.DateTime
Imports System.Web.HttpServerUtility
Imports System
Imports System.Linq
Imports Cylaza.Mediware.CAS.Domain
Imports Cylaza.Mediware.CAS.Core
Imports Microsoft.VisualBasic
Imports System.Runtime.CompilerServices

Partial Public Class PendingAdvanceRefunds
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Dim _GenFun As New GenFunction
    Dim mhcode As String = ""
    Dim RhtsToCancel As String
    Dim _menuBll As New MenuBLL


    ''' <summary>
    ''' Runs on every request. The session check comes first. On the first load only, the date range
    ''' is set to today minus two days through today, in the same dd/MM/yyyy invariant format that
    ''' ConvertToDate parses later. A client-side click on btnPatientSearch is then queued, so the
    ''' grid fills through a postback right after the page opens.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            '--To Get Session Values
            _GenFun.CheckSession()
            If Not (Page.IsPostBack) Then
                '-- To set From date
                txtFrom.Value = DateTime.Today.AddDays(-2).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
                txtTo.Value = DateTime.Today.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)

                ' Instance fields are rebuilt for each request, so this value is held only during
                ' the first-load request.
                mhcode = Session("HoCode")

                txtPatientID.Focus()
                _GenFun.RunScript(Me, "$('#btnPatientSearch').click();", True)


            End If

            ' When the page is opened with callingfrom=PB, the origin and bill type go into hidden
            ' fields so they survive postbacks. GetRefundToBeCancelProcedures later reads them to
            ' pick the bill type it passes on.
            If Not IsNothing(Request("callingfrom")) Then
                If Request("callingfrom") = "PB" Then
                    hidCallFrom.Value = "PB"
                    hidBillType.Value = Request("billType")
                End If
            End If
            ' Registered on every request, postbacks included, so the client date setup runs again
            ' after each round trip.
            _GenFun.RunScript(Me, "dateload();", True)

        Catch ex As Exception
            ' The exception is only logged, with the method name and raw URL, so the page still
            ' renders after a failure.
            _GenFun.AddToLogFile("Method : " & System.Reflection.MethodInfo.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
#Region "Management"

    ''' <summary>
    ''' Builds a SQL WHERE fragment from the search boxes, the Module query value and the date
    ''' range, then binds the rows from GetPendingAdvanceRefund to the grid. Each clause except the
    ''' date clause ends in " AND " so clauses can be chained in any combination, and a trailing
    ''' connector is cut off before the call.
    ''' </summary>
    Private Sub GetRefundApprovalProcedures()
        Dim SettingsBLL As New SettingsBLL
        Dim RefundBll As New RefundRequestBLL
        Dim HospitalSettings As New HospitalSettingsDto

        Dim strSearchFilter As String = ""

        Dim dtResultsDepWise As New DataTable
        Dim objGenFun As New GenFunction

        Try
            HospitalSettings = SettingsBLL.GetHospitalSettings()

            If txtPatientID.Value.Trim.Length > 0 Then
                Dim objPatientBll As New PatientBLL
                ' The converted patient number replaces the typed value, and a script pushes it
                ' back into the browser textbox. JavaScriptStringEncode keeps quotes in the value
                ' from ending the script string.
                txtPatientID.Value = objPatientBll.PatientNumberConvert(txtPatientID.Value.Trim)
                RunScript("$('#txtPatientID').val('" + HttpUtility.JavaScriptStringEncode(txtPatientID.Value) + "')", False)

                ' Single quotes are doubled so the number stays inside the SQL string literal.
                strSearchFilter = "REFUNDREQMAST.PT_NO= '" & txtPatientID.Value.Trim.Replace("'", "''") & "'  AND "
            End If

            If txtPatientName.Value.Trim.Length > 0 Then
                ' Quotes are removed here rather than doubled, so o'neil searches as '%ONEIL%'.
                ' Upper-casing both sides makes it a case-insensitive contains match.
                strSearchFilter = strSearchFilter & " upper(PATIENT.PTC_PTNAME) LIKE '%" & txtPatientName.Value.Trim.ToUpper.Replace("'", "") & "%' AND "
            End If

            ' OP, IP, BL and PB each add one flag-column test. Any other non-empty Module value
            ' adds nothing.
            If Request("Module") <> "" Then
                If Request("Module") = "OP" Then
                    strSearchFilter = strSearchFilter & " OPC_OP='Y' AND "
                ElseIf Request("Module") = "IP" Then
                    strSearchFilter = strSearchFilter & " OPC_IP='Y' AND "
                ElseIf Request("Module") = "BL" Then
                    strSearchFilter = strSearchFilter & " OPC_BILL='Y' AND  "
                ElseIf Request("Module") = "PB" Then
                    strSearchFilter = strSearchFilter & " OPC_PHARM='Y' AND "
                End If
            End If

            Dim objFromDate As Date
            Dim objToDate As Date

            ' The date clause is added only when both boxes are filled. With one box empty, no
            ' date limit applies.
            If txtFrom.Value <> "" And txtTo.Value <> "" Then
                objGenFun.ConvertToDate(txtFrom.Value, objFromDate, "dd/MM/yyyy")
                objGenFun.ConvertToDate(txtTo.Value, objToDate, "dd/MM/yyyy")


                ' This clause has no trailing AND because nothing follows it. The upper bound is
                ' the To day at 23:59:59, so From=To covers that whole day.
                strSearchFilter = strSearchFilter & " RFD_DATE between TO_DATE('" & objFromDate.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "', 'dd/MM/yyyy') AND TO_DATE('" & objToDate.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & " 23:59:59', 'dd/MM/yyyy hh24:mi:ss') "

            End If
            strSearchFilter = strSearchFilter.Trim()

            ' After Trim, a filter such as "... PT_NO= 'P1'  AND" ends in " AND" and loses its
            ' last 4 characters. With no filters at all the string stays empty, since Right of ""
            ' is "".
            If Right(strSearchFilter.ToUpper, 4) = " AND" Then
                strSearchFilter = strSearchFilter.Substring(0, strSearchFilter.Length - 4)
            ElseIf Right(strSearchFilter.ToUpper, 3) = " OR" Then
                strSearchFilter = strSearchFilter.Substring(0, strSearchFilter.Length - 3)
            End If

            Dim strBillType As String = ""
            If hidCallFrom.Value = "PB" Then strBillType = hidBillType.Value Else strBillType = ""
            dtResultsDepWise = RefundBll.GetPendingAdvanceRefund(strSearchFilter)
            ' A Nothing result also shows the search panel again and hides the list. An empty
            ' table only shows the warning. Both clear the grid and stop here.
            If IsNothing(dtResultsDepWise) Then
                grRefundRequisition.DataSource = Nothing
                grRefundRequisition.DataBind()
                objGenFun.RunScript(Me, "$('#PatientSearch').show();$('#ColumnDiv').hide();", True)
                objGenFun.RunScript(Me, "$('#SearchListDiv').hide();", True)
                objGenFun.RunScript(Me, "ShowError('Warning','No details found in given criteria');", False)
                Exit Sub
            Else
                If dtResultsDepWise.Rows.Count = 0 Then
                    grRefundRequisition.DataSource = Nothing
                    grRefundRequisition.DataBind()
                    objGenFun.RunScript(Me, "ShowError('Warning','No details found in given criteria');", False)
                    Exit Sub
                End If
            End If

            If dtResultsDepWise.Rows.Count = 0 Then
                grRefundRequisition.DataSource = Nothing
                grRefundRequisition.DataBind()
                objGenFun.RunScript(Me, "ShowError('Warning','No patient found in given criteria');", False)
            Else
                ' Binding happens before the column and row adjustments below, because those
                ' adjustments read the controls the bind creates.
                grRefundRequisition.DataSource = dtResultsDepWise
                grRefundRequisition.DataBind()

                ' Column 9 is visible only when the query string has Cancel=S.
                If (Request.QueryString("Cancel") = "S") Then
                    grRefundRequisition.Columns(9).Visible = True
                Else
                    grRefundRequisition.Columns(9).Visible = False
                End If
            End If

            ' Each row's approval dropdown is found by ID inside cell 9. A row already marked Y is
            ' locked at Y. Moving the template column makes DirectCast fail, and the Catch then
            ' clears the grid.
            For Count As Integer = 0 To grRefundRequisition.Rows.Count - 1
                If DirectCast(grRefundRequisition.Rows(Count).Cells(9).FindControl("hfApprovalStatus"), HiddenField).Value = "Y" Then
                    DirectCast(grRefundRequisition.Rows(Count).Cells(9).FindControl("cmbApproval"), DropDownList).SelectedValue = "Y"
                    DirectCast(grRefundRequisition.Rows(Count).Cells(9).FindControl("cmbApproval"), DropDownList).Enabled = False
                Else
                    DirectCast(grRefundRequisition.Rows(Count).Cells(9).FindControl("cmbApproval"), DropDownList).Enabled = True
                End If
            Next

            ' Run again so the client date setup applies after the grid is rebound.
            objGenFun.RunScript(Me, "dateload();", True)

        Catch ex As Exception
            ' On any failure the grid is emptied and a general error is shown in place of partial
            ' results.
            objGenFun.AddToLogFile("Method : " & System.Reflection.MethodInfo.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
            grRefundRequisition.DataSource = Nothing
            grRefundRequisition.DataBind()
            objGenFun.RunScript(Me, "ShowError('Error','The refund requests could not be loaded');", False)
        End Try

    End Sub

    ''' <summary>
    ''' The key joins the current second to the next Rnd value. Without the random part, two scripts
    ''' registered in the same second would share a key, and RegisterClientScriptBlock would keep
    ''' only the first. With addScriptTag set, the script waits for document ready.
    ''' </summary>
    Private Sub RunScript(ByVal Script As String, Optional ByVal addScriptTag As Boolean = False)
        If addScriptTag Then Script = "$(document).ready(function() {   " & Script & "});"
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), DateTime.Now.ToString("yyyyMMddHHmmss") + CStr(Rnd(1500)), Script, True)
    End Sub

    ''' <summary>
    ''' The grid keeps no data between requests, so a page change sets the new index and then reruns
    ''' the query for the current mode.
    ''' </summary>
    Protected Sub grRefundRequisition_PageIndexChanging(ByVal sender As Object, ByVal e As GridViewPageEventArgs) Handles grRefundRequisition.PageIndexChanging
        grRefundRequisition.PageIndex = e.NewPageIndex
        If (Request.QueryString("Cancel") = "S") Then
            GetRefundToBeCancelProcedures()
        Else
            GetRefundApprovalProcedures()
        End If
        grRefundRequisition.DataBind()
    End Sub


    ''' <summary>
    ''' Fires for every bound row, header included, and each time the user's CL menu data is
    ''' fetched. The last cell is shown only if that data holds a CL_PRINT entry. If the lookup
    ''' throws, the cell keeps its default visibility.
    ''' </summary>
    Protected Sub grRefundRequisition_RowDataBound(ByVal sender As Object, ByVal e As GridViewRowEventArgs) Handles grRefundRequisition.RowDataBound
        Dim flag As Integer = 0
        Try
            Dim dt As DataTable = _menuBll.GetUserMenuData(Session("HoCode"), Session("UserCode"), Session("UserName"), "CL", "S", "")
            For i As Integer = 0 To dt.Rows.Count - 1
                If dt.Rows(i).Item("CMENU_UNIQUEID").ToString() = "CL_PRINT" Then
                    flag = 1
                End If
            Next

            If (flag = 1) Then
                e.Row.Cells(e.Row.Cells.Count - 1).Visible = True
            Else
                e.Row.Cells(e.Row.Cells.Count - 1).Visible = False
            End If

        Catch ex As Exception
            _GenFun.AddToLogFile("Method : " & System.Reflection.MethodInfo.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub


    ''' <summary>
    ''' Cancel mode: the same patient and date filters as the approval search, without the Module
    ''' filter, always limited to requests made by the logged-in user. The rows come from
    ''' GetProcedureForRefundRequestApproval, which also gets the HoCode session value, the bill
    ''' type, "Y" and "ALL".
    ''' </summary>
    Private Sub GetRefundToBeCancelProcedures()
        Dim SettingsBLL As New SettingsBLL
        Dim RefundBll As New RefundRequestBLL
        Dim HospitalSettings As New HospitalSettingsDto

        Dim strSearchFilter As String = ""

        Dim dtResultsDepWise As New DataTable
        Dim objGenFun As New GenFunction

        Try
            HospitalSettings = SettingsBLL.GetHospitalSettings()

            If txtPatientID.Value.Trim.Length > 0 Then
                Dim objPatientBll As New PatientBLL
                txtPatientID.Value = objPatientBll.PatientNumberConvert(txtPatientID.Value.Trim)
                RunScript("$('#txtPatientID').val('" + HttpUtility.JavaScriptStringEncode(txtPatientID.Value) + "')", False)

                strSearchFilter = "REFUNDREQMAST.PT_NO= '" & txtPatientID.Value.Trim.Replace("'", "''") & "'  AND "
            End If

            If txtPatientName.Value.Trim.Length > 0 Then
                strSearchFilter = strSearchFilter & " upper(PATIENT.PTC_PTNAME) LIKE '%" & txtPatientName.Value.Trim.ToUpper.Replace("'", "") & "%' AND "
            End If


            Dim objFromDate As Date
            Dim objToDate As Date

            If txtFrom.Value <> "" And txtTo.Value <> "" Then
                objGenFun.ConvertToDate(txtFrom.Value, objFromDate, "dd/MM/yyyy")
                objGenFun.ConvertToDate(txtTo.Value, objToDate, "dd/MM/yyyy")
                ' Unlike the approval search, this date clause ends in AND, because the user
                ' clause below always follows it.
                strSearchFilter = strSearchFilter & " RFD_DATE between TO_DATE('" & objFromDate.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "', 'dd/MM/yyyy') AND TO_DATE('" & objToDate.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & " 23:59:59', 'dd/MM/yyyy hh24:mi:ss') AND "

            End If

            ' This clause is appended last in every case, so the filter is never empty. The user
            ' code is upper-cased and its quotes doubled, matching the upper() applied to the
            ' column. A missing UserCode session value throws, and the Catch below handles it.
            strSearchFilter = strSearchFilter & " upper(REFUNDREQMAST.US_CODE) = '" & Session("UserCode").ToUpper().Replace("'", "''") & "'  "
            strSearchFilter = strSearchFilter.Trim()
            If Right(strSearchFilter.ToUpper, 4) = " AND" Then
                strSearchFilter = strSearchFilter.Substring(0, strSearchFilter.Length - 4)
            ElseIf Right(strSearchFilter.ToUpper, 3) = " OR" Then
                strSearchFilter = strSearchFilter.Substring(0, strSearchFilter.Length - 3)
            End If
            Dim strBillType As String = ""
            ' The bill type is the hidden value stored when the page was opened with
            ' callingfrom=PB, and empty otherwise.
            If hidCallFrom.Value = "PB" Then strBillType = hidBillType.Value Else strBillType = ""
            dtResultsDepWise = RefundBll.GetProcedureForRefundRequestApproval(strSearchFilter, Session("HoCode"), strBillType, "Y", "ALL")

            If IsNothing(dtResultsDepWise) Then
                grRefundRequisition.DataSource = Nothing
                grRefundRequisition.DataBind()
                objGenFun.RunScript(Me, "$('#PatientSearch').show();$('#ColumnDiv').hide();", True)
                objGenFun.RunScript(Me, "$('#SearchListDiv').hide();", True)
                objGenFun.RunScript(Me, "ShowError('Warning','No details found in given criteria');", False)
                Exit Sub
            Else
                If dtResultsDepWise.Rows.Count = 0 Then
                    grRefundRequisition.DataSource = Nothing
                    grRefundRequisition.DataBind()
                    objGenFun.RunScript(Me, "ShowError('Warning','No details found in given criteria');", False)
                    Exit Sub
                End If
            End If
            If dtResultsDepWise.Rows.Count = 0 Then
                grRefundRequisition.DataSource = Nothing
                grRefundRequisition.DataBind()
                objGenFun.RunScript(Me, "ShowError('Warning','No patient found in given criteria');", False)
            Else
                grRefundRequisition.DataSource = dtResultsDepWise
                grRefundRequisition.DataBind()

                If (Request.QueryString("Cancel") = "S") Then
                    grRefundRequisition.Columns(9).Visible = True
                Else
                    grRefundRequisition.Columns(9).Visible = False
                End If
            End If

            ' Each row gets one of three states. Approved rows are locked at Y with the cancel
            ' checkbox disabled. Already-cancelled rows (hdnCancel Y) show a checked, disabled
            ' checkbox and a disabled dropdown. All others leave only the unchecked checkbox
            ' editable.
            For Count As Integer = 0 To grRefundRequisition.Rows.Count - 1
                If DirectCast(grRefundRequisition.Rows(Count).Cells(9).FindControl("hfApprovalStatus"), HiddenField).Value = "Y" Then
                    DirectCast(grRefundRequisition.Rows(Count).Cells(9).FindControl("cmbApproval"), DropDownList).SelectedValue = "Y"
                    DirectCast(grRefundRequisition.Rows(Count).Cells(9).FindControl("cmbApproval"), DropDownList).Enabled = False
                    DirectCast(grRefundRequisition.Rows(Count).Cells(8).FindControl("chkcancel"), HtmlInputCheckBox).Disabled = True
                ElseIf DirectCast(grRefundRequisition.Rows(Count).Cells(9).FindControl("hdnCancel"), HiddenField).Value = "Y" Then
                    'Cancel
                    DirectCast(grRefundRequisition.Rows(Count).Cells(8).FindControl("chkcancel"), HtmlInputCheckBox).Disabled = True
                    DirectCast(grRefundRequisition.Rows(Count).Cells(8).FindControl("chkcancel"), HtmlInputCheckBox).Checked = True
                    DirectCast(grRefundRequisition.Rows(Count).Cells(9).FindControl("cmbApproval"), DropDownList).Enabled = False
                Else
                    DirectCast(grRefundRequisition.Rows(Count).Cells(8).FindControl("chkcancel"), HtmlInputCheckBox).Checked = False
                    DirectCast(grRefundRequisition.Rows(Count).Cells(9).FindControl("cmbApproval"), DropDownList).Enabled = False
                End If
            Next

            objGenFun.RunScript(Me, "dateload();", True)

        Catch ex As Exception
            objGenFun.AddToLogFile("Method : " & System.Reflection.MethodInfo.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
            grRefundRequisition.DataSource = Nothing
            grRefundRequisition.DataBind()
            objGenFun.RunScript(Me, "ShowError('Error','The refund requests could not be loaded');", False)
        End Try

    End Sub

#End Region

#Region "Events"
    ''' <summary>
    ''' An empty message clears and hides divMessage. Any other message is inserted as HTML and,
    ''' when bAutoHide is set, fades out after a 6000 ms delay.
    ''' </summary>
    Private Sub ShowMessage(ByVal sMessage As String, Optional ByVal bAutoHide As Boolean = True)
        Dim sScript As String
        If sMessage = "" Then
            sScript = "$('#divMessage').html('').hide();"
        Else
            sScript = "$('#divMessage').html('" & sMessage & "');$('#divMessage').show();"
            If bAutoHide Then sScript = sScript & "$('#divMessage').delay(6000).fadeOut('slow');"
        End If
        ' Same time-plus-Rnd key scheme as RunScript, so several messages in one request do not
        ' replace each other.
        ScriptManager.RegisterClientScriptBlock(Me, Page.GetType(), DateTime.Now.ToString("yyyyMMddHHmmss") + CStr(Rnd(500)), sScript, True)
    End Sub


    ''' <summary>
    ''' Restores the filters to their first-load defaults and empties the grid without running a new
    ''' query.
    ''' </summary>
    Protected Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        txtPatientID.Value = String.Empty
        txtPatientName.Value = String.Empty
        txtFrom.Value = DateTime.Today.AddDays(-2).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
        txtTo.Value = DateTime.Today.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
        grRefundRequisition.DataSource = Nothing
        grRefundRequisition.DataBind()

    End Sub

    ''' <summary>
    ''' Parses both boxes as dd/MM/yyyy. A From date after the To date stops the search with an info
    ''' message. Equal dates pass.
    ''' </summary>
    Protected Sub btnPatientSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPatientSearch.Click
        Dim objGeneralFunction As New GenFunction

        Dim dtFrom As DateTime
        objGeneralFunction.ConvertToDate(txtFrom.Value, dtFrom, "dd/MM/yyyy")
        Dim dtTo As DateTime
        objGeneralFunction.ConvertToDate(txtTo.Value, dtTo, "dd/MM/yyyy")

        If dtFrom > dtTo Then
            RunScript("ShowError('Info','From date cannot be greater than to date')", False)
            Exit Sub
        Else
            ' Cancel=S in the query string selects the per-user cancel search. Any other value
            ' runs the pending refund search.
            If (Request.QueryString("Cancel") = "S") Then
                GetRefundToBeCancelProcedures()
            Else

                GetRefundApprovalProcedures()
            End If
        End If

    End Sub

#End Region


End Class
