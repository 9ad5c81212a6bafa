''' <summary>One test for each job of the New Ticket page, through the running host.</summary>
Public Class JobTests
    ''' <summary>
    ''' Covers the first load for the default signed-in user. Every list must hold exactly these
    ''' entries in this order. The first hospital must be preselected, the patient-id block must be
    ''' visible, the HIS flag must render as "True" and the allowed upload types must be written
    ''' into page script.
    ''' </summary>
    <Fact>
    Public Sub OpenTheFormWithListsFromTheDatabase()
        Dim b = Browser.SignedIn()
        Assert.Equal(New String() {"City Hospital", "Lakeside Clinic"}, b.Options("ddlHospital"))
        ' Of these lists, only title and agent start with a "--Select--" placeholder.
        Assert.Equal(New String() {"--Select--", "Mr.", "Mrs.", "Ms.", "Dr."}, b.Options("ddlTitle"))
        Assert.Equal(New String() {"Phone", "Email", "Walk-in"}, b.Options("ddlSource"))
        Assert.Equal(New String() {"High", "Medium", "Low"}, b.Options("ddlPriority"))
        Assert.Equal(New String() {"Complaint", "Enquiry", "Feedback"}, b.Options("ddlRequestType"))
        Assert.Equal(New String() {"Open", "In Progress", "Closed"}, b.Options("ddlStatus"))
        Assert.Equal(New String() {"--Select--", "Ravi Kumar"}, b.Options("ddlAgent"))
        ' Department and issue nature depend on the current group. These are the initial group's
        ' values; the group-change test below shows the lists for group 2.
        Assert.Equal(New String() {"Front Office"}, b.Options("ddlDepartment"))
        Assert.Equal(New String() {"Appointment delayed", "Appointment cancelled"}, b.Options("ddlIssueNature"))
        Assert.Equal("H1", b.Selected("ddlHospital"))
        Assert.DoesNotContain("display: none", b.Tag("divPatId"))
        Assert.Equal("True", b.Value("hdnHisEnabled"))
        Assert.Contains("var AllowedFileTypes = 'pdf,jpg,png,docx'", b.Html)
    End Sub

    <Fact>
    Public Sub WithoutSessionGoesToSignIn()
        ' A new Browser has no session, so the page must redirect to the sign-in page before any
        ' form markup reaches the client.
        Dim b As New Browser
        b.Open(Browser.PageUrl)
        Assert.Equal("/CRMLogin.aspx", b.Url.AbsolutePath)
        Assert.DoesNotContain("ddlHospital", b.Html)
    End Sub

    ''' <summary>
    ''' A single postback of the group list with value "2" must refill all three dependent lists,
    ''' and the agent list must keep its placeholder.
    ''' </summary>
    <Fact>
    Public Sub ChangeGroupRefillsDepartmentNatureAndAgents()
        Dim b = Browser.SignedIn()
        b.PostBack("ddlGroup", "ddlGroup", "2")
        Assert.Equal(New String() {"Billing"}, b.Options("ddlDepartment"))
        Assert.Equal(New String() {"Wrong bill", "Refund pending"}, b.Options("ddlIssueNature"))
        Assert.Equal(New String() {"--Select--", "Asha Nair"}, b.Options("ddlAgent"))
    End Sub

    <Fact>
    Public Sub SearchPatientFillsTheirDetails()
        Dim b = Browser.SignedIn()
        ' The typed id has surrounding spaces and lower case. The search must trim it and
        ' upper-case it to "P100" before it fills the name, the age split into years, months and
        ' days, the mobile number, gender, title, and the doctor's name with its code in a hidden
        ' field.
        b.PostBack("btnPatSearch", "txtPatientId", " p100 ")
        Assert.Equal("P100", b.Value("txtPatientId"))
        Assert.Equal("Anil Varma", b.Value("txtName"))
        Assert.Equal({"45", "3", "12"}, {b.Value("txtAgeYears"), b.Value("txtAgeMonths"), b.Value("txtAgeDays")})
        Assert.Equal("9847000100", b.Value("txtMobile"))
        Assert.Equal("M", b.Selected("ddlGender"))
        Assert.Equal("1", b.Selected("ddlTitle"))
        Assert.Equal("John Mathew", b.Value("txtDoctor"))
        Assert.Equal("D2", b.Value("hdnDocCode"))

        ' An empty id produces a client-side warning call instead of a search.
        b.PostBack("btnPatSearch", "txtPatientId", "")
        Assert.Contains("ShowError('Warning','Please enter a Valid Patient Number ')", b.Html)
    End Sub

    <Fact>
    Public Sub LastThreeVisitsShowTheNewestDates()
        Dim b = Browser.SignedIn()
        b.PostBack("btnLastVisits", "txtPatientId", "P100")
        ' The three visit buttons run from newest to oldest, and txtDate takes the newest one.
        Assert.Equal({"01/12/2026", "20/11/2026", "15/10/2026"}, {b.Value("btnDate1"), b.Value("btnDate2"), b.Value("btnDate3")})
        Assert.Equal("01/12/2026", b.Value("txtDate"))
        Assert.DoesNotContain("display: none", b.Tag("divLastVisits"))

        ' The inserted visit row gives no date column. The visit panel must still render visible
        ' for this patient, but txtDate must stay empty.
        Store.Rows("INSERT INTO visits (pt_no, mh_code, do_code) VALUES ('P102', 'H1', 'D3')")
        b.PostBack("btnLastVisits", "txtPatientId", "P102")
        Assert.StartsWith("<div", b.Tag("divLastVisits"))
        Assert.DoesNotContain("display: none", b.Tag("divLastVisits"))
        Assert.Equal("", b.Value("txtDate"))
    End Sub

    <Fact>
    Public Sub SaveStoresTheTicketWithItsAttachments()
        Dim b = Browser.SignedIn()
        ' Upload returns the new attachment serial as a string. It returns an empty string when
        ' the upload is refused, as the attach test shows.
        Dim slno As String = b.Upload("scan.pdf", "P101", "deepa menon")
        ' Choosing group 3 before saving is what leads to sg_code 3 and the gr_code and pfop_slno
        ' values asserted on the saved row.
        b.PostBack("ddlGroup", "ddlGroup", "3")
        ' The first save has an empty name. It must stop at validation with a warning, and no row
        ' with that subject may be written.
        b.PostBack("btnSave", "ddlTitle", "2", "txtName", "", "txtMobile", "9847000101", "txtSubject", "Missing name")
        Assert.Contains("ShowError('Warning','Please enter name ')", b.Html)
        Assert.Equal(0, Store.Rows("SELECT 1 FROM crm_tickets WHERE tsc_subject = 'Missing name'").Rows.Count)

        ' The description arrives HTML-encoded and is decoded once, so "&amp;amp;" is stored as
        ' "&amp;". hdnslnos starts with a comma, and the serial after it must still be linked.
        b.PostBack("btnSave", "ddlTitle", "2", "txtName", "Deepa Menon", "txtMobile", "9847000101", "txtSubject", "Follow-up call",
                   "txtDescription", "&lt;p&gt;Call &lt;b&gt;back&lt;/b&gt; &amp;amp; confirm&lt;/p&gt;", "ddlPriority", "1", "ddlAgent", "U3",
                   "txtAgeYears", "32", "ddlGender", "F", "hdnslnos", "," & slno)
        Assert.Contains("ShowError('Info','Data Saved Successfully')", b.Html)
        Dim row As DataRow = Store.Rows("SELECT * FROM crm_tickets WHERE tsc_subject = 'Follow-up call' ORDER BY ct_slno DESC").Rows(0)
        ' H1 comes from the default hospital selection, U3 from the chosen agent and U1 from the
        ' signed-in user. CStr on every value lets numeric and text columns compare as strings.
        Assert.Equal({"H1", "2", "Deepa Menon", "9847000101", "F", "3", "10", "5", "1", "U3", "U1", "N", "1", "32"},
                     {row("mh_code"), row("sa_code"), row("ctc_name"), row("ctc_mobile"), row("ctc_gender"), row("sg_code"), row("gr_code"),
                      row("pfop_slno"), row("cp_code"), row("agent_us_code"), row("us_code"), row("tsc_cancel"), row("tsc_id"), row("ctn_yearage")}.Select(Function(v) CStr(v)))
        Assert.Equal("<p>Call <b>back</b> &amp; confirm</p>", row("tsc_detail"))
        ' The attachment uploaded before saving is tied to the new ticket by storing the ticket's
        ' ct_slno on the attachment row.
        Assert.Equal(row("ct_slno"), Store.Rows("SELECT ct_slno FROM crm_ticket_attachments WHERE ca_slno = @p0", CInt(slno)).Rows(0)(0))
    End Sub

    <Fact>
    Public Sub AttachPutsTheFileOnTheFtpServer()
        Dim b = Browser.SignedIn()
        Dim slno As String = b.Upload("lab report.pdf", "P100", "Anil Varma")
        Dim row As DataRow = Store.Rows("SELECT cac_filename, cac_filetype FROM crm_ticket_attachments WHERE ca_slno = @p0", CInt(slno)).Rows(0)
        ' The stored name joins the patient id, the name without spaces and fourteen digits. Then
        ' come the original file name without spaces and the extension once more, so "lab
        ' report.pdf" ends in "labreport.pdf.pdf".
        Assert.Matches("^P100_AnilVarma_\d{14}_labreport\.pdf\.pdf$", CStr(row("cac_filename")))
        Assert.Equal("pdf", row("cac_filetype"))
        Assert.Equal("content of lab report.pdf", IO.File.ReadAllText(Store.FtpFile("P100", CStr(row("cac_filename")))))

        ' Three uploads must be refused without adding a row: a name with a path separator, a type
        ' outside the allowed list, and a browser with no session.
        Dim count As Object = Store.Rows("SELECT count(*) FROM crm_ticket_attachments").Rows(0)(0)
        Assert.Equal("", b.Upload("docs/secret.pdf", "P100", "Anil Varma"))
        Assert.Equal("", b.Upload("setup.exe", "P100", "Anil Varma"))
        Assert.Equal("", New Browser().Upload("unsigned.pdf", "P100", "Anil Varma"))
        Assert.Equal(count, Store.Rows("SELECT count(*) FROM crm_ticket_attachments").Rows(0)(0))
    End Sub

    <Fact>
    Public Sub ListTheAttachments()
        Dim b = Browser.SignedIn()
        Dim pdf As String = b.Upload("discharge.pdf", "P100", "Anil Varma")
        Dim png As String = b.Upload("xray.png", "P100", "Anil Varma")
        ' Posting btnUpload with the serial list renders one link per attachment. Each link points
        ' into the patient's folder on the file server, uses an icon chosen by extension and
        ' carries data-slno for deletion.
        b.PostBack("btnUpload", "txtPatientId", "P100", "hdnslnos", pdf & "," & png)
        Dim name As String = CStr(Store.Rows("SELECT cac_filename FROM crm_ticket_attachments WHERE ca_slno = @p0", CInt(pdf)).Rows(0)(0))
        ' The visible label is the original name with the extension repeated, not the stored name.
        Assert.Contains(">discharge.pdf.pdf</div></a>", b.Html)
        Assert.Contains(">xray.png.png</div></a>", b.Html)
        Assert.Contains("<a href=http://127.0.0.1:8080/PatientFiles/PatientDocs/P100/CRMTickets/" & name & ">", b.Html)
        Assert.Contains("img/pdfs.png", b.Html)
        Assert.Contains("img/pngs.png", b.Html)
        Assert.Contains("data-slno=" & png & ">", b.Html)
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheFileAndItsRow()
        Dim b = Browser.SignedIn()
        Dim slno As String = b.Upload("old.pdf", "P100", "Anil Varma")
        Dim name As String = CStr(Store.Rows("SELECT cac_filename FROM crm_ticket_attachments WHERE ca_slno = @p0", CInt(slno)).Rows(0)(0))
        ' Here imageName and vpath both carry the stored name and attslno carries the serial. The
        ' mismatched-name case is in RuleTests.
        Dim json As String = "{""imageName"":""" & name & """,""ptno"":""P100"",""vpath"":""" & name & """,""attslno"":""" & slno & """}"
        ' A session-less call must return an empty "d" and must leave both the file and the row in
        ' place.
        Assert.Equal("{""d"":""""}", New Browser().CallMethod("DeleteImage", json))
        Assert.True(IO.File.Exists(Store.FtpFile("P100", name)))
        Assert.Equal(1, Store.Rows("SELECT 1 FROM crm_ticket_attachments WHERE ca_slno = @p0", CInt(slno)).Rows.Count)
        ' Only the signed-in call returns "Success" and removes both the file and the row.
        Assert.Equal("{""d"":""Success""}", b.CallMethod("DeleteImage", json))
        Assert.False(IO.File.Exists(Store.FtpFile("P100", name)))
        Assert.Equal(0, Store.Rows("SELECT 1 FROM crm_ticket_attachments WHERE ca_slno = @p0", CInt(slno)).Rows.Count)
    End Sub
End Class
