Imports Cylaza.Sysatro.CAS.Core

Namespace Cylaza.Sysatro.CAS.Domain
    Public Class PatientBLL
        ''' <summary>
        ''' The patient with that number, LastVisitedDoctor being the doctor of the latest visit.
        ''' A non-empty name, mobile, sex or hospital (of a visit) narrows the search.
        ''' </summary>
        Public Function GetPatientById(ByVal ptNo As String, ByVal name As String, ByVal mobile As String, ByVal sex As String, ByVal hoCode As String) As DataTable
            ' The subquery joins doctors before sorting, so a visit whose doctor is missing from
            ' doctors is skipped. A patient with no matching visit gets NULL. pt_no must match
            ' exactly. The name goes through ILIKE, so matching ignores case and % and _ act as
            ' wildcards: "asha%" finds "Asha Nair". The hospital filter needs any visit there, not
            ' only the latest.
            Return DbHelper.GetTable("SELECT p.pt_no ""PT_NO"", p.ptc_ptname ""PTC_PTNAME"", p.ptc_sex ""PTC_SEX"", p.ptn_yearage ""PTN_YEARAGE"", " &
                "p.ptn_monthage ""PTN_MONTHAGE"", p.ptn_dayage ""PTN_DAYAGE"", p.ptc_mobile ""PTC_MOBILE"", p.sa_code ""SalutationCode"", " &
                "(SELECT d.doc_name FROM visits v JOIN doctors d ON d.do_code = v.do_code WHERE v.pt_no = p.pt_no ORDER BY v.vsd_date DESC NULLS LAST LIMIT 1) ""LastVisitedDoctor"" " &
                "FROM patients p WHERE p.pt_no = @p0 AND (@p1 = '' OR p.ptc_ptname ILIKE @p1) AND (@p2 = '' OR p.ptc_mobile = @p2) " &
                "AND (@p3 = '' OR p.ptc_sex = @p3) AND (@p4 = '' OR EXISTS (SELECT 1 FROM visits v WHERE v.pt_no = p.pt_no AND v.mh_code = @p4))",
                ptNo, If(name, ""), If(mobile, ""), If(sex, ""), If(hoCode, ""))
        End Function

        ''' <summary>The number as the patients table holds it.</summary>
        Public Function PatientNumberConvert(ByVal ptNo As String) As String
            ' For example, " op123 " becomes "OP123". Invariant casing keeps the result the same
            ' under any server culture. Nothing throws.
            Return ptNo.Trim().ToUpperInvariant()
        End Function
    End Class

    Public Class InPatientBLL
        ''' <summary>The patient's open admission in that hospital, "N" without one.</summary>
        Public Function GetCurrentIpNumber(ByVal ptNo As String, ByVal hoCode As String) As String
            ' Only undischarged admissions count; with several, the one admitted most recently
            ' wins. No row makes ExecuteScalar give Nothing, and CStr(Nothing) falls through to
            ' "N".
            Return If(CStr(DbHelper.Scalar("SELECT ip_no FROM admissions WHERE pt_no = @p0 AND mh_code = @p1 AND ipd_discharged IS NULL ORDER BY ipd_admitted DESC LIMIT 1",
                                           ptNo, If(hoCode, ""))), "N")
        End Function

        Public Function GetPatientBedInfoById(ByVal ipNo As String, ByVal bed As String) As DataTable
            ' This is an inner join, so an admission whose doctor is missing from doctors gives no
            ' row. An empty bed narrows nothing.
            Return DbHelper.GetTable("SELECT a.ip_no ""IP_NO"", a.ipc_bed ""Bed"", d.doc_name ""Doctor_Name"", d.do_code ""Doctor_Code"" FROM admissions a " &
                                     "JOIN doctors d ON d.do_code = a.do_code WHERE a.ip_no = @p0 AND (@p1 = '' OR a.ipc_bed = @p1)", ipNo, If(bed, ""))
        End Function
    End Class

    Public Class DoctorBLL
        ''' <summary>The doctors; each non-empty argument narrows them.</summary>
        Public Function GetDatatable(ByVal doCode As String, ByVal docName As String, ByVal dept As String, ByVal hoCode As String) As DataTable
            ' Matches are exact, with no wildcard or case folding, unlike GetPatientById's name
            ' search.
            Return DbHelper.GetTable("SELECT do_code ""DoCode"", doc_name ""DocName"", doc_dept ""Department"" FROM doctors WHERE (@p0 = '' OR do_code = @p0) " &
                                     "AND (@p1 = '' OR doc_name = @p1) AND (@p2 = '' OR doc_dept = @p2) AND (@p3 = '' OR mh_code = @p3) ORDER BY do_code",
                                     If(doCode, ""), If(docName, ""), If(dept, ""), If(hoCode, ""))
        End Function
    End Class
End Namespace
