''' <summary>
''' The contents of a licence key: whom it is for and when it is valid.
''' </summary>
Public Class LicenseFile

    Public Enum LicenseStatus
        elsValid
        ''' <summary>Valid, but the end date is near.</summary>
        elsBeforeExpire
        elsExpired
        elsNotValidYet
    End Enum

    Public Property ExactLicenseCode As String
    Public Property ExactLicenseName As String
    Public Property StartDate As Date
    Public Property EndDate As Date
    Public Property Status As LicenseStatus

End Class
