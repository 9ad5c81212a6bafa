Namespace Cylaza.Sysatro.CAS.Domain
    ''' <summary>A CRM ticket as the New Ticket page fills it. Codes hold the lists' selected values.</summary>
    Public Class CrmTickets
        ''' <summary>
        ''' Empty or Nothing lets SaveTickets pick the next number; any other value must be integer
        ''' text.
        ''' </summary>
        Public Property CT_SLNO As String
        Public Property MH_CODE As String
        ''' <summary>
        ''' This and the other codes SaveTickets casts to int (CR, GR, IS, PFOP_SLNO, SA, SG,
        ''' TSC_ID) may be "", which is stored as NULL; anything else must be an integer.
        ''' </summary>
        Public Property CP_CODE As String
        Public Property CR_CODE As String
        Public Property CTC_GENDER As String
        Public Property CTC_MOBILE As String
        Public Property CTC_NAME As String
        Public Property GR_CODE As String
        Public Property IS_CODE As String
        Public Property PFOP_SLNO As String
        Public Property SA_CODE As String
        Public Property SG_CODE As String
        Public Property TSC_CANCEL As String
        Public Property TSC_DETAIL As String
        Public Property TSC_ID As String
        Public Property TSC_SUBJECT As String
        Public Property US_CODE As String
        Public Property AgentUserCode As String
        Public Property DayAge As Integer
        Public Property MonthAge As Integer
        Public Property YearAge As Integer
        ''' <summary>
        ''' SaveTickets does not write this; the attachment numbers reach it through its slnos
        ''' argument.
        ''' </summary>
        Public Property CA_SLNO As String
        Public Property DO_CODE As String
        Public Property PT_NO As String
        ''' <summary>
        ''' Date.MinValue, the value when unset, is stored as NULL.
        ''' </summary>
        Public Property CTD_LASTVISITDATE As Date
    End Class

    ''' <summary>
    ''' The database supplies the attachment's number and entry time on insert.
    ''' </summary>
    Public Class crmTicketAttachments
        Public Property CAC_FILENAME As String
        Public Property CAC_FILETYPE As String
    End Class
End Namespace
