''' <summary>
''' Names the XML database tables and each table's columns. Values run from zero in declaration
''' order, so Links and Search have the same column layout.
''' </summary>
Public Enum XmlDatabaseTables
    Sites
    Links
    Errors
    Search
End Enum

Public Enum XmlDatabaseTableSitesColumns
    SiteID
    Address
    LinkPatternToFollow
    LinkPatternToFind
    LevelsToSeek
End Enum

Public Enum XmlDatabaseTableLinksColumns
    SiteID
    LinkID
    Link
    DateTime
    Status
End Enum

Public Enum XmlDatabaseTableSearchColumns
    SiteID
    LinkID
    Link
    DateTime
    Status
End Enum

Public Enum XmlDatabaseTableErrorsColumns
    SiteID
    LinkID
    Page
    Link
    ErrorMessage
    DateTime
    LinkPatternToFollow
    LinkPatternToFind
    ErrorLevel
End Enum
