Option Explicit On
Option Strict On

Imports System.IO

Public Class ProgramSettings
    ''' <summary>
    ''' Path of the XML data file; _XmlSchemaFile is the schema file written and read beside it.
    ''' </summary>
    Private _XmlFile As String
    ''' <summary>
    ''' One DataSet for the object's life: it gets its settings table from CreateSettingsFiles or
    ''' from Load, and Save reuses that table.
    ''' </summary>
    Private _Dataset As New System.Data.DataSet
        
    ''' <summary>
    ''' These bounds are applied only in Load; the property setters store any value unchanged.
    ''' </summary>
    Private Const MAX_THREADS As Integer = 20
    Private Const MAX_RETRIES As Integer = 100
    Private Const MIN_FILE_SIZE As Integer = 0
    Private Const MAX_FILE_SIZE As Integer = 100
    Private Const MAX_TIMEOUT As Integer = 600
    Private Const MIN_TIMEOUT As Integer = 1
    Private Const ABS_MAX_FILE_SIZE As Integer = (1024 * 100)

    ''' <summary>
    ''' Kept until Load replaces it with the stored user agent.
    ''' </summary>
    Private Const DEFAULT_USER_AGENT As String = "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1)"
    Private _XmlSchemaFile As String

    ''' <summary>
    ''' Defaults that Save writes when nothing was loaded or set: 10 threads, 10 retries, a timeout
    ''' of 180, pattern on.
    ''' </summary>
    Private _NumberOfThreads As Integer = 10
    Private Retries As Integer = 10
    Private _Timeout As Integer = 180
    Private _UserAgent As String = DEFAULT_USER_AGENT
    Private _MinimumFileSize As Integer = 0
    Private _MaximumFileSize As Integer = 100
    Private _Pattern As Boolean = True
    Private _Username As String
    Private _Proxy As String
    Private _Password As String
    Private _Domain As String

    ''' <summary>
    ''' Table and column names; the same strings build, write and read the settings, so renaming one
    ''' stops older files from loading.
    ''' </summary>
    Private Const SETTINGS As String = "settings"
    Private Const SETTINGS_NUMBER_OF_THREADS As String = "numberofthreads"
    Private Const SETTINGS_RETRIES As String = "retries"
    Private Const SETTINGS_MIN_FILE_SIZE As String = "minimumfilesize"
    Private Const SETTINGS_MAX_FILE_SIZE As String = "maximumfilesize"
    Private Const SETTINGS_TIMEOUT As String = "timeout"
    Private Const SETTINGS_USER_AGENT As String = "useragent"
    Private Const SETTINGS_PATTERN As String = "pattern"
    Private Const SETTINGS_PROXY As String = "proxy"
    Private Const SETTINGS_USERNAME As String = "username"
    Private Const SETTINGS_PASSWORD As String = "password"
    Private Const SETTINGS_DOMAIN As String = "domain"

    ''' <summary>
    ''' Only stores the two paths; nothing is read until Load and nothing is written until Save.
    ''' </summary>
    Public Sub New(ByVal XmlFile As String, _
        ByVal XmlSchemaFile As String)

        _XmlFile = XmlFile
        _XmlSchemaFile = XmlSchemaFile
    End Sub

    ' Constant Properties of settings object

    ''' <summary>
    ''' The number of threads used to download the data at
    ''' each step.  
    ''' </summary>
    Public Property NumberOfThreads() As Integer
        Get
            Return _NumberOfThreads
        End Get
        Set(ByVal Value As Integer)
            _NumberOfThreads = Value
        End Set
    End Property

    ''' <summary>
    ''' The number of times to request a url before failure.
    ''' </summary>
    Public Property RetryCount() As Integer
        Get
            Return Retries
        End Get
        Set(ByVal Value As Integer)
            Retries = Value
        End Set
    End Property

    ''' <summary>
    ''' Minimum file size to impose on a request to filter out traffic
    ''' </summary>
    Public Property MinimumFileSize() As Integer
        Get
            Return _MinimumFileSize
        End Get
        Set(ByVal Value As Integer)
            _MinimumFileSize = Value
        End Set
    End Property

    ''' <summary>
    ''' Maximum file size to impose on request as to filter out traffic
    ''' </summary>
    Public Property MaximumFileSize() As Integer
        Get
            Return _MaximumFileSize
        End Get
        Set(ByVal Value As Integer)
            _MaximumFileSize = Value
        End Set
    End Property

    ''' <summary>
    ''' Imposes a timeout on the request webobjects when retrieving data.
    ''' Note: For big files, you will want to set this to a larger value. 
    ''' </summary>
    Public Property Timeout() As Integer
        Get
            Return _Timeout
        End Get
        Set(ByVal Value As Integer)
            _Timeout = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets the user agent identifier.  Some sites may require a certain user agent
    ''' string to be set to appear a certain browser type, bot type, etc.    
    ''' </summary>
    Public Property UserAgent() As String
        Get
            Return _UserAgent
        End Get
        Set(ByVal Value As String)
            _UserAgent = Value
        End Set
    End Property

    Public Property Pattern() As Boolean
        Get
            Return _Pattern
        End Get
        Set(ByVal Value As Boolean)
            _Pattern = Value
        End Set
    End Property

    Public Property Proxy() As String
        Get
            Return _Proxy
        End Get
        Set(ByVal Value As String)
            _Proxy = Value
        End Set
    End Property

    Public Property Username() As String
        Get
            Return _Username
        End Get
        Set(ByVal Value As String)
            _Username = Value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return _Password
        End Get
        Set(ByVal Value As String)
            _Password = Value
        End Set
    End Property

    Public Property Domain() As String
        Get
            Return _Domain
        End Get
        Set(ByVal Value As String)
            _Domain = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads the settings file
    ''' </summary>
    Public Sub Load()
        Dim BaseRow As System.Data.DataRow

        ' read the schema
        _Dataset.ReadXmlSchema(_XmlSchemaFile)
        ' With the schema read first, the table has its column types, so the XML values arrive
        ' typed instead of as strings.
        _Dataset.ReadXml(_XmlFile)

        ' Only the first row is used; a file without a settings row fails here.
        BaseRow = _Dataset.Tables(SETTINGS).Rows(0)

        With BaseRow
            ' Convert.ToInt32 throws on an empty numeric field (DBNull), while Convert.ToString
            ' turns an empty text field into an empty string.
            _NumberOfThreads = Convert.ToInt32(.Item(SETTINGS_NUMBER_OF_THREADS))
            Retries = Convert.ToInt32(.Item(SETTINGS_RETRIES))

            _MinimumFileSize = Convert.ToInt32(.Item(SETTINGS_MIN_FILE_SIZE))
            _MaximumFileSize = Convert.ToInt32(.Item(SETTINGS_MAX_FILE_SIZE))
            _Timeout = Convert.ToInt32(.Item(SETTINGS_TIMEOUT))
            _UserAgent = Convert.ToString(.Item(SETTINGS_USER_AGENT))
            _Pattern = Convert.ToBoolean(.Item(SETTINGS_PATTERN))

            _Proxy = Convert.ToString(.Item(SETTINGS_PROXY))
            _Username = Convert.ToString(.Item(SETTINGS_USERNAME))
            _Password = Convert.ToString(.Item(SETTINGS_PASSWORD))
            _Domain = Convert.ToString(.Item(SETTINGS_DOMAIN))
        End With

        ' range check required
        If _NumberOfThreads > MAX_THREADS Then _NumberOfThreads = MAX_THREADS
        ' Threads end up within 1 to 20: 25 becomes 20, and 0 or less becomes 1.
        If _NumberOfThreads < 1 Then _NumberOfThreads = 1

        ' Retries above 100 become 100; no lower bound is applied.
        If Retries > MAX_RETRIES Then Retries = MAX_RETRIES

        If (_MinimumFileSize < MIN_FILE_SIZE) AndAlso _
            _MinimumFileSize >= ABS_MAX_FILE_SIZE Then
            _MinimumFileSize = MIN_FILE_SIZE
        End If

        If (_MaximumFileSize < 1) AndAlso _
            _MaximumFileSize >= ABS_MAX_FILE_SIZE Then
            _MaximumFileSize = MIN_FILE_SIZE
        End If

        ' A timeout outside 1 to 600 is reset to 60 rather than clamped: 900 and 0 both become 60.
        If _Timeout > MAX_TIMEOUT OrElse _
            _Timeout < MIN_TIMEOUT Then

            _Timeout = 60
        End If
    End Sub

    ''' <summary>
    ''' Creates the dataset for saving
    ''' </summary>
    Public Sub CreateSettingsFiles()
        ' Builds the settings table from scratch, so it fits an object whose DataSet has no
        ' settings table yet; it then saves the current field values as the first row.
        With _Dataset
            .Namespace = "wssettings"
            .DataSetName = "wssettings"

            .Tables.Add(SETTINGS)
            .Tables(SETTINGS).Columns.Add(SETTINGS_NUMBER_OF_THREADS, Type.GetType("System.Int32"))
            .Tables(SETTINGS).Columns.Add(SETTINGS_RETRIES, Type.GetType("System.Int32"))
            ' File sizes are stored as Int64 though the fields are Integer; Save widens them and
            ' Load narrows them again with Convert.ToInt32.
            .Tables(SETTINGS).Columns.Add(SETTINGS_MIN_FILE_SIZE, Type.GetType("System.Int64"))
            .Tables(SETTINGS).Columns.Add(SETTINGS_MAX_FILE_SIZE, Type.GetType("System.Int64"))
            .Tables(SETTINGS).Columns.Add(SETTINGS_TIMEOUT, Type.GetType("System.Int32"))
            .Tables(SETTINGS).Columns.Add(SETTINGS_USER_AGENT, Type.GetType("System.String"))
            ' With MaxLength set, a longer value fails when Save assigns it to the row; the same
            ' holds for the limits set below.
            .Tables(SETTINGS).Columns(SETTINGS_USER_AGENT).MaxLength = 1024

            .Tables(SETTINGS).Columns.Add(SETTINGS_PATTERN, Type.GetType("System.Boolean"))

            .Tables(SETTINGS).Columns.Add(SETTINGS_PROXY, Type.GetType("System.String"))
            .Tables(SETTINGS).Columns.Add(SETTINGS_USERNAME, Type.GetType("System.String"))
            .Tables(SETTINGS).Columns.Add(SETTINGS_PASSWORD, Type.GetType("System.String"))
            .Tables(SETTINGS).Columns.Add(SETTINGS_DOMAIN, Type.GetType("System.String"))

            .Tables(SETTINGS).Columns(SETTINGS_PROXY).MaxLength = 1024
            .Tables(SETTINGS).Columns(SETTINGS_USERNAME).MaxLength = 100
            .Tables(SETTINGS).Columns(SETTINGS_PASSWORD).MaxLength = 100
            .Tables(SETTINGS).Columns(SETTINGS_DOMAIN).MaxLength = 1024

        End With

        ' Writes the defaults or any values set so far, creating both files.
        Me.Save()
    End Sub

    ''' <summary>
    ''' Saves settings to file
    ''' </summary>
    Public Sub Save()
        Dim rowCount As Integer
        Dim Row As System.Data.DataRow

        ' The first Save after CreateSettingsFiles finds no row and creates one; later saves
        ' overwrite row 0 in place.
        rowCount = _Dataset.Tables(SETTINGS).Rows.Count
        If rowCount = 0 Then
            Row = _Dataset.Tables(SETTINGS).NewRow
        Else
            Row = _Dataset.Tables(SETTINGS).Rows(0)
        End If

        With Row
            .Item(SETTINGS_NUMBER_OF_THREADS) = _NumberOfThreads
            .Item(SETTINGS_RETRIES) = Retries
            .Item(SETTINGS_MIN_FILE_SIZE) = _MinimumFileSize
            .Item(SETTINGS_MAX_FILE_SIZE) = _MaximumFileSize
            .Item(SETTINGS_TIMEOUT) = _Timeout
            .Item(SETTINGS_USER_AGENT) = _UserAgent
            .Item(SETTINGS_PATTERN) = _Pattern

            .Item(SETTINGS_PROXY) = _Proxy
            .Item(SETTINGS_USERNAME) = _Username
            .Item(SETTINGS_PASSWORD) = _Password
            .Item(SETTINGS_DOMAIN) = _Domain
        End With

        If rowCount = 0 Then
            ' The new row is added only after its fields are filled.
            _Dataset.Tables(SETTINGS).Rows.Add(Row)
        End If

        _Dataset.AcceptChanges()
        ' The schema is written with the data on each save, so Load reads back the same columns
        ' and types.
        _Dataset.WriteXmlSchema(_XmlSchemaFile)
        _Dataset.WriteXml(_XmlFile)
    End Sub
End Class
