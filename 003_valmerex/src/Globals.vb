Option Strict On

''' <summary>
''' Holds process-wide shared settings and fixed display names. The shared fields keep their default
''' values (Nothing, False, 0) until something assigns them.
''' </summary>
Public Module Globals

    Public Const other As String = "OTHER"
    Public Const XMLSITEMAP As String = "xmlsitemap_"
    Public Const HTMLSITEMAP As String = "htmlsitemap_"

    Public registered As Boolean
    Public databaseConnection As String
    Public isSQLServer As Boolean
    Public loggingState As String
    Public attributeNumber As Integer

    ' holds a list of names for the syncsort sort order, used in forms and reports
    Public Structure structSortOrder
        Dim strA_Z As String
        Dim strZ_A As String
        Dim str0_9 As String
        Dim str9_0 As String
    End Structure
    '
    ' defines the names for multi-page formating
    '
    Public Structure structFormattype
        Dim strFormatType0 As String
        Dim strFormatType1 As String
        Dim strFormatType2 As String
        Dim strFormatType3 As String
    End Structure

    ''' <summary>
    ''' The app settings are read on every call. A pg_databasesql value of "true", in any letter
    ''' case, returns the SQL Server connection string exactly as stored. A missing or other value
    ''' builds a Jet string for the file named by pg_databasename, resolved against the current
    ''' working directory. So the result changes if that directory changes.
    ''' </summary>
    Public ReadOnly Property connection() As String
        Get
            'Parses the connection string and returns a string
            Dim strConnect As String
            'Access to the config file to get the connection string
            'Check the pg_databasesql to see whether to use an SQL or an access database
            If LCase(System.Configuration.ConfigurationManager.AppSettings("pg_databasesql")) = "true" Then
                'SQL is true in the config file
                strConnect = System.Configuration.ConfigurationManager.AppSettings("pg_databasesqlconnection")
            Else
                'SQL is false in the config file so use access (jet not ace at the moment)
                strConnect = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & CurDir() & "\" & System.Configuration.ConfigurationManager.AppSettings("pg_databasename") & ";Persist Security Info=False"
            End If
            Return strConnect
        End Get
    End Property
    '
    ' returns the names of the sort orders
    '
    Public ReadOnly Property sortorder() As structSortOrder
        Get
            ' A new structure is filled on each call, so callers always get all four names.
            Dim objSortOrder As New structSortOrder
            objSortOrder.str0_9 = "Numeric Sort 0-9"
            objSortOrder.str9_0 = "Numeric Sort 9-0"
            objSortOrder.strA_Z = "Alphabetic Sort A-Z"
            objSortOrder.strZ_A = "Alphabetic Sort Z-A"
            Return objSortOrder
        End Get
    End Property
    '
    ' returns the names of the format types
    '
    Public ReadOnly Property formatTypeNames() As structFormattype
        Get
            Dim objFormatType As New structFormattype
            objFormatType.strFormatType0 = "Default Vertical List"
            objFormatType.strFormatType1 = "2-col vertical table"
            objFormatType.strFormatType2 = "Multi-page A-Z, 2-col"
            objFormatType.strFormatType3 = "Multi-page A-Z, vertical list"
            Return objFormatType
        End Get
    End Property

    ''' <summary>
    ''' Win32s, the 9x family and NT 5.1/5.2 get 10. NT 3/4, NT 5.0 and Windows CE get 11. NT 6 and
    ''' later, and unknown platforms, get 21.
    ''' </summary>
    Public ReadOnly Property GetAttributeNumber() As Integer
        Get
            '
            ' returns the box attribute number to be used for the seperator lines (depends on the
            ' version number of the operating system)
            ' for higher versions need 21, after that they keep changing this number
            '
            Select Case System.Environment.OSVersion.Platform
                Case PlatformID.Win32S
                    Return 10
                Case PlatformID.Win32Windows
                    Select Case System.Environment.OSVersion.Version.Minor
                        Case 0
                            Return 10
                        Case 10
                            Return 10
                        Case 90
                            Return 10
                    End Select
                    ' Any other 9x minor version also gets 10.
                    Return 10
                Case PlatformID.Win32NT
                    Select Case System.Environment.OSVersion.Version.Major
                        Case 3, 4
                            Return 11
                        Case 5
                            Select Case System.Environment.OSVersion.Version.Minor
                                Case 0
                                    Return 11
                                Case 1
                                    Return 10
                                Case 2
                                    Return 10
                            End Select
                        Case 6
                            Return 21
                        Case Else
                            Return 21
                    End Select
                Case PlatformID.WinCE
                    Return 11
                Case Else
                    Return 21
            End Select
            ' This is reached only by NT 5 with a minor version other than 0, 1 or 2.
            Return 21
        End Get
    End Property

End Module
