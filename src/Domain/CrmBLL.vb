Imports Cylaza.Sysatro.CAS.Core
Imports Npgsql

Namespace Cylaza.Sysatro.CAS.Domain
    ''' <summary>The CRM's masters, tickets and ticket attachments.</summary>
    Public Class CrmBLL
        Public Function GetSubGroups() As DataTable
            ' The aliases are quoted so PostgreSQL keeps them upper-case; unquoted, they would be
            ' folded to lower case and callers reading "SG_CODE" would not find the column.
            Return DbHelper.GetTable("SELECT sg_code ""SG_CODE"", sgc_desc ""SGC_DESC"", sgc_status ""SGC_STATUS"", gr_code ""GR_CODE"" FROM crm_subgroups ORDER BY sg_code")
        End Function

        Public Function GetGroupDetails(ByVal subGroupCode As Integer) As DataTable
            Return DbHelper.GetTable("SELECT sg_code ""SG_CODE"", sgc_desc ""SGC_DESC"", gr_code ""GR_CODE"" FROM crm_subgroups WHERE sg_code = @p0", subGroupCode)
        End Function

        Public Function GetGroups() As DataTable
            Return DbHelper.GetTable("SELECT gr_code ""GR_CODE"", grc_desc ""GRC_DESC"" FROM crm_groups ORDER BY gr_code")
        End Function

        Public Function GetCrmNatureOfIssueByGroupCode(ByVal subGroupCode As Integer) As DataTable
            ' Filters on sg_code, which is the sub-group code passed in; an unknown code gives an
            ' empty table.
            Return DbHelper.GetTable("SELECT pfop_slno ""PFOP_SLNO"", pfc_option ""PFC_OPTION"" FROM crm_nature_of_issue WHERE sg_code = @p0 ORDER BY pfop_slno", subGroupCode)
        End Function

        ''' <summary>The agents of a sub-group; 0 gives every agent.</summary>
        Public Function GetCrmAgents(ByVal subGroupCode As Integer) As DataTable
            ' When @p0 is 0 the OR passes every agent row. DISTINCT lists once an agent who is in
            ' several sub-groups, and ORDER BY 2 sorts by name. For example, an agent in
            ' sub-groups 3 and 5 appears once for 0, once for 3, and not for 4.
            Return DbHelper.GetTable("SELECT DISTINCT u.us_code ""US_CODE"", u.usc_name ""USC_NAME"" FROM crm_agents a JOIN users u ON u.us_code = a.us_code " &
                                     "WHERE @p0 = 0 OR a.sg_code = @p0 ORDER BY 2", subGroupCode)
        End Function

        Public Function GetRequestTypes() As DataTable
            Return DbHelper.GetTable("SELECT cr_code ""CR_CODE"", crc_desc ""CRC_DESC"" FROM crm_request_types ORDER BY cr_code")
        End Function

        Public Function GetSourceOfInfo() As DataTable
            Return DbHelper.GetTable("SELECT is_code ""IS_CODE"", is_desc ""IS_DESC"" FROM crm_source_of_info ORDER BY is_code")
        End Function

        Public Function GetPriority() As DataTable
            Return DbHelper.GetTable("SELECT cp_code ""CP_CODE"", cpc_priority ""CPC_PRIORITY"" FROM crm_priority ORDER BY cp_code")
        End Function

        Public Function GetCrmStatus() As DataTable
            Return DbHelper.GetTable("SELECT tsc_id ""TSC_ID"", tsc_status ""TSC_STATUS"" FROM crm_status ORDER BY tsc_id")
        End Function

        Public Function GetLastVisitByPtID(ByVal ptNo As String) As DataTable
            ' Latest visit first. NULLS LAST is needed because PostgreSQL puts NULLs first under
            ' DESC, so an undated visit would otherwise head the list.
            Return DbHelper.GetTable("SELECT vs_slno ""VS_SLNO"", vsd_date ""VSD_DATE"", do_code ""DO_CODE"" FROM visits WHERE pt_no = @p0 ORDER BY vsd_date DESC NULLS LAST", ptNo)
        End Function

        ''' <summary>
        ''' Stores a new ticket (CT_SLNO "" takes the next number) and links to it the attachments
        ''' whose CA_SLNO are in the comma-separated slnos, in one transaction. False when it fails.
        ''' </summary>
        Public Function SaveTickets(ByVal ticket As CrmTickets, ByVal slnos As String) As Boolean
            Try
                ' If anything throws before Commit, the transaction is disposed uncommitted and
                ' rolls back, so neither the ticket nor the attachment links are stored.
                Using conn As NpgsqlConnection = DbHelper.Open(), tx As NpgsqlTransaction = conn.BeginTransaction()
                    ' The lock is held until commit, so two saves cannot read the same MAX and
                    ' insert the same number. EXCLUSIVE mode blocks other writers but still lets
                    ' plain SELECTs run.
                    DbHelper.Command(conn, "LOCK TABLE crm_tickets IN EXCLUSIVE MODE").ExecuteNonQuery()
                    ' An empty or Nothing CT_SLNO (VB treats Nothing = "" as True) takes MAX + 1,
                    ' or 1 on an empty table. For example, if the highest number is 41 the ticket
                    ' gets 42. Any other value must be integer text, or CInt throws and the method
                    ' returns False.
                    Dim slno As Integer = If(ticket.CT_SLNO = "", CInt(DbHelper.Command(conn, "SELECT COALESCE(MAX(ct_slno), 0) + 1 FROM crm_tickets").ExecuteScalar()), CInt(ticket.CT_SLNO))
                    ' NULLIF turns "" into NULL before the int cast, so a list with nothing chosen
                    ' stores NULL instead of failing the cast. Date.MinValue stands for no last
                    ' visit and is stored as NULL.
                    DbHelper.Command(conn, "INSERT INTO crm_tickets (ct_slno, mh_code, cp_code, cr_code, ctc_gender, ctc_mobile, ctc_name, gr_code, is_code, " &
                        "pfop_slno, sa_code, sg_code, tsc_cancel, tsc_detail, tsc_id, tsc_subject, us_code, agent_us_code, ctn_dayage, ctn_monthage, " &
                        "ctn_yearage, do_code, pt_no, ctd_lastvisitdate) VALUES (@p0, @p1, CAST(NULLIF(@p2, '') AS int), CAST(NULLIF(@p3, '') AS int), @p4, @p5, @p6, " &
                        "CAST(NULLIF(@p7, '') AS int), CAST(NULLIF(@p8, '') AS int), CAST(NULLIF(@p9, '') AS int), CAST(NULLIF(@p10, '') AS int), " &
                        "CAST(NULLIF(@p11, '') AS int), @p12, @p13, CAST(NULLIF(@p14, '') AS int), @p15, @p16, NULLIF(@p17, ''), @p18, @p19, @p20, " &
                        "NULLIF(@p21, ''), NULLIF(@p22, ''), @p23)",
                        slno, ticket.MH_CODE, ticket.CP_CODE, ticket.CR_CODE, ticket.CTC_GENDER, ticket.CTC_MOBILE, ticket.CTC_NAME, ticket.GR_CODE,
                        ticket.IS_CODE, ticket.PFOP_SLNO, ticket.SA_CODE, ticket.SG_CODE, ticket.TSC_CANCEL, ticket.TSC_DETAIL, ticket.TSC_ID,
                        ticket.TSC_SUBJECT, ticket.US_CODE, ticket.AgentUserCode, ticket.DayAge, ticket.MonthAge, ticket.YearAge, ticket.DO_CODE,
                        ticket.PT_NO, If(ticket.CTD_LASTVISITDATE = Date.MinValue, CObj(DBNull.Value), ticket.CTD_LASTVISITDATE)).ExecuteNonQuery()
                    ' An empty slnos gives an empty array, and ANY of it matches no row, so no
                    ' attachment is linked. Numbers that match no attachment are passed over
                    ' without error.
                    DbHelper.Command(conn, "UPDATE crm_ticket_attachments SET ct_slno = @p0 WHERE ca_slno = ANY(@p1)", slno, SlnoList(slnos)).ExecuteNonQuery()
                    tx.Commit()
                End Using
                ' Reached only after Commit has succeeded.
                Return True
            Catch ex As Exception
                Dim genFun As New GenFunction()
                genFun.AddToLogFile("Method : SaveTickets , Exception: " & ex.Message, ex, "", "")
                ' The caller sees only False; the message and stack trace go to the log file.
                Return False
            End Try
        End Function

        ''' <summary>Stores an attachment with its entry time; returns its new CA_SLNO.</summary>
        Public Function InsertAttachment(ByVal attachment As crmTicketAttachments) As String
            ' RETURNING hands back the generated number from the same statement. ct_slno is not
            ' set here; SaveTickets fills it in later.
            Return CStr(DbHelper.Scalar("INSERT INTO crm_ticket_attachments (cac_filename, cac_filetype, cad_eddate) VALUES (@p0, @p1, now()) RETURNING ca_slno",
                                        attachment.CAC_FILENAME, attachment.CAC_FILETYPE))
        End Function

        Public Function GetUploadedData(ByVal slnos As String) As DataTable
            ' A non-numeric item makes CInt in SlnoList throw, and this method does not catch it.
            Return DbHelper.GetTable("SELECT ca_slno ""CA_SLNO"", cac_filename ""CAC_FILENAME"", cac_filetype ""CAC_FILETYPE"", cad_eddate ""CAD_EDDATE"" " &
                                     "FROM crm_ticket_attachments WHERE ca_slno = ANY(@p0) ORDER BY ca_slno", SlnoList(slnos))
        End Function

        ''' <summary>Deletes the attachment's row when both its number and its file name match.</summary>
        Public Function DeleteImage(ByVal slno As String, ByVal fileName As String) As Integer
            Using conn As NpgsqlConnection = DbHelper.Open()
                ' Returns the number of rows deleted, which is 0 unless both the number and the
                ' file name match. A non-numeric slno makes CInt throw. Only the row is removed;
                ' no file is touched here.
                Return DbHelper.Command(conn, "DELETE FROM crm_ticket_attachments WHERE ca_slno = @p0 AND cac_filename = @p1", CInt(slno), fileName).ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>The numbers in a comma-separated list; empty items are skipped.</summary>
        Private Shared Function SlnoList(ByVal slnos As String) As Integer()
            ' Items are trimmed and blanks dropped, so "12, ,7," gives {12, 7}. slnos must not be
            ' Nothing, since Split is called on it.
            Return (From item In slnos.Split(","c) Where item.Trim() <> "" Select CInt(item.Trim())).ToArray()
        End Function
    End Class
End Namespace
