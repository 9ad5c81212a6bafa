Imports Cylaza.Sysatro.CAS.Core

Namespace Cylaza.Sysatro.CAS.Domain.ReportingBLL
    Public Class TheaterBLL
        ''' <summary>The patient's consultations in that hospital, newest first.</summary>
        Public Function GetConsultationData(ByVal ptNo As String, ByVal hoCode As String) As DataTable
            ' hoCode is passed as it comes, with no If(..., ""), so Nothing is sent as NULL and
            ' mh_code = NULL matches no row.
            Return DbHelper.GetTable("SELECT cn_slno ""CN_SLNO"", do_code ""DO_CODE"", cnd_date ""CND_DATE"" FROM consultations WHERE pt_no = @p0 AND mh_code = @p1 " &
                                     "ORDER BY cnd_date DESC", ptNo, hoCode)
        End Function
    End Class
End Namespace
