Namespace Cylaza.Sysatro.CAS.Core
    ''' <summary>Search criteria for a Retrieve call; none set means every row.</summary>
    Public Class Criteria
    End Class
End Namespace
