''' <summary>The rules that the page's jobs rest on, through the running host.</summary>
Public Class RuleTests
    <Fact>
    Public Sub PatientFieldsFollowTheUsersRight()
        ' U2 lacks the HIS right, so the patient and visit-date blocks are hidden and the flag
        ' renders as "False".
        Dim without = Browser.SignedIn("U2", "Ravi Kumar")
        Assert.Contains("display: none", without.Tag("divPatId"))
        Assert.Contains("display: none", without.Tag("divVisitDate"))
        Assert.Equal("False", without.Value("hdnHisEnabled"))
        ' The posted data does include a patient id and a doctor code. The saved row must still
        ' have pt_no, do_code and ctd_lastvisitdate all null.
        without.PostBack("btnSave", "ddlTitle", "1", "txtName", "Walk In", "txtMobile", "1", "txtSubject", "No HIS right",
                         "txtDescription", "x", "txtPatientId", "P100", "hdnDocCode", "D1")
        Dim row As DataRow = Store.Rows("SELECT pt_no, do_code, ctd_lastvisitdate FROM crm_tickets WHERE tsc_subject = 'No HIS right' ORDER BY ct_slno DESC").Rows(0)
        Assert.True(row.ItemArray.All(Function(v) IsDBNull(v)))

        Dim holder = Browser.SignedIn()
        holder.PostBack("btnPatSearch", "txtPatientId", "P100")
        ' btnLastVisits is posted with no fields. The patient id and doctor code from the search
        ' must survive this postback and the save, and the saved date is the newest visit.
        holder.PostBack("btnLastVisits")
        holder.PostBack("btnSave", "ddlTitle", "1", "txtSubject", "With HIS right", "txtDescription", "x")
        row = Store.Rows("SELECT pt_no, do_code, ctd_lastvisitdate FROM crm_tickets WHERE tsc_subject = 'With HIS right' ORDER BY ct_slno DESC").Rows(0)
        Assert.Equal({"P100", "D2"}, {row("pt_no"), row("do_code")})
        Assert.Equal(New Date(2026, 12, 1), row("ctd_lastvisitdate"))
    End Sub

    <Fact>
    Public Sub HospitalListFollowsTheCentralHospital()
        ' With H1 not central, U2 sees every hospital, but the list is disabled.
        Store.Rows("UPDATE hospitals SET mhc_central = false WHERE mh_code = 'H1'")
        Try
            Dim b = Browser.SignedIn("U2", "Ravi Kumar")
            Assert.Equal(New String() {"City Hospital", "Lakeside Clinic"}, b.Options("ddlHospital"))
            Assert.Contains("disabled=", b.Tag("ddlHospital"))
        Finally
            Store.Rows("UPDATE hospitals SET mhc_central = true WHERE mh_code = 'H1'")
        End Try
        ' With H1 central, U2 gets only that hospital in a disabled list, while the default user's
        ' list stays enabled.
        Dim central = Browser.SignedIn("U2", "Ravi Kumar")
        Assert.Equal(New String() {"City Hospital"}, central.Options("ddlHospital"))
        Assert.Contains("disabled=", central.Tag("ddlHospital"))
        Assert.DoesNotContain("disabled=", Browser.SignedIn().Tag("ddlHospital"))
    End Sub

    <Fact>
    Public Sub InactiveSubGroupIsNotOffered()
        ' The group list must hold exactly these three entries, in this order.
        Assert.Equal(New String() {"Appointments", "Billing Queries", "Cardiac Care"}, Browser.SignedIn().Options("ddlGroup"))
    End Sub

    <Fact>
    Public Sub AttachmentListSkipsEmptyItems()
        Dim b = Browser.SignedIn()
        Dim slno As String = b.Upload("note.docx", "P100", "Anil Varma")
        ' An empty serial list renders no attachment block.
        b.PostBack("btnUpload", "txtPatientId", "P100", "hdnslnos", "")
        Assert.DoesNotContain("id='divAttachmnt'", b.Html)
        ' Empty items in ",,n," are skipped, so the one real serial is still listed, and a docx
        ' gets the docs icon.
        b.PostBack("btnUpload", "txtPatientId", "P100", "hdnslnos", ",," & slno & ",")
        Assert.Contains(">note.docx.docx</div></a>", b.Html)
        Assert.Contains("img/docs.png", b.Html)
    End Sub

    <Fact>
    Public Sub DeleteLeavesARowWhoseFileNameDoesNotMatch()
        Dim b = Browser.SignedIn()
        Dim kept As String = b.Upload("keep.pdf", "P100", "Anil Varma")
        Dim other As String = b.Upload("other.pdf", "P100", "Anil Varma")
        Dim otherName As String = CStr(Store.Rows("SELECT cac_filename FROM crm_ticket_attachments WHERE ca_slno = @p0", CInt(other)).Rows(0)(0))
        ' attslno and imageName here point at different rows, and neither row is deleted. So the
        ' delete needs the serial and the stored name to match the same row.
        b.CallMethod("DeleteImage", "{""imageName"":""" & otherName & """,""ptno"":""P100"",""vpath"":"""",""attslno"":""" & kept & """}")
        Assert.Equal(1, Store.Rows("SELECT 1 FROM crm_ticket_attachments WHERE ca_slno = @p0", CInt(kept)).Rows.Count)
        Assert.Equal(1, Store.Rows("SELECT 1 FROM crm_ticket_attachments WHERE ca_slno = @p0", CInt(other)).Rows.Count)
    End Sub

    <Fact>
    Public Sub SavedMessageAndCloseReachThePartialPostback()
        Dim b = Browser.SignedIn()
        Dim saved As Object = Store.Rows("SELECT count(*) FROM crm_tickets").Rows(0)(0)
        ' This save goes through a partial postback, so the saved message and CloseTicket() must
        ' reach the client inside the returned delta.
        Dim delta As String = b.AsyncPostBack("btnSave", "ddlTitle", "3", "txtName", "Partial Post", "txtMobile", "5", "txtSubject", "Partial save", "txtDescription", "y")
        Dim message As Integer = delta.IndexOf("ShowError('Info','Data Saved Successfully')")
        Assert.True(message > 0, delta)
        ' CloseTicket() must come after the message in the delta.
        Assert.True(delta.IndexOf("CloseTicket();") > message)
        ' saved is an Object from count(*), so saved + 1 relies on late binding. Exactly one
        ' ticket row must be added.
        Assert.Equal(saved + 1, Store.Rows("SELECT count(*) FROM crm_tickets").Rows(0)(0))
    End Sub
End Class
