''' <summary>
''' One section as exported to and imported from XML.
''' </summary>
<Serializable>
Public Class EasySection
    Public Property ID As Guid
    Public Property Caption As String
    Public Property CaptionID As Integer
    Public Property Description As String
    Public Property PageID As Guid
    Public Property Script As String
    Public Property Enabled As Boolean
    Public Property RoleID As String
    Public Property Criteria As String
    Public Property CaptionXML As String
    ''' <summary>
    ''' "S" is a card section and "T" is a tab strip holding "S" children.
    ''' </summary>
    Public Property SectionType As String
    Public Property ParentSectionID As Guid
    ''' <summary>
    ''' Numbered from 1 within a tab page, or at root level among the sections of the same type.
    ''' </summary>
    Public Property DisplayOrder As Integer
End Class
