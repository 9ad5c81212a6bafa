Imports System.IO
Imports System.Net
Imports Cylaza.Sysatro.CAS.Domain
Imports Cylaza.Sysatro.CAS.Core
Imports System.Web.Services
Imports System.Web.Script.Services
Imports System.Web.Script.Serialization
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Reflection
Imports Cylaza.Sysatro.CAS.Domain.ReportingBLL
Imports CKEditor.NET
Imports System.Text
Imports System.Configuration

Partial Class CRMNewTicket
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Helper instance shared by every handler here for session checks, client script calls, log
    ''' entries and date conversion; a new page instance is built per request, so it holds no state
    ''' between postbacks.
    ''' </summary>
    Dim _genFun As New GenFunction
    ''' <summary>
    ''' One business-layer instance reused by all the Fill methods and event handlers within a
    ''' single request.
    ''' </summary>
    Private _crmBll As New CrmBLL
    ''' <summary>
    ''' Filled on the first load only; since fields reset on each postback, the upper-cased copy
    ''' kept in ViewState("sFileTypes") is what ValidateImageData reads later.
    ''' </summary>
    Public sAllowedTypes As String

    ''' <summary>
    ''' Runs its setup only on the first request; postbacks keep the bound lists through view state.
    ''' CheckUserRights runs before the lists are filled. FillGroup must come before FillAgents,
    ''' because ddlGroup.SelectedValue is only set once the group list is bound.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
            Try
                _genFun.CheckCRMSession()
                CheckUserRights()
                FillGroup()
                FillBusinessUnit()
                FillTitle()
                FillSourceOfInfo()
                FillPriority()
                FillRequestTypes()
                FillAgents(ddlGroup.SelectedValue)
                FillStatus()
                Dim appSettingBll As New AppsettingsBLL
                sAllowedTypes = appSettingBll.GetDocumentFileTypes()
                ' Only a non-blank list is stored. Upper-casing it lets an extension such as "pdf"
                ' match an entry "PDF" once it has also been upper-cased.
                If sAllowedTypes.Trim() <> "" Then
                    ViewState("sFileTypes") = sAllowedTypes.ToUpper()
                End If

            Catch ex As Exception
                ' One failure anywhere in the chain skips every later Fill call, shows a single
                ' generic error and writes the method name and request URL to the log.
                _genFun.RunScript(Me, "ShowError('Error','Failed to load page ');", True)
                _genFun.AddToLogFile("Method : " & MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
            End Try

        End If
    End Sub
    ''' <summary>
    ''' Shows or hides form sections based on the user's menu rights for module "CM". hdnHisEnabled
    ''' is set here and read back by btnSave_ServerClick to decide whether patient, doctor and visit
    ''' date go into the ticket. If the query returns no rows, neither branch runs and all of these
    ''' keep their markup defaults.
    ''' </summary>
    Public Sub CheckUserRights()
        Try
            Dim oMenuBll As New MenuBLL()
            Dim menuData As DataTable = oMenuBll.GetUserMenuData(Session("HoCode"), Session("UserCode"), Session("UserName"), "CM", "E", "")
            If menuData.Rows.Count > 0 Then
                divAgeValue.Style.Add("display", "")
                divAge.Style.Add("display", "")
                Dim pList() As DataRow
                ' Patient, doctor and visit-date fields are shown only when the user's menu rows
                ' include the CRM_HIS_INFO entry.
                pList = menuData.Select("CMENU_UNIQUEID='CRM_HIS_INFO'")
                If pList.Count > 0 Then
                    ' The Boolean is stored as its string form; btnSave later compares the string
                    ' with True, so the two must stay in step.
                    hdnHisEnabled.Value = True
                    divPatient.Style.Add("display", "")
                    divPatId.Style.Add("display", "")
                    divDoctor.Style.Add("display", "")
                    divDocName.Style.Add("display", "")
                    divVisitDate.Style.Add("display", "")
                    ' The ticket image is placed further left (14%) when the patient fields take
                    ' up space, and at 43% when they are hidden.
                    divTicketImage.Style.Add("margin-top", "-3%")
                    divTicketImage.Style.Add("position", "fixed")
                    divTicketImage.Style.Add("margin-left", "14%")
                Else
                    hdnHisEnabled.Value = False
                    divTicketImage.Style.Add("margin-top", "-3%")
                    divTicketImage.Style.Add("position", "fixed")
                    divTicketImage.Style.Add("margin-left", "43%")
                End If
            End If
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try

    End Sub
    ''' <summary>
    ''' Binds request types, with description shown and CR_CODE as value; an empty result leaves the
    ''' list as it was.
    ''' </summary>
    Public Sub FillRequestTypes()

        Dim oDtCRTypes As DataTable = _crmBll.GetRequestTypes()
        If Not IsNothing(oDtCRTypes) And oDtCRTypes.Rows.Count > 0 Then
            ddlRequestType.DataSource = oDtCRTypes
            ddlRequestType.DataTextField = "CRC_DESC"
            ddlRequestType.DataValueField = "CR_CODE"
            ddlRequestType.DataBind()
        End If

    End Sub

    ''' <summary>
    ''' Loads all groups and keeps only the rows whose GR_CODE equals the given code. Callers pass
    ''' the GR_CODE from the selected sub-group's details. For example, a sub-group whose details
    ''' row has GR_CODE 5 leaves only group 5 rows in ddlDepartment.
    ''' </summary>
    Sub FillDepartments(Optional ByVal GroupCode As Integer = 0)

        Dim oDtGroups As DataTable = _crmBll.GetGroups

        If Not IsNothing(oDtGroups) And oDtGroups.Rows.Count > 0 Then
            ' GroupCode is an Integer, so the filter text is a plain number comparison, such as
            ' "GR_CODE=5", with no quoting needed.
            Dim oDTD As DataTable = oDtGroups.Select("GR_CODE=" & GroupCode & "").CopyToDataTable

            If oDTD.Rows.Count > 0 Then
                ddlDepartment.DataSource = oDTD
                ddlDepartment.DataTextField = "GRC_DESC"
                ddlDepartment.DataValueField = "GR_CODE"
                ddlDepartment.DataBind()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Binds the source-of-information list. An empty result leaves any existing items in place.
    ''' </summary>
    Sub FillSourceOfInfo()
        Dim oDtSrc As DataTable = _crmBll.GetSourceOfInfo

        If Not IsNothing(oDtSrc) And oDtSrc.Rows.Count > 0 Then

            ddlSource.DataSource = oDtSrc
            ddlSource.DataTextField = "is_desc"
            ddlSource.DataValueField = "IS_code"
            ddlSource.DataBind()

        End If
    End Sub

    ''' <summary>
    ''' Binds priorities, with the CPC_PRIORITY text shown and CP_CODE as value.
    ''' </summary>
    Sub FillPriority()

        Dim oDtPriority As DataTable = _crmBll.GetPriority

        If Not IsNothing(oDtPriority) And oDtPriority.Rows.Count > 0 Then

            ddlPriority.DataSource = oDtPriority
            ddlPriority.DataTextField = "CPC_PRIORITY"
            ddlPriority.DataValueField = "CP_CODE"
            ddlPriority.DataBind()

        End If
    End Sub

    ''' <summary>
    ''' Binds the issue types for a sub-group code. When there are none, it binds Nothing so that
    ''' the previous group's options are cleared after a group change.
    ''' </summary>
    Sub FillNatureOfIssue(ByVal GroupCode As Integer)

        Dim oDt As DataTable = _crmBll.GetCrmNatureOfIssueByGroupCode(GroupCode)

        If Not IsNothing(oDt) And oDt.Rows.Count > 0 Then
            ddlIssueNature.DataSource = oDt
            ddlIssueNature.DataTextField = "PFC_OPTION"
            ddlIssueNature.DataValueField = "PFOP_SLNO"
            ddlIssueNature.DataBind()
        Else
            ' Binding a null source empties the dropdown. Without it, stale issue types would stay
            ' selectable and could be saved with the wrong group.
            ddlIssueNature.DataSource = Nothing
            ddlIssueNature.DataBind()
        End If

    End Sub

    ''' <summary>
    ''' Binds only active sub-groups (SGC_STATUS 'Y'). It then cascades from the first, now
    ''' selected, sub-group into departments, issue types and agents. ddlGroup_SelectedIndexChanged
    ''' repeats the same cascade when the user picks another group.
    ''' </summary>
    Sub FillGroup()

        Dim oDtGroups As DataTable = _crmBll.GetSubGroups()

        If Not IsNothing(oDtGroups) And oDtGroups.Rows.Count > 0 Then

            ' Filters in memory to status 'Y' and replaces the table with the filtered copy before
            ' binding.
            oDtGroups = oDtGroups.Select("SGC_STATUS='Y'").CopyToDataTable
            ddlGroup.DataSource = oDtGroups
            ddlGroup.DataTextField = "SGC_DESC"
            ddlGroup.DataValueField = "SG_CODE"
            ddlGroup.DataBind()

        End If

        ' Takes the parent GR_CODE from the first details row of the selected sub-group; this
        ' relies on that lookup returning at least one row.
        FillDepartments(_crmBll.GetGroupDetails(ddlGroup.SelectedValue).Rows(0)("GR_CODE"))

        FillNatureOfIssue(ddlGroup.SelectedValue)
        FillAgents(ddlGroup.SelectedValue)
    End Sub

    ''' <summary>
    ''' Binds the agents of the given sub-group code and adds a "--Select--" entry with value "0" at
    ''' the top. btnSave_ServerClick maps that "0" to an empty agent code, meaning no agent is
    ''' assigned.
    ''' </summary>
    Sub FillAgents(Optional ByRef GroupCode As Integer = 0)
        Dim dtAgents As DataTable

        dtAgents = _crmBll.GetCrmAgents(GroupCode)
        If Not IsNothing(dtAgents) And dtAgents.Rows.Count > 0 Then
            ddlAgent.DataSource = dtAgents
            ddlAgent.DataTextField = "USC_NAME"
            ddlAgent.DataValueField = "US_CODE"
            ddlAgent.DataBind()
            ' The placeholder is inserted after DataBind, because binding replaces the item list.
            ddlAgent.Items.Insert(0, New ListItem("--Select--", "0"))
        End If
    End Sub

    ''' <summary>
    ''' Binds ticket statuses, with TSC_STATUS as the text and TSC_ID as the value saved in TSC_ID.
    ''' </summary>
    Sub FillStatus()
        Dim oDtStatus As DataTable = _crmBll.GetCrmStatus

        If Not IsNothing(oDtStatus) And oDtStatus.Rows.Count > 0 Then
            ddlStatus.DataSource = oDtStatus
            ddlStatus.DataTextField = "TSC_STATUS"
            ddlStatus.DataValueField = "TSC_ID"
            ddlStatus.DataBind()
        End If
    End Sub
    ''' <summary>
    ''' Reads the first hospital record. If it is not central, every business unit is listed and the
    ''' choice is locked. If it is central, the user's own hospital groups are listed, the session
    ''' hospital is preselected, and the list is locked when only one entry exists.
    ''' </summary>
    Private Sub FillBusinessUnit()
        Dim oHospitalBll As New HospitalBLL()
        Dim oCriteria As New Criteria
        Dim oHospitalDto As HospitalDto = oHospitalBll.Retrieve(oCriteria)(0)
        If oHospitalDto.CentralHospital = False Then
            ddlHospital.Enabled = False
            Dim dtBu As DataTable = oHospitalBll.RetrieveAsDt()
            ddlHospital.DataSource = dtBu
            ddlHospital.DataValueField = "HospitalCode"
            ddlHospital.DataTextField = "HospitalName"
            ddlHospital.DataBind()
        Else
            ' Takes the user's permitted hospitals from the session user code; MH_CODE becomes the
            ' value sent as the ticket's MH_CODE.
            Dim dtUserHo As DataTable = New UserProfileBLL().GetUserGroups(Session("UserCode"))
            If Not IsNothing(dtUserHo) Then
                ddlHospital.Enabled = True
                ddlHospital.DataSource = dtUserHo
                ddlHospital.DataValueField = "MH_CODE"
                ddlHospital.DataTextField = "MHC_DESC"
                ddlHospital.DataBind()
                If Not IsNothing(Session("HoCode")) Then
                    ddlHospital.SelectedValue = Session("HoCode").ToString().Trim()
                End If
                ' With a single permitted hospital there is nothing to choose, so the list is
                ' disabled.
                If dtUserHo.Rows.Count = 1 Then
                    ddlHospital.Enabled = False
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Binds salutations and always inserts "--Select--" at index 0, even when the lookup is empty.
    ''' That keeps btnSave's SelectedIndex = 0 check meaning "no title chosen".
    ''' </summary>
    Sub FillTitle()
        Dim regBLL As New RegistrationBLL()
        Dim dtTitle As DataTable = regBLL.GetSalutationForRegistration("")

        If Not IsNothing(dtTitle) And dtTitle.Rows.Count > 0 Then
            ddlTitle.DataSource = dtTitle
            ddlTitle.DataTextField = "SaAlias"
            ddlTitle.DataValueField = "SaCode"
            ddlTitle.DataBind()

        End If
        ddlTitle.Items.Insert(0, New ListItem("--Select--", "0"))

    End Sub
    ''' <summary>
    ''' Fills the caller fields from a patient number. With no argument it reads Pt_No, AdmitDate
    ''' and DoCode from the request; otherwise it uses the given number. The doctor is set in two
    ''' passes: first from the consultation record, then overwritten by the patient's last visited
    ''' doctor when that is present.
    ''' </summary>
    Private Sub LoadPatientInfo(Optional ByVal Ptno As String = "")

        Dim AdminDate As String = ""
        Dim DocCode As String
        Dim DocName As String
        Dim Adno As String = ""
        Dim ptBll As New PatientBLL()
        Dim ipBLL As New InPatientBLL()
        Dim PtList As New DataTable
        Dim ptDetails As New DataTable
        Dim patientNo As String
        If (Ptno = "") Then
            patientNo = Request("Pt_No")
            AdminDate = Request("AdmitDate")
            DocCode = Request("DoCode")
        Else
            patientNo = Ptno
            Dim ipno = New InPatientBLL().GetCurrentIpNumber(patientNo, Session("HoCode"))
            If ipno <> "N" Then

            End If

        End If
        Dim ptinfo As New DataTable
        Try
            If (patientNo.Trim.Length > 0) Then

                PtList = ptBll.GetPatientById(patientNo, "", "", "", "")
                ptDetails = New TheaterBLL().GetConsultationData(patientNo, Session("HoCode").ToString())
                If (Not IsNothing(ptDetails) AndAlso ptDetails.Rows.Count > 0) Then

                    ' The first consultation row's doctor code is the initial hdnDocCode; the
                    ' later last-visited-doctor lookup may replace it.
                    hdnDocCode.Value = ptDetails.Rows(0).Item("DO_CODE")
                    Dim dtdocs As DataTable = New DoctorBLL().GetDatatable("", "", "", "")
                    If Not IsNothing(dtdocs) Then
                        ' Single quotes are doubled so the value stays a valid DataTable filter
                        ' literal; for example O'Neil becomes 'O''Neil'.
                        Dim drrow() As DataRow = dtdocs.Select("[DoCode]='" & ptDetails.Rows(0).Item("DO_CODE").ToString.Trim.Replace("'", "''") & "'")
                        If drrow.Count > 0 Then
                            txtDoctor.Value = drrow(0).Item("DocName")
                        End If
                    End If

                End If
                ' ProperCase turns a stored "ANNA MARIA" into "Anna Maria" for display and saving.
                Dim PtName As String = StrConv(PtList.Rows(0)("PTC_PTNAME"), VbStrConv.ProperCase)


                txtPatientId.Value = patientNo
                Dim gender = PtList.Rows(0)("PTC_SEX")
                ' Each age part is written only when it is above zero. For example, 0 years, 4
                ' months and 10 days fills only the months and days boxes.
                If (PtList.Rows(0)("PTN_YEARAGE") > 0) Then
                    txtAgeYears.Value = PtList.Rows(0)("PTN_YEARAGE")
                End If
                If (PtList.Rows(0)("PTN_MONTHAGE") > 0) Then
                    txtAgeMonths.Value = PtList.Rows(0)("PTN_MONTHAGE")
                End If
                If (PtList.Rows(0)("PTN_DAYAGE") > 0) Then
                    txtAgeDays.Value = PtList.Rows(0)("PTN_DAYAGE")
                End If

                txtName.Value = PtName

                ddlGender.SelectedValue = gender
                If Not IsDBNull(PtList.Rows(0)("PTC_MOBILE")) Then
                    txtMobile.Value = PtList.Rows(0)("PTC_MOBILE")
                Else
                    txtMobile.Value = ""
                End If
                ' A DBNull last-visited doctor blanks the doctor name, even if the consultation
                ' lookup filled it above.
                If Not IsDBNull(PtList.Rows(0)("LastVisitedDoctor")) Then
                    txtDoctor.Value = PtList.Rows(0)("LastVisitedDoctor")
                Else
                    txtDoctor.Value = ""
                End If
                ddlTitle.SelectedValue = PtList.Rows(0)("SalutationCode")
                Dim dtDoctors As DataTable = New DoctorBLL().GetDatatable("", "", "", "")
                If Not IsNothing(dtDoctors) Then
                    ' Reverse lookup from doctor name to code. If no doctor matches, hdnDocCode
                    ' keeps the consultation code set earlier.
                    Dim drrow() As DataRow = dtDoctors.Select("[DocName]='" & PtList.Rows(0)("LastVisitedDoctor").ToString.Trim.Replace("'", "''") & "'")
                    If drrow.Count > 0 Then
                        hdnDocCode.Value = drrow(0).Item("DoCode")
                    End If
                End If
            End If

            If Not IsNothing(Adno) Then
                If Adno.Length > 0 Then
                    ptinfo = ipBLL.GetPatientBedInfoById(Adno, "")
                    If ptinfo.Rows.Count > 0 Then
                        DocName = ptinfo.Rows(0)("Doctor_Name")
                        hdnDocCode.Value = ptinfo.Rows(0)("Doctor_Code")
                    End If

                End If

            End If


        Catch ex As Exception
            ' Any failure lands here, including a patient number with no matching row (Rows(0) on
            ' an empty table). The user sees the invalid-number warning.
            _genFun.RunScript(Me, "ShowError('Warning','Please enter a Valid Patient Number ')", False)
            _genFun.AddToLogFile("Method : " & MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Normalises the typed number through PatientNumberConvert and writes it back to the box, so
    ''' the later lookups and the saved PT_NO use the converted form.
    ''' </summary>
    Public Sub LoadPatientDetails()
        Try
            If (txtPatientId.Value.Trim().Length > 0) Then
                Dim ptno As String = New PatientBLL().PatientNumberConvert(txtPatientId.Value)
                txtPatientId.Value = ptno
                LoadPatientInfo(ptno)
                txtPatientId.Visible = True
            Else
                txtPatientId.Focus()
                _genFun.RunScript(Me, "ShowError('Warning','Please Enter a Valid Patient Number ');", False)
            End If
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Clears the doctor and visit-date values before a new patient search, so a previous patient's
    ''' doctor code or visit date is not saved with the next ticket.
    ''' </summary>
    Sub ClearAll()
        txtName.Value = String.Empty
        txtDoctor.Value = String.Empty
        hdnDocCode.Value = String.Empty
        txtDate.Value = String.Empty
    End Sub
    ''' <summary>
    ''' Repeats FillGroup's cascade for the newly chosen sub-group. Unlike FillGroup, it checks that
    ''' the details lookup returned a row before reading GR_CODE.
    ''' </summary>
    Protected Sub ddlGroup_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlGroup.SelectedIndexChanged
        Dim oDtGrDt As DataTable = _crmBll.GetGroupDetails(ddlGroup.SelectedValue)

        If Not IsNothing(oDtGrDt) And oDtGrDt.Rows.Count > 0 Then

            FillDepartments(oDtGrDt.Rows(0)("GR_CODE"))
        End If

        FillNatureOfIssue(ddlGroup.SelectedValue)
        FillAgents(ddlGroup.SelectedValue)
    End Sub


    ''' <summary>
    ''' Requires a patient number, clears the previous patient's doctor and date values, and loads
    ''' the new patient. The last-visits panel is hidden because its dates belonged to the earlier
    ''' lookup.
    ''' </summary>
    Protected Sub btnPatSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPatSearch.Click
        If txtPatientId.Value = "" Then
            _genFun.RunScript(Me, "ShowError('Warning','Please enter a Valid Patient Number ')", False)
            txtPatientId.Focus()
            Exit Sub
        End If
        ClearAll()
        LoadPatientDetails()
        divLastVisits.Style.Add("display", "none")
    End Sub

    ''' <summary>
    ''' Checks title, name, mobile, subject and description in that order; the first one missing
    ''' shows a warning, takes focus and stops. It then maps the form into a CrmTickets object,
    ''' saves it, and calls CloseTicket on the client.
    ''' </summary>
    Protected Sub btnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.ServerClick
        Try
            Dim oTck As New CrmTickets

            If ddlTitle.SelectedIndex = 0 Then
                _genFun.RunScript(Me, "ShowError('Warning','Please select title ')", False)
                ddlTitle.Focus()
                Exit Sub
            End If

            If txtName.Value = "" Then
                _genFun.RunScript(Me, "ShowError('Warning','Please enter name ')", False)
                txtName.Focus()
                Exit Sub
            End If
            If txtMobile.Value = "" Then
                _genFun.RunScript(Me, "ShowError('Warning','Please enter mobile ')", False)
                txtMobile.Focus()
                Exit Sub
            End If
            If txtSubject.Value = "" Then
                _genFun.RunScript(Me, "ShowError('Warning','Please enter subject ')", False)
                txtSubject.Focus()
                Exit Sub
            End If
            If txtDescription.Text = "" Then
                _genFun.RunScript(Me, "ShowError('Warning','Please enter ticket description ')", False)
                txtDescription.Focus()
                Exit Sub
            End If

            ' An empty serial marks the ticket as new for SaveTickets.
            oTck.CT_SLNO = "" 'New ticket
            oTck.MH_CODE = ddlHospital.SelectedValue
            oTck.CP_CODE = ddlPriority.SelectedValue
            oTck.CR_CODE = ddlRequestType.SelectedValue
            oTck.CTC_GENDER = ddlGender.SelectedValue
            oTck.CTC_MOBILE = txtMobile.Value.Trim()

            oTck.CTC_NAME = txtName.Value.Trim()
            oTck.GR_CODE = ddlDepartment.SelectedValue

            oTck.IS_CODE = ddlSource.SelectedValue
            oTck.PFOP_SLNO = ddlIssueNature.SelectedValue

            oTck.SA_CODE = ddlTitle.SelectedValue

            oTck.SG_CODE = ddlGroup.SelectedValue
            oTck.TSC_CANCEL = "N"
            oTck.TSC_DETAIL = txtDescription.Text.Trim()
            oTck.TSC_ID = ddlStatus.SelectedValue

            oTck.TSC_SUBJECT = txtSubject.Value.Trim()
            oTck.US_CODE = Session("UserCode")

            ' The "0" placeholder from FillAgents becomes an empty code, so the ticket is saved
            ' without an agent.
            If ddlAgent.SelectedValue = "0" Then
                oTck.AgentUserCode = ""
            Else
                oTck.AgentUserCode = ddlAgent.SelectedValue
            End If

            ' A blank age box becomes 0. IIf evaluates both branches, which is harmless here
            ' because neither has side effects.
            oTck.DayAge = IIf(txtAgeDays.Value.Trim <> "", txtAgeDays.Value.Trim, 0)
            oTck.MonthAge = IIf(txtAgeMonths.Value.Trim <> "", txtAgeMonths.Value, 0)
            oTck.YearAge = IIf(txtAgeYears.Value.Trim <> "", txtAgeYears.Value.Trim, 0)
            ' hdnslnos carries the attachment serials that LoadAttachments also reads. It is set
            ' here and also passed separately to SaveTickets.
            oTck.CA_SLNO = hdnslnos.Value
            ' Patient number, doctor code and visit date are sent only when CheckUserRights has
            ' enabled the patient section; otherwise they are blanked.
            If hdnHisEnabled.Value = True Then
                oTck.DO_CODE = hdnDocCode.Value.Trim()
                oTck.PT_NO = txtPatientId.Value.Trim()
                If (txtDate.Value.Trim.Length > 0) Then
                    ' The visit date text is read with the day/month/year pattern "dd/MM/yyyy",
                    ' the same format btnLastVisits writes into txtDate.
                    _genFun.ConvertToDate(txtDate.Value.Trim(), oTck.CTD_LASTVISITDATE, "dd/MM/yyyy")
                Else
                    ' Date.MinValue is the value used for "no last visit date" in both branches.
                    oTck.CTD_LASTVISITDATE = Date.MinValue
                End If

            Else
                oTck.DO_CODE = ""
                oTck.PT_NO = ""
                oTck.CTD_LASTVISITDATE = Date.MinValue
            End If

            ' SaveTickets returns Object. A success or error message is shown only for a Boolean
            ' result; any other result shows neither. CloseTicket runs on every path that reaches
            ' the end of the Try block.
            Dim objStatus As Object = New CrmBLL().SaveTickets(oTck, hdnslnos.Value.Trim())

            If TypeOf (objStatus) Is Boolean Then
                If objStatus = True Then
                    _genFun.RunScript(Me, "ShowError('Info','Data Saved Successfully')", False)
                Else
                    _genFun.RunScript(Me, "ShowError('Error','There is an Error')", False)
                End If
            End If
            _genFun.RunScript(Me, "CloseTicket();", True)
        Catch ex As Exception
            _genFun.RunScript(Me, "ShowError('Error','There is an Error')", False)
            _genFun.AddToLogFile("Method : " & MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Loads the patient first, so the box holds the converted number, then fetches visits for that
    ''' number. Row 0 fills txtDate and btnDate1, and rows 1 and 2 fill btnDate2 and btnDate3. For
    ''' example, two visit rows leave btnDate3 blank.
    ''' </summary>
    Protected Sub btnLastVisits_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLastVisits.ServerClick
        If txtPatientId.Value = "" Then
            _genFun.RunScript(Me, "ShowError('Warning','Please enter a Valid Patient Number ')", False)
            txtPatientId.Focus()
            Exit Sub
        End If

        LoadPatientDetails()
        Dim oDtVst As DataTable = _crmBll.GetLastVisitByPtID(txtPatientId.Value)
        If Not IsNothing(oDtVst) And oDtVst.Rows.Count > 0 Then
            divLastVisits.Style.Add("display", "")
            txtDate.Value = If(Not IsDBNull(oDtVst.Rows(0)("VSD_DATE")), _genFun.GetDateString(CDate(oDtVst.Rows(0)("VSD_DATE")), "dd/MM/yyyy"), "")
            btnDate1.Text = If(Not IsDBNull(oDtVst.Rows(0)("VSD_DATE")), _genFun.GetDateString(CDate(oDtVst.Rows(0)("VSD_DATE")), "dd/MM/yyyy"), "")
            btnDate2.Text = If(oDtVst.Rows.Count > 1 AndAlso Not IsDBNull(oDtVst.Rows(1)("VSD_DATE")), _genFun.GetDateString(CDate(oDtVst.Rows(1)("VSD_DATE")), "dd/MM/yyyy"), "")
            btnDate3.Text = If(oDtVst.Rows.Count > 2 AndAlso Not IsDBNull(oDtVst.Rows(2)("VSD_DATE")), _genFun.GetDateString(CDate(oDtVst.Rows(2)("VSD_DATE")), "dd/MM/yyyy"), "")
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the attachment list HTML for the serials in hdnslnos. The storage location comes
    ''' from the patient's scanned-file-path row, or from hospital settings when there is no row or
    ''' its FTP path is blank. Links take the form web base + folder + patient number +
    ''' "/CRMTickets/" + stored file name.
    ''' </summary>
    Private Sub LoadAttachments()
        Try

            Dim UserName As String = ""
            Dim FtpPassword As String = ""
            Dim FtpPath As String = ""
            Dim WebImagePath As String = ""
            Dim filefolder As String = ""
            Dim DocumentDate As DateTime
            Dim oSettingsBll As New SettingsBLL
            Dim hospitalSettings As HospitalSettingsDto = oSettingsBll.GetHospitalSettings()
            Dim oPatientFileBll As New PatientFileBLL
            Dim dt = oPatientFileBll.GetScannedFilePath(txtPatientId.Value.Trim())
            If dt.Rows.Count > 0 Then
                FtpPath = CStr(IIf(IsDBNull(dt.Rows(0).Item("SFC_FTPPATH")) = True, "", dt.Rows(0)("SFC_FTPPATH")))
                UserName = CStr(IIf(IsDBNull(dt.Rows(0)("SFC_FTPPATHUSNAME")) = True, "", dt.Rows(0)("SFC_FTPPATHUSNAME")))
                FtpPassword = CStr(IIf(IsDBNull(dt.Rows(0)("SFC_FTPPATHPWD")) = True, "", dt.Rows(0)("SFC_FTPPATHPWD")))
                WebImagePath = CStr(IIf(IsDBNull(dt.Rows(0)("SFC_HTTPPATH")) = True, "", dt.Rows(0)("SFC_HTTPPATH")))
            Else
                FtpPath = hospitalSettings.FtpImagePath
                UserName = hospitalSettings.FtpUserName
                FtpPassword = hospitalSettings.FtpPassword
                WebImagePath = hospitalSettings.WebImagePath
            End If

            ' A blank FTP path in the patient row switches all four values to the hospital
            ' settings, not just the path.
            If (FtpPath = "") Then
                FtpPath = hospitalSettings.FtpImagePath
                UserName = hospitalSettings.FtpUserName
                FtpPassword = hospitalSettings.FtpPassword
                WebImagePath = hospitalSettings.WebImagePath
            End If
            ' A configured folder name such as "Docs" becomes "/Docs/"; a missing or empty setting
            ' becomes "/PatientDocs/". The same rule is used in UploadImage and DeleteImage, so
            ' all three build the same paths.
            filefolder = ConfigurationManager.AppSettings("PatientFileFolder")
            If IsNothing(filefolder) Then
                filefolder = "/PatientDocs/"
            ElseIf (String.IsNullOrEmpty(filefolder)) Then
                filefolder = "/PatientDocs/"
            Else
                filefolder = "/" & filefolder & "/"
            End If

            Dim patientfolder As String = filefolder & txtPatientId.Value.Trim() & "/CRMTickets/"

            ' patientfolder already starts with "/", so trailing slashes are trimmed from the
            ' bases to avoid "//" when they are joined.
            FtpPath = FtpPath.TrimEnd("/"c)
            WebImagePath = WebImagePath.TrimEnd("/"c)

            Dim fullWebPath As String = WebImagePath & patientfolder

            Dim dtimageData As DataTable = _crmBll.GetUploadedData(hdnslnos.Value.Trim())

            Dim sb As StringBuilder = New StringBuilder
            If dtimageData.Rows.Count > 0 Then
                For i = 0 To dtimageData.Rows.Count - 1
                    sb.AppendLine("        <div id='divAttachmnt' style='width: 91%;'>")
                    If Not IsDBNull(dtimageData.Rows(i).Item("CAC_FILETYPE")) Then
                        Dim imgurlextnsion As String = dtimageData.Rows(i).Item("CAC_FILETYPE")
                        ' The icon is chosen from the stored file type, which UploadImage saves as
                        ' the client's extension; a type not listed here gets no icon.
                        If (imgurlextnsion.Trim() = "gif") Then
                            sb.AppendLine(" <div style='float:left;'><img src='../img/gifs.png' style='height: 23px;' /></div>")
                        ElseIf (imgurlextnsion = "jpg" Or imgurlextnsion = "jpeg") Then
                            sb.AppendLine(" <div style='float:left;'><img src='../img/jpgs.png' style='height: 23px;' /></div>")
                        ElseIf (imgurlextnsion = "png") Then
                            sb.AppendLine(" <div style='float:left;'><img src='../img/pngs.png' style='height: 23px;' /></div>")

                        ElseIf (imgurlextnsion = "doc" Or imgurlextnsion = "docx") Then
                            sb.AppendLine(" <div style='float:left;'><img src='../img/docs.png' style='height: 23px;' /></div>")

                        ElseIf (imgurlextnsion = "xls" Or imgurlextnsion = "xlsx") Then
                            sb.AppendLine(" <div style='float:left;'><img src='../img/excel.png' style='height: 23px;' /></div>")

                        ElseIf (imgurlextnsion = "pdf") Then
                            sb.AppendLine(" <div style='float:left;'><img src='../img/pdfs.png' style='height: 23px;' /></div>")
                        End If
                    End If

                    If Not IsDBNull(dtimageData.Rows(i).Item("CAC_FILENAME")) Then
                        Dim subimgsplit = CType(dtimageData.Rows(i).Item("CAC_FILENAME"), String)

                        ' Stored names follow UploadImage's pattern
                        ' number_name_timestamp_original. Index 3 is the original-name part shown
                        ' as the link text; for example "P100_AnnaMaria_<stamp>_scan.pdf" displays
                        ' "scan.pdf".
                        Dim namespl As String() = subimgsplit.Split("_"c)
                        Dim filename = namespl(3)
                        sb.AppendLine("<a href=" & fullWebPath & dtimageData.Rows(i).Item("CAC_FILENAME") & "> <div style='float:left;' class='divfilepath' data-url=" & fullWebPath & dtimageData.Rows(i).Item("CAC_FILENAME") & ">" & filename & "</div></a>")
                    End If

                    If Not IsDBNull(dtimageData.Rows(i).Item("CAD_EDDATE")) Then
                        _genFun.ConvertToDate(dtimageData.Rows(i).Item("CAD_EDDATE"), DocumentDate, "dd/MM/yyyy hh:mm:ss")

                        sb.AppendLine(" <div style='float:left;'>" & dtimageData.Rows(i).Item("CAD_EDDATE") & "</div>")
                    End If
                    Dim imagespath As String = fullWebPath & IIf(IsDBNull(dtimageData.Rows(i).Item("CAC_FILENAME")), "", dtimageData.Rows(i).Item("CAC_FILENAME"))
                    ' The delete control carries the stored file name and the attachment serial
                    ' CA_SLNO for the client DeleteFile handler.
                    sb.AppendLine(" <div title='Delete Image' style='float:right; cursor:pointer;' onclick='DeleteFile(this);' data-Virtualpath=" & IIf(IsDBNull(dtimageData.Rows(i).Item("CAC_FILENAME")), "", dtimageData.Rows(i).Item("CAC_FILENAME")) & " data-file=" & dtimageData.Rows(i).Item("CAC_FILENAME") & " data-slno=" & dtimageData.Rows(i).Item("CA_SLNO") & ">    <img src='../Img/Clear.png' height='20' /></div>")
                    sb.AppendLine("        </div>")
                    sb.AppendLine("<div style='height:5px;background-color:white;'></div>")
                Next
            End If

            ' Replaces the whole block each time, so the list always reflects the current rows
            ' rather than adding to the previous HTML.
            divAtt.InnerHtml = sb.ToString()

        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the attachment list, then deletes every file in the Temp folder that UploadImage
    ''' uses for staging.
    ''' </summary>
    Protected Sub btnUpload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpload.Click
        LoadAttachments()
        Dim Mypath As String = Server.MapPath("Temp/")
        Dim delfile() As String = System.IO.Directory.GetFiles(Mypath)
        For Each foundFile As String In delfile
            IO.File.Delete(foundFile)
        Next
    End Sub
    ''' <summary>
    ''' Checks the chosen file against the allowed list in ViewState. The text after the last dot is
    ''' upper-cased and compared with each trimmed, non-blank entry. For example, "report.Pdf" gives
    ''' "PDF" and matches "JPG, PDF". A name without a dot compares the whole name, since
    ''' LastIndexOf returns -1 and Substring(0) is the full string.
    ''' </summary>
    Private Function ValidateImageData() As Boolean
        _genFun.RunScript(Me, "loadTabs();", False)
        If FupFname.HasFile Then
            Dim fileImage As String = FupFname.FileName

            Dim types = ViewState("sFileTypes").ToString()

            Dim allowedTypes() As String = types.Split(","c)

            Dim matches = From type In allowedTypes
                          Where type.Trim() = fileImage.Substring(fileImage.LastIndexOf(".") + 1).ToUpper().Trim() And type <> ""
                          Select type

            ' With no match, FirstOrDefault returns Nothing, and in VB Nothing = "" is True, so
            ' the rejection branch runs.
            If matches.FirstOrDefault() = "" Then
                _genFun.RunScript(Me, "ShowError('Error','Uploaded file type is not allowed');", True)
                spfile.InnerText = ""
                Return False
            End If
        Else
            _genFun.RunScript(Me, "ShowError('Error','Please Select Any File');", True)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' AJAX upload. It receives base64 content, an extension, the client file path, and the patient
    ''' number and name. It returns a dictionary whose "value" is blank on rejection or failure, or
    ''' the string returned by InsertAttachment on success. Order of steps: session and type check,
    ''' storage lookup, name checks, remote folder creation, temp staging, FTP upload, database
    ''' record.
    ''' </summary>
    <WebMethod(EnableSession:=True)> _
    Public Shared Function UploadImage(ByVal data As String, ByVal ext As String, ByVal filereal As String, ByVal ptno As String, ByVal ptname As String) As Dictionary(Of String, String)
        Dim genfun As New GenFunction()
        Dim Filereal1 As String = ""

        Dim filedata = Convert.FromBase64String(data)
        Dim memStream As New MemoryStream(filedata, 0, filedata.Length)
        memStream.Write(filedata, 0, filedata.Length)

        Dim FtpPassword As String = ""
        Dim FtpUser As String = ""
        Dim ftppath As String = ""
        Dim filefolder As String = ""

        Dim results As New Dictionary(Of String, String)()
        Try
            Dim allowedTypes() As String = New AppsettingsBLL().GetDocumentFileTypes().ToUpper().Split(","c)
            ' Re-reads the allowed types from settings instead of ViewState, which a static method
            ' cannot reach. It rejects when no user is in session or when the upper-cased
            ' extension (for example "pdf" as "PDF") is not listed.
            If IsNothing(HttpContext.Current.Session("UserCode")) OrElse Not allowedTypes.Any(Function(type) type.Trim() <> "" And type.Trim() = ext.Trim().ToUpper()) Then
                results.Add("value", "")
                Return results
            End If
            Dim oSettingsBll As New SettingsBLL
            Dim hospitalSettings As HospitalSettingsDto = oSettingsBll.GetHospitalSettings()
            Dim oPatientFileBll As New PatientFileBLL
            Dim dt = oPatientFileBll.GetScannedFilePath(ptno)
            If dt.Rows.Count > 0 Then

                ftppath = CStr(IIf(IsDBNull(dt.Rows(0)("SFC_FTPPATH")) = True, "", dt.Rows(0)("SFC_FTPPATH")))
                FtpUser = CStr(IIf(IsDBNull(dt.Rows(0)("SFC_FTPPATHUSNAME")) = True, "", dt.Rows(0)("SFC_FTPPATHUSNAME")))
                FtpPassword = CStr(IIf(IsDBNull(dt.Rows(0)("SFC_FTPPATHPWD")) = True, "", dt.Rows(0)("SFC_FTPPATHPWD")))
            Else
                ftppath = hospitalSettings.FtpImagePath
                FtpUser = hospitalSettings.FtpUserName
                FtpPassword = hospitalSettings.FtpPassword
            End If

            If (ftppath = "") Then
                ftppath = hospitalSettings.FtpImagePath
                FtpUser = hospitalSettings.FtpUserName
                FtpPassword = hospitalSettings.FtpPassword
            End If

            filefolder = ConfigurationManager.AppSettings("PatientFileFolder")
            If IsNothing(filefolder) Then
                filefolder = "/PatientDocs/"
            ElseIf (String.IsNullOrEmpty(filefolder)) Then
                filefolder = "/PatientDocs/"
            Else
                filefolder = "/" & filefolder & "/"
            End If
            ' For example, with the default folder and patient P100 this gives
            ' "/PatientDocs/P100/CRMTickets/".
            Dim patientfolder As String = filefolder + ptno + "/CRMTickets/"

            If ptname.Trim <> "" Then
                ' Spaces are removed from the patient name so it can serve as one segment of the
                ' stored file name.
                ptname = ptname.Replace(" ", "")
            Else
                ptname = ""
            End If

            If filereal.Trim <> "" Then
                ' Takes the third backslash-separated segment of the client path and removes its
                ' spaces; for example "C:\fakepath\my scan.pdf" gives "myscan.pdf". A path with
                ' fewer than three segments throws, which the Catch turns into a blank result.
                Dim name As String() = filereal.Trim().Split("\"c)
                Filereal1 = name(2)
                If Filereal1 <> "" Then
                    Filereal1 = Filereal1.Replace(" ", "")
                End If
            End If
            ftppath = ftppath.TrimEnd("/"c)

            ' Every part that goes into the folder or file name must be free of path separators
            ' and other invalid file-name characters, and must not be "." or "..".
            If Not IsPlainName(ptno) OrElse Not IsPlainName(ptname) OrElse Not IsPlainName(Filereal1) OrElse Not IsPlainName(ext) Then
                results.Add("value", "")
                Return results
            End If

            If (FolderCreate(patientfolder, FtpUser, FtpPassword, ftppath, patientfolder)) Then
                ' For example "P100_AnnaMaria_<ddMMyyyyhhmmss>_myscan.pdf", once the extension is
                ' appended. LoadAttachments relies on the original name being the fourth
                ' underscore-separated part.
                Dim NewName As String = ptno + "_" + ptname + "_" + Date.Now.ToString("ddMMyyyyhhmmss") + "_" + Filereal1
                If ((Not memStream Is Stream.Null) Or (Not IsNothing(memStream))) Then
                    Dim filetempPath = HttpContext.Current.Server.MapPath("Temp/")
                    If Not IO.Directory.Exists(filetempPath) Then
                        IO.Directory.CreateDirectory(filetempPath)
                    End If

                    ' Resolves both paths to full form and requires the staged file to stay inside
                    ' Temp, as a second guard alongside IsPlainName.
                    Dim fullTempDir As String = Path.GetFullPath(filetempPath)
                    Dim fullTempFile As String = Path.GetFullPath(filetempPath & NewName & "." & ext)
                    If Not fullTempFile.StartsWith(fullTempDir, StringComparison.OrdinalIgnoreCase) Then
                        results.Add("value", "")
                        Return results
                    End If

                    ' CreateNew throws if a file of the same name exists, for example two uploads
                    ' of the same file within one second. The Catch then returns a blank value.
                    Dim writeStream As New FileStream(filetempPath & NewName & "." & ext, FileMode.CreateNew, FileAccess.ReadWrite)
                    writeStream.Write(filedata, 0, filedata.Length)
                    writeStream.Dispose()

                    Dim namet As String = ftppath & "/" & patientfolder & "/" & NewName & "." & ext
                    ' UploadFile reads the staged copy back from disk and deletes it after a
                    ' successful transfer; a WebException it rethrows ends in the Catch below.
                    If UploadFile(filedata, namet, FtpUser, FtpPassword, ftppath, patientfolder, filetempPath & NewName & "." & ext) Then
                        Dim attachments = New crmTicketAttachments
                        attachments.CAC_FILENAME = NewName & "." & ext
                        attachments.CAC_FILETYPE = ext

                        Dim oRes = New CrmBLL().InsertAttachment(attachments)
                        ' Only a non-blank string result is returned as "value". Any other result
                        ' gives back a dictionary with no "value" key at all.
                        If TypeOf (oRes) Is String Then
                            If oRes.Trim <> "" Then results.Add("value", oRes)
                        End If

                        Return results
                    Else
                        results.Add("value", "")
                        Return results
                    End If
                End If
            End If
        Catch ex As Exception
            genfun.AddToLogFile("Method : " & MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
            results.Add("value", "")
            Return results
        Finally
            ' Runs on every exit, including the early Returns, so the memory stream is always
            ' disposed.
            memStream.Flush()
            memStream.Dispose()
        End Try
        Return results
    End Function
    ''' <summary>
    ''' Sends an FTP make-directory command for ftpPath + "/" + folder_name. A 550 "file
    ''' unavailable" reply is taken to mean the folder already exists and counts as success. Other
    ''' WebExceptions are logged and return False, which makes UploadImage skip the upload.
    ''' </summary>
    Private Shared Function FolderCreate(ByVal folder_name As String, ByVal userName As String, ByVal pass As String, ByVal ftpPath As String, ByVal patientfolder As String) As Boolean
        Try
            Dim ftpRequest As FtpWebRequest = DirectCast(WebRequest.Create(ftpPath & "/" & folder_name), FtpWebRequest)
            ftpRequest.Credentials = New NetworkCredential(userName, pass)
            ftpRequest.Method = WebRequestMethods.Ftp.MakeDirectory
            ftpRequest.KeepAlive = False
            Dim ftpResponse As FtpWebResponse = DirectCast(ftpRequest.GetResponse(), FtpWebResponse)
            ftpResponse.Close()
        Catch ex As WebException
            Dim hresponse As FtpWebResponse = DirectCast(ex.Response, FtpWebResponse)
            If (hresponse.StatusCode = FtpStatusCode.ActionNotTakenFileUnavailable) Then
                Return True
            Else
                hresponse.Close()
                Dim genFun As New GenFunction()
                genFun.AddToLogFile("Method : " & MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
                Return False
            End If
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Stores the local file at filename to the FtpFileName URL using passive, binary mode, then
    ''' deletes the local file. A WebException is logged and rethrown, so the caller's Catch decides
    ''' the result. Other exceptions are not caught here.
    ''' </summary>
    Private Shared Function UploadFile(ByVal SourceFile As Byte(), ByVal FtpFileName As String, ByVal ftpUserName As String, ByVal ftpPassword As String, Optional ByVal ftppath As String = "", Optional ByVal filefolder As String = "", Optional ByVal filename As String = "") As Boolean
        Try
            Dim ftpRequest As FtpWebRequest = DirectCast(WebRequest.Create(FtpFileName), FtpWebRequest)

            ftpRequest.Method = WebRequestMethods.Ftp.UploadFile
            ftpRequest.Credentials = New NetworkCredential(ftpUserName, ftpPassword)
            ftpRequest.UsePassive = True
            ftpRequest.UseBinary = True
            ftpRequest.KeepAlive = False
            Dim fbytes As Byte()
            Using fs As New FileStream(filename, FileMode.Open)
                ' Reads the whole staged file into memory; the byte count is fs.Length - 1 as an
                ' upper bound, giving exactly fs.Length bytes.
                fbytes = New Byte(CInt(fs.Length) - 1) {}
                fs.Read(fbytes, 0, fs.Length)
                fs.Flush()
                fs.Close()
                fs.Dispose()

            End Using

            ' Setting ContentLength before opening the request stream tells the FTP request how
            ' many bytes to send.
            ftpRequest.ContentLength = fbytes.Length
            Dim requestStream As Stream = ftpRequest.GetRequestStream()
            requestStream.Write(fbytes, 0, fbytes.Length)
            requestStream.Close()
            Dim ftpResponse As FtpWebResponse = DirectCast(ftpRequest.GetResponse, FtpWebResponse)
            ftpResponse.Close()
            Dim oFileInfo As FileInfo = New FileInfo(filename)
            If oFileInfo.Exists Then
                IO.File.Delete(filename)

            End If
            Return True
        Catch ex As WebException
            Dim genFun As New GenFunction()
            genFun.AddToLogFile("Method : " & MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns True for Nothing and for the empty string. Any character from
    ''' GetInvalidFileNameChars, which includes the path separators, makes it False, as do the names
    ''' "." and "..".
    ''' </summary>
    Private Shared Function IsPlainName(ByVal value As String) As Boolean
        If value Is Nothing Then Return True
        Return value.IndexOfAny(Path.GetInvalidFileNameChars()) < 0 AndAlso value <> "." AndAlso value <> ".."
    End Function

    ''' <summary>
    ''' AJAX delete. It resolves the FTP location the same way as UploadImage, then removes the
    ''' remote file and the attachment record. It returns "Success", or an empty string when there
    ''' is no session user, a name fails IsPlainName, or an FTP error other than 550 occurs.
    ''' </summary>
    <WebMethod(EnableSession:=True)>
    Public Shared Function DeleteImage(ByVal imageName As String, ByVal ptno As String, ByVal vpath As String, ByVal attslno As String) As String
        Dim result = ""
        Dim genFun As New GenFunction()
        Dim UserName As String = ""
        Dim FtpPassword As String = ""
        Dim filefolder As String = ""
        Dim FtpPath As String = ""
        Try
            Dim oSettingsBll As New SettingsBLL
            Dim hospitalSettings As HospitalSettingsDto = oSettingsBll.GetHospitalSettings()
            Dim oPatientFileBll As New PatientFileBLL
            Dim dt = oPatientFileBll.GetScannedFilePath(ptno)
            If dt.Rows.Count > 0 Then
                FtpPath = CStr(IIf(IsDBNull(dt.Rows(0)("SFC_FTPPATH")) = True, "", dt.Rows(0)("SFC_FTPPATH")))
                UserName = CStr(IIf(IsDBNull(dt.Rows(0)("SFC_FTPPATHUSNAME")) = True, "", dt.Rows(0)("SFC_FTPPATHUSNAME")))
                FtpPassword = CStr(IIf(IsDBNull(dt.Rows(0)("SFC_FTPPATHPWD")) = True, "", dt.Rows(0)("SFC_FTPPATHPWD")))
            Else
                FtpPath = hospitalSettings.FtpImagePath
                UserName = hospitalSettings.FtpUserName
                FtpPassword = hospitalSettings.FtpPassword
            End If

            If (FtpPath = "") Then
                FtpPath = hospitalSettings.FtpImagePath
                UserName = hospitalSettings.FtpUserName
                FtpPassword = hospitalSettings.FtpPassword
            End If
            filefolder = ConfigurationManager.AppSettings("PatientFileFolder")
            If IsNothing(filefolder) Then
                filefolder = "/PatientDocs/"
            ElseIf (String.IsNullOrEmpty(filefolder)) Then
                filefolder = "/PatientDocs/"
            Else
                filefolder = "/" & filefolder & "/"
            End If

            ' The session and name checks come after the settings lookup but before any FTP
            ' request is built from ptno or imageName.
            If IsNothing(HttpContext.Current.Session("UserCode")) OrElse Not IsPlainName(ptno) OrElse Not IsPlainName(imageName) Then
                Return result
            End If

            Dim patientfolder As String = filefolder & ptno & "/CRMTickets/"
            ' FtpPath is trimmed and patientfolder starts with "/", so the URL has single slashes,
            ' for example base + "/PatientDocs/P100/CRMTickets/" + file.
            Dim name As String = FtpPath.TrimEnd("/"c) & patientfolder & imageName

            Dim ftpRequest As FtpWebRequest = DirectCast(WebRequest.Create(name), FtpWebRequest)
            ftpRequest.Credentials = New NetworkCredential(UserName, FtpPassword)
            ftpRequest.Method = WebRequestMethods.Ftp.DeleteFile
            ftpRequest.KeepAlive = False
            Dim ftpResponse As FtpWebResponse = DirectCast(ftpRequest.GetResponse(), FtpWebResponse)

            ' The database record is removed only after the FTP delete has returned without error.
            Dim attid = New CrmBLL().DeleteImage(attslno, imageName)

            ftpResponse.Close()
            result = "Success"
            Return result
        Catch ex As WebException
            genFun.AddToLogFile("Method : " & MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
            Dim hresponse As FtpWebResponse = DirectCast(ex.Response, FtpWebResponse)
            ' A 550 reply means the remote file is already gone; the record is still deleted and
            ' "Success" returned, so the list entry can be cleared.
            If hresponse.StatusCode = FtpStatusCode.ActionNotTakenFileUnavailable Then
                Dim attid = New CrmBLL().DeleteImage(attslno, imageName)
                result = "Success"
                Return result
            Else
                hresponse.Close()
            End If
        End Try
        Return result
    End Function
End Class
