' Serializable pair holding a language's text and its language code.
Imports Exact.Web.UI
Imports Exact.Common

<Serializable> _
Public Class LanguageData

    Public Property txtLanguage As String
    Public Property txtLanguageCode As String

End Class
