Imports System.Globalization
Imports System.Security.Cryptography
Imports System.Text
Imports Exact.Core
Imports Exact.Data

''' <summary>
''' The licence check. A key is the Base64 of its text (ExactLicenseCode|ExactLicenseName|StartDate|EndDate, dates as
''' yyyy-MM-dd), a dot, and the Base64 of the text's RSA SHA-256 signature, which the public key below verifies.
''' </summary>
Public Class License

    Private Const PublicKey As String = "<RSAKeyValue><Modulus>4kbaqkn6q5jEIPWWGk0PkHT3/f1/pXWpH8E2mANEnCkGnowRMvWiQGhqfvT5L0aJbOCqBuY42rUMdUw0EwJulY0vooIPNEpQKYttNsOxrj+vTyXuipqmQk0otWt9rR19bhiE75iPxT60+n7MVOyiZeMKeLHnxQSOT+M2T1eZ060i8Urbr1kojCvUe+SAnQQHalFQ+oib0bv3uo7huQzbnz98+s0sztXPpNLCFWtE2uMUalEN+wFKSzB8hOOSBHc6+vAr77xtH0dzFAqwuS/VD06nmSgqDYCKdBiSAylh7EKPf7eLPk8urEy9komJgyKfhQZRD0CuHX4WupJlXMufkQ==</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>"

    ''' <summary>
    ''' Days before the end date in which a licence is valid with the expire-soon status.
    ''' </summary>
    Private Const ExpireWarningDays As Integer = 30

    ''' <summary>
    ''' True when the key (the one given, else the one stored in device setting BribeNolic) is signed, is for the
    ''' customer in ExactLicense and is valid today. licFile gets the key's contents, or Nothing for a key that is
    ''' missing, unsigned or for another customer.
    ''' </summary>
    Public Function HasValidLicense(ByVal env As Environment, ByVal conn As Connection, ByRef licFile As LicenseFile, Optional ByVal key As String = Nothing) As Boolean
        licFile = Nothing
        If String.IsNullOrWhiteSpace(key) Then key = CStr(env.Setting(SettingType.Device, "BribeNolic", Nothing))
        If String.IsNullOrWhiteSpace(key) Then Return False

        Dim readFile As LicenseFile = ReadKey(key.Trim())
        If readFile Is Nothing Then Return False

        Dim qb As New QueryBuilder(conn)
        qb.Select = "CustomerID"
        qb.From = "ExactLicense"
        Dim customerID As Object = conn.Query(qb, Nothing, EDLQueryOptions.ExecuteScalar)
        If customerID Is Nothing OrElse CStr(customerID) <> readFile.ExactLicenseCode Then Return False

        licFile = readFile
        Return licFile.Status = LicenseFile.LicenseStatus.elsValid OrElse licFile.Status = LicenseFile.LicenseStatus.elsBeforeExpire
    End Function

    Private Function ReadKey(ByVal key As String) As LicenseFile
        Dim parts() As String = key.Split("."c)
        If parts.Length <> 2 Then Return Nothing

        Dim text() As Byte
        Dim signature() As Byte
        Try
            text = Convert.FromBase64String(parts(0))
            signature = Convert.FromBase64String(parts(1))
        Catch ex As FormatException
            Return Nothing
        End Try

        Using rsa As New RSACryptoServiceProvider()
            rsa.FromXmlString(PublicKey)
            If Not rsa.VerifyData(text, CryptoConfig.MapNameToOID("SHA256"), signature) Then Return Nothing
        End Using

        Dim fields() As String = Encoding.UTF8.GetString(text).Split("|"c)
        If fields.Length <> 4 Then Return Nothing

        Dim result As New LicenseFile With {
            .ExactLicenseCode = fields(0),
            .ExactLicenseName = fields(1),
            .StartDate = Date.ParseExact(fields(2), "yyyy-MM-dd", CultureInfo.InvariantCulture),
            .EndDate = Date.ParseExact(fields(3), "yyyy-MM-dd", CultureInfo.InvariantCulture)
        }

        If Date.Today < result.StartDate Then
            result.Status = LicenseFile.LicenseStatus.elsNotValidYet
        ElseIf Date.Today > result.EndDate Then
            result.Status = LicenseFile.LicenseStatus.elsExpired
        ElseIf Date.Today.AddDays(ExpireWarningDays) >= result.EndDate Then
            result.Status = LicenseFile.LicenseStatus.elsBeforeExpire
        Else
            result.Status = LicenseFile.LicenseStatus.elsValid
        End If
        Return result
    End Function

End Class
