''' <summary>
''' The caption of a section in one language; a list of them is stored as XML in CaptionXML.
''' </summary>
<Serializable>
Public Class SectionCaption
    Public Property LanguageCode As String
    Public Property Description As String
End Class
