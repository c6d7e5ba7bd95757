' Admin-only page for entering a device-level licence and showing the licence currently in effect.
' Each load checks admin rights, writes the version header, then runs UpdateLicense before
' ShowCurrent. Because of that order, a licence saved during a postback is already the one
' ShowCurrent checks and shows. Both steps call License.HasValidLicense, which fills the
' LicenseFile variable it is given, and all user messages go to the errLicense control.
Imports BribeNo.General

Partial Class BribeNoLicense
    Inherits Exact.Web.UI.Page.Base

    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
		Me.MultiBrowserSupport = True
        Me.AppSecurityLevel = 10
        Me.AppUserLicenseType = Exact.Common.UserLicenseType.Light
        Me.IgnoreCallStack = True
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Only admins may view or change the licence; everyone else is passed to AccessDenied.
        If Not Me.env.IsAdmin Then
            Me.AccessDenied()
        End If

        Me.hdrProps.InnerHTML = String.Format("<b>{0}:</b> {1}", Me.term.String(3823, "Version"), BribeNo.General.Settings.GetVersion)
        Me.UpdateLicense()
        Me.ShowCurrent()
    End Sub

    Private Sub UpdateLicense()
        ' Runs only on a postback with a NewLicense value, and an empty string still passes this
        ' check and reaches the validator.
        If Me.IsPostBack AndAlso Me.NewLicense.Value IsNot Nothing Then
            Dim licFile As LicenseFile = Nothing
            Dim oLic As New License
            Dim licenseReadable As String = ""
            ' The submitted text is validated before it is stored, so an invalid entry never
            ' replaces the device setting already saved.
            If oLic.HasValidLicense(Me.env, Me.conn, licFile, CStr(Me.NewLicense.Value)) Then
                Me.env.Setting(Exact.Core.SettingType.Device, "BribeNolic", Nothing) = Me.NewLicense.Value
                Me.errLicense.Mode = Exact.Web.UI.Controls.BCErrorMessages.BCErrorMessagesMode.Message
                Me.errLicense.Errors.Add(Me.term.String(39210, "Your licence has been updated successfully."))

                ' A valid licence in its before-expire status still gets a warning that includes
                ' the formatted end date.
                If licFile.Status = LicenseFile.LicenseStatus.elsBeforeExpire Then
                    'license not yet expired. Use term "Your license will expire at date DD/MM/YYYY."
                    Dim sLanguageVariable = Me.term.ConstructTerm(553, "Your licence will expire soon.", 0, Me.env.FormatDateTime(licFile.EndDate, Exact.Common.DateTimeFormat.Date))
                    'Comment, do not add Terms.
                    Me.errLicense.Errors.Add(sLanguageVariable & " Please contact your Exact reseller or ObbeRen BV if you'd like to use this tool.")
                End If
            Else
                ' licFile is checked for Nothing before its dates are read, and the dates are
                ' shown only for the expired or not-yet-valid statuses.
                If licFile IsNot Nothing Then
                    If licFile.Status = LicenseFile.LicenseStatus.elsExpired OrElse licFile.Status = LicenseFile.LicenseStatus.elsNotValidYet Then
                        licenseReadable = String.Format(Me.term.String(34381, "The licence was valid from {0} until {1}."), Me.env.FormatDateTime(licFile.StartDate, Exact.Common.DateTimeFormat.Date), Me.env.FormatDateTime(licFile.EndDate, Exact.Common.DateTimeFormat.Date))
                        Me.errLicense.Errors.Add(licenseReadable)
                    End If
                End If
                Me.errLicense.Errors.Add("Please contact your Exact reseller or ObbeRen BV if you'd like to use this tool.")
            End If
        End If
    End Sub

    Private Sub ShowCurrent()
        Dim licFile As LicenseFile = Nothing
        Dim oLic As New License
        If oLic.HasValidLicense(Me.env, Me.conn, licFile, Nothing) Then
            'Show details of licFile because it's valid.
            Me.AccountCode.Value = licFile.ExactLicenseCode
            Me.LicenseName.Value = licFile.ExactLicenseName
            Me.StartDate.Value = licFile.StartDate
            Me.EndDate.Value = licFile.EndDate
        Else
            'Get details from ExactLicense table because no valid licFile is available.
            Dim query As New Exact.Data.QueryBuilder(Me.conn)
            ' Fallback reads one ExactLicense record by position: index 0 is CustomerID and index
            ' 1 is Name, while the start and end dates stay unset.
            query.Select = "CustomerID, Name"
            query.From = "ExactLicense"
            Dim data = Me.conn.Query(query, Nothing, Exact.Data.EDLQueryOptions.SingleRecord)
            ' If no record comes back, all four fields keep their existing values.
            If data IsNot Nothing Then
                Me.AccountCode.Value = data(0)
                Me.LicenseName.Value = data(1)
                'Start and EndDate not available because no valid licFile is available.
            End If
        End If
    End Sub

End Class
