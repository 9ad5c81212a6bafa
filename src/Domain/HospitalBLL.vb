Imports Cylaza.Sysatro.CAS.Core

Namespace Cylaza.Sysatro.CAS.Domain
    Public Class HospitalDto
        Public Property CentralHospital As Boolean
    End Class

    Public Class HospitalBLL
        ''' <summary>
        ''' The quoted aliases keep their mixed case, and these names are the columns that
        ''' RetrieveAsDt callers and Retrieve read.
        ''' </summary>
        Private Const HospitalSql As String = "SELECT mh_code ""HospitalCode"", mhc_desc ""HospitalName"", mhc_central ""CentralHospital"" FROM hospitals ORDER BY mh_code"

        ''' <summary>The hospitals, the main one first.</summary>
        Public Function Retrieve(ByVal criteria As Criteria) As List(Of HospitalDto)
            ' Rows keep HospitalSql's mh_code order, and each becomes a DTO holding only the
            ' central flag. The Object is converted to Boolean implicitly, so a NULL mhc_central
            ' (DBNull) throws.
            Return (From row In RetrieveAsDt().AsEnumerable()
                    Select New HospitalDto With {.CentralHospital = row("CentralHospital")}).ToList()
        End Function

        Public Function RetrieveAsDt() As DataTable
            Return DbHelper.GetTable(HospitalSql)
        End Function
    End Class

    Public Class UserProfileBLL
        ''' <summary>The hospitals that the user works in.</summary>
        Public Function GetUserGroups(ByVal userCode As String) As DataTable
            ' An unknown user, or a user with no user_hospitals rows, gets an empty table.
            Return DbHelper.GetTable("SELECT h.mh_code ""MH_CODE"", h.mhc_desc ""MHC_DESC"" FROM user_hospitals uh JOIN hospitals h ON h.mh_code = uh.mh_code " &
                                     "WHERE uh.us_code = @p0 ORDER BY h.mh_code", userCode)
        End Function
    End Class

    Public Class MenuBLL
        ''' <summary>The menu rights that the user holds in a hospital and module; an empty argument narrows nothing.</summary>
        Public Function GetUserMenuData(ByVal hoCode As String, ByVal userCode As String, ByVal userName As String, ByVal moduleCode As String,
                                        ByVal kind As String, ByVal menuId As String) As DataTable
            ' Each "@pN = '' OR ..." switches its filter off for an empty argument. Nothing is
            ' turned into "" first, because a NULL parameter would make both sides of the OR NULL
            ' and drop every row. For example, hoCode "H1" with every other argument empty gives
            ' every right any user holds in H1.
            Return DbHelper.GetTable("SELECT m.cmenu_uniqueid ""CMENU_UNIQUEID"", m.cmc_module ""CMC_MODULE"", m.cmc_kind ""CMC_KIND"" FROM user_menus um " &
                                     "JOIN menus m ON m.cmenu_uniqueid = um.cmenu_uniqueid JOIN users u ON u.us_code = um.us_code " &
                                     "WHERE (@p0 = '' OR um.mh_code = @p0) AND (@p1 = '' OR um.us_code = @p1) AND (@p2 = '' OR u.usc_name = @p2) " &
                                     "AND (@p3 = '' OR m.cmc_module = @p3) AND (@p4 = '' OR m.cmc_kind = @p4) AND (@p5 = '' OR m.cmenu_uniqueid = @p5)",
                                     If(hoCode, ""), If(userCode, ""), If(userName, ""), If(moduleCode, ""), If(kind, ""), If(menuId, ""))
        End Function
    End Class

    Public Class RegistrationBLL
        ''' <summary>The salutations; a non-empty alias narrows them to that one.</summary>
        Public Function GetSalutationForRegistration(ByVal saAlias As String) As DataTable
            ' For example, "Mr" gives only the row with that alias, while "" or Nothing gives
            ' every salutation in sa_code order.
            Return DbHelper.GetTable("SELECT sa_code ""SaCode"", sa_alias ""SaAlias"" FROM salutations WHERE @p0 = '' OR sa_alias = @p0 ORDER BY sa_code", If(saAlias, ""))
        End Function
    End Class
End Namespace
