' Loads one site's display and sort settings from a single row of tbldefinesite when an instance
' is constructed, and exposes them through read-only properties. The constructor is the only code
' that assigns the display fields, so each instance is a snapshot taken at creation, and later
' table edits are seen only by a new instance. Nullable text columns are turned into empty
' strings, while the Boolean flags are taken from the row as they are. If the query reports an
' error or returns no row, the display fields keep their .NET defaults, and the failure is written
' to a log table and to a per-site text file when logging is on.
Option Strict Off
Option Explicit On
Public Class clsFormat
    'Purpose: Stores the site's sort options for display/output of site
    'Key Algorithms: Declares local variables then initializes them
    'Inputs: Recid from table
    'Outputs: Properties for sort options

    Private m_title As Boolean
    ''' <summary>
    ''' The eight Boolean flags above and below this line come from the content columns of the row.
    ''' They stay False when the constructor fails to load a row.
    ''' </summary>
    Private m_description As Boolean
    Private m_url As Boolean
    Private m_extracts As Boolean
    Private m_titleLink As Boolean
    Private m_descriptionLink As Boolean
    Private m_urlLink As Boolean
    Private m_extractLink As Boolean
    ''' <summary>
    ''' Font, size and colour settings are kept as text exactly as stored, with no checking or
    ''' conversion. A numeric size of 12 in the column comes back as "12" through CStr.
    ''' </summary>
    Private m_titleFont As String
    Private m_titleSize As String
    Private m_titleColor As String
    Private m_descriptionFont As String
    Private m_descriptionSize As String
    Private m_descriptionColor As String
    Private m_urlFont As String
    Private m_urlSize As String
    Private m_urlColor As String
    Private m_extractFont As String
    Private m_extractSize As String
    Private m_extractColor As String
    Private m_categoryFont As String
    Private m_categorySize As String
    Private m_categoryColor As String
    Private m_atozFont As String
    Private m_atozSize As String
    Private m_atozcolor As String
    ''' <summary>
    ''' Each use-CSS flag pairs with the css string of the same area further down, such as
    ''' m_usecsstitle with m_csstitle. This class only stores both values and leaves the choice
    ''' between them to callers.
    ''' </summary>
    Private m_usecsstitle As Boolean
    Private m_usecssdescription As Boolean
    Private m_usecssurl As Boolean
    Private m_usecssextract As Boolean
    Private m_usecsscategory As Boolean
    Private m_usecssatoz As Boolean
    ''' <summary>
    ''' These class-name strings become "" when their column is NULL, like the other text settings.
    ''' </summary>
    Private m_csstitle As String
    Private m_cssdescription As String
    Private m_cssurl As String
    Private m_cssextract As String
    Private m_csscategory As String
    Private m_cssatoz As String
    ''' <summary>
    ''' The format and sort settings are stored as raw text codes. Nothing in this class interprets
    ''' them.
    ''' </summary>
    Private m_formatType As String
    Private m_sortLinks As String
    ''' <summary>
    ''' Filled from the column named categories, not from a column matching the field name.
    ''' </summary>
    Private m_displayCategories As Boolean
    Private m_sortCategoriesType As String
    Private m_strConnect As String
    ''' <summary>
    ''' The site id is used both in the WHERE clause and in the name of the error text file.
    ''' </summary>
    Private m_intSite_id As Integer
    ''' <summary>
    ''' The template and stylesheet values are read from the same row and kept as text.
    ''' </summary>
    Private m_template As String
    Private m_stylesheet As String

    ''' <summary>
    ''' The constructor runs one query and copies its result into the fields. It reads only Rows(0),
    ''' so if several rows share the recid, the first one returned wins. The site id is stored
    ''' before the query so it is still available for the log file name on failure.
    ''' </summary>
    Public Sub New(ByVal site_id As Integer)
        'Purpose: Initialize variables for the site's sort options
        'Inputs: Recid from table
        'Outputs: New properties

        m_intSite_id = site_id
        m_strConnect = databaseConnection

        ' Receives whatever DBHelper.DataTable returns for the query. The row count is checked
        ' before any row is indexed.
        Dim rstFormat As DataTable
        Dim strSQL As String
        Dim strError As String
        '** initialize variable 
        strError = "" 
        '** set up sql statement
        strSQL = " SELECT title, description, url, extracts, titlehyperlink, descriptionhyperlink, urlhyperlink, extracthyperlink, formattype, sortlinks, categories, sortcategories ,"
        ' Every column read from Rows(0) below must appear in this SELECT list. Indexing a DataRow
        ' by a column name that is not in the result raises an exception.
        strSQL = strSQL & " titlefont, titlesize, titlecolor, descriptionfont, descriptionsize, descriptioncolor, "
        strSQL = strSQL & " urlfont, urlsize, urlcolor, atozfont, atozsize, atozcolor, extractfont, extractsize, extractcolor, categoryfont, categorysize, categorycolor, template, stylesheet, "
        strSQL = strSQL & " usecsstitle, usecssdescription, usecssurl, usecssextract, usecsscategory, usecssatoz, csstitle, cssdescription, cssurl, cssextract, csscategory, cssatoz "
        ' The id is an Integer, so the concatenation adds only digits, for example site 42 gives
        ' "WHERE recid = 42".
        strSQL = strSQL & " FROM tbldefinesite WHERE recid = " & m_intSite_id
        '** retrieve data
        rstFormat = DBHelper.DataTable(strSQL)
        ' The error text is read straight after the query. A site with no row keeps the
        ' defaults and is logged like an error.
        strError = DBHelper.errorMessage
        '** no error, then assign variables
        If strError = "" AndAlso rstFormat.Rows.Count > 0 Then
            '** update state values
            m_title = rstFormat.Rows(0)("title")
            ' With Option Strict Off, each Object value from the row is converted to Boolean
            ' implicitly by the VB runtime at assignment.
            m_description = rstFormat.Rows(0)("description")
            m_url = rstFormat.Rows(0)("url")
            m_extracts = rstFormat.Rows(0)("extracts")
            m_titleLink = rstFormat.Rows(0)("titlehyperlink")
            m_descriptionLink = rstFormat.Rows(0)("descriptionhyperlink")
            m_urlLink = rstFormat.Rows(0)("urlhyperlink")
            m_extractLink = rstFormat.Rows(0)("extracthyperlink")

            ' Each nullable text column is tested with IsDBNull first because CStr(DBNull.Value)
            ' raises an InvalidCastException. A NULL column therefore becomes "". For example, a
            ' NULL titlefont gives titleFont = "".
            If IsDBNull(rstFormat.Rows(0)("titlefont")) Then
                m_titleFont = ""
            Else
                m_titleFont = CStr(rstFormat.Rows(0)("titlefont"))
            End If
            If IsDBNull(rstFormat.Rows(0)("titlesize")) Then
                m_titleSize = ""
            Else
                m_titleSize = CStr(rstFormat.Rows(0)("titlesize"))
            End If
            If IsDBNull(rstFormat.Rows(0)("titlecolor")) Then
                m_titleColor = ""
            Else
                m_titleColor = CStr(rstFormat.Rows(0)("titlecolor"))
            End If
            If IsDBNull(rstFormat.Rows(0)("descriptionfont")) Then
                m_descriptionFont = ""
            Else
                m_descriptionFont = CStr(rstFormat.Rows(0)("descriptionfont"))
            End If
            If IsDBNull(rstFormat.Rows(0)("descriptionsize")) Then
                m_descriptionSize = ""
            Else
                m_descriptionSize = CStr(rstFormat.Rows(0)("descriptionsize"))
            End If
            If IsDBNull(rstFormat.Rows(0)("descriptioncolor")) Then
                m_descriptionColor = ""
            Else
                m_descriptionColor = CStr(rstFormat.Rows(0)("descriptioncolor"))
            End If
            If IsDBNull(rstFormat.Rows(0)("urlfont")) Then
                m_urlFont = ""
            Else
                m_urlFont = CStr(rstFormat.Rows(0)("urlfont"))
            End If
            If IsDBNull(rstFormat.Rows(0)("urlsize")) Then
                m_urlSize = ""
            Else
                m_urlSize = CStr(rstFormat.Rows(0)("urlsize"))
            End If
            If IsDBNull(rstFormat.Rows(0)("urlcolor")) Then
                m_urlColor = ""
            Else
                m_urlColor = CStr(rstFormat.Rows(0)("urlcolor"))
            End If
            If IsDBNull(rstFormat.Rows(0)("extractfont")) Then
                m_extractFont = ""
            Else
                m_extractFont = CStr(rstFormat.Rows(0)("extractfont"))
            End If
            If IsDBNull(rstFormat.Rows(0)("extractsize")) Then
                m_extractSize = ""
            Else
                m_extractSize = CStr(rstFormat.Rows(0)("extractsize"))
            End If
            If IsDBNull(rstFormat.Rows(0)("extractcolor")) Then
                m_extractColor = ""
            Else
                m_extractColor = CStr(rstFormat.Rows(0)("extractcolor"))
            End If
            If IsDBNull(rstFormat.Rows(0)("categoryfont")) Then
                m_categoryFont = ""
            Else
                m_categoryFont = CStr(rstFormat.Rows(0)("categoryfont"))
            End If
            If IsDBNull(rstFormat.Rows(0)("categorysize")) Then
                m_categorySize = ""
            Else
                m_categorySize = CStr(rstFormat.Rows(0)("categorysize"))
            End If
            If IsDBNull(rstFormat.Rows(0)("categorycolor")) Then
                m_categoryColor = ""
            Else
                m_categoryColor = CStr(rstFormat.Rows(0)("categorycolor"))
            End If
            If IsDBNull(rstFormat.Rows(0)("atozfont")) Then
                m_atozFont = ""
            Else
                m_atozFont = CStr(rstFormat.Rows(0)("atozfont"))
            End If
            If IsDBNull(rstFormat.Rows(0)("atozsize")) Then
                m_atozSize = ""
            Else
                m_atozSize = CStr(rstFormat.Rows(0)("atozsize"))
            End If
            If IsDBNull(rstFormat.Rows(0)("atozcolor")) Then
                m_atozcolor = ""
            Else
                m_atozcolor = CStr(rstFormat.Rows(0)("atozcolor"))
            End If
            ' Columns are read by name, so the order of these assignments does not need to match
            ' the order of the SELECT list.
            If IsDBNull(rstFormat.Rows(0)("formattype")) Then
                m_formatType = ""
            Else
                m_formatType = CStr(rstFormat.Rows(0)("formattype"))
            End If
            ' The categories flag is assigned directly, in the same way as the other Boolean
            ' columns, without a DBNull test.
            m_displayCategories = rstFormat.Rows(0)("categories")
            If IsDBNull(rstFormat.Rows(0)("sortcategories")) Then
                m_sortCategoriesType = ""
            Else
                m_sortCategoriesType = CStr(rstFormat.Rows(0)("sortcategories"))
            End If
            If IsDBNull(rstFormat.Rows(0)("sortlinks")) Then
                m_sortLinks = ""
            Else
                m_sortLinks = CStr(rstFormat.Rows(0)("sortlinks"))
            End If
            ' Template and stylesheet follow the same NULL-to-empty pattern as the font settings.
            If IsDBNull(rstFormat.Rows(0)("template")) Then
                m_template = ""
            Else
                m_template = CStr(rstFormat.Rows(0)("template"))
            End If
            If IsDBNull(rstFormat.Rows(0)("stylesheet")) Then
                m_stylesheet = ""
            Else
                m_stylesheet = CStr(rstFormat.Rows(0)("stylesheet"))
            End If
            ' These six flags decide, for each display area, whether its css value applies. They
            ' are copied straight from the row.
            m_usecsstitle = rstFormat.Rows(0)("usecsstitle")
            m_usecssdescription = rstFormat.Rows(0)("usecssdescription")
            m_usecssurl = rstFormat.Rows(0)("usecssurl")
            m_usecssextract = rstFormat.Rows(0)("usecssextract")
            m_usecsscategory = rstFormat.Rows(0)("usecsscategory")
            m_usecssatoz = rstFormat.Rows(0)("usecssatoz")
            ' The six css strings are read last. A NULL in any of them becomes "", so callers can
            ' test for an empty class name without checking for Nothing first.
            If IsDBNull(rstFormat.Rows(0)("csstitle")) Then
                m_csstitle = ""
            Else
                m_csstitle = CStr(rstFormat.Rows(0)("csstitle"))
            End If
            If IsDBNull(rstFormat.Rows(0)("cssdescription")) Then
                m_cssdescription = ""
            Else
                m_cssdescription = CStr(rstFormat.Rows(0)("cssdescription"))
            End If
            If IsDBNull(rstFormat.Rows(0)("cssurl")) Then
                m_cssurl = ""
            Else
                m_cssurl = CStr(rstFormat.Rows(0)("cssurl"))
            End If
            If IsDBNull(rstFormat.Rows(0)("cssextract")) Then
                m_cssextract = ""
            Else
                m_cssextract = CStr(rstFormat.Rows(0)("cssextract"))
            End If
            If IsDBNull(rstFormat.Rows(0)("csscategory")) Then
                m_csscategory = ""
            Else
                m_csscategory = CStr(rstFormat.Rows(0)("csscategory"))
            End If
            If IsDBNull(rstFormat.Rows(0)("cssatoz")) Then
                m_cssatoz = ""
            Else
                m_cssatoz = CStr(rstFormat.Rows(0)("cssatoz"))
            End If
        Else
            '** if logging turned on, then log/track the error
            If loggingState = "true" Then
                '** log error to table
                Dim log As New clsLogTable
                '** error in sorting
                log.AddToTable("Error in sorting [clsFormat, New]", strError)
                '** log error to text file
                Dim log2text As New clsLogToTextFile
                ' The text log goes to a file named after the site in the current directory. For
                ' example, site 7 with CurDir() = C:\app writes to C:\app\error_7.txt. The message
                ' holds strError, which is empty when the query succeeded but returned no row.
                log2text.AddText("Error in sorting [clsFormat, New] " & strError & ControlChars.NewLine, CurDir() & "\" & "error_" & site_id & ".txt")
            End If
            ' The mouse cursor is reset to the default only on this failure path. The success path
            ' does not touch it.
            Cursor.Current = Cursors.Default
        End If
    End Sub

    '***CONTENT OPTIONS****
    Public ReadOnly Property title() As Boolean
        Get
            '** return value
            Return m_title
        End Get
    End Property
    ''' <summary>
    ''' Reports the content flag loaded from the description column. It is False when no row was
    ''' loaded.
    ''' </summary>
    Public ReadOnly Property description() As Boolean
        Get
            '** return value
            Return m_description
        End Get
    End Property
    Public ReadOnly Property url() As Boolean
        Get
            '** return value
            Return m_url
        End Get
    End Property
    Public ReadOnly Property extracts() As Boolean
        Get
            '** return value
            Return m_extracts
        End Get
    End Property
    ''' <summary>
    ''' The four link flags record whether title, description, url and extract are shown as
    ''' hyperlinks. Each mirrors its column exactly.
    ''' </summary>
    Public ReadOnly Property titleLink() As Boolean
        Get
            '** return value
            Return m_titleLink
        End Get
    End Property
    Public ReadOnly Property descriptionLink() As Boolean
        Get
            '** return value
            Return m_descriptionLink
        End Get
    End Property
    Public ReadOnly Property urlLink() As Boolean
        Get
            '** return value
            Return m_urlLink
        End Get
    End Property
    Public ReadOnly Property extractLink() As Boolean
        Get
            '** return value
            Return m_extractLink
        End Get
    End Property
    '***FORMAT OPTIONS****

    Public ReadOnly Property titleFont() As String
        Get
            '** return value
            Return m_titleFont
        End Get
    End Property
    ''' <summary>
    ''' Like every string property here, it returns "" for a NULL column but Nothing if the
    ''' constructor found no row or hit an error, because those string fields are then never
    ''' assigned.
    ''' </summary>
    Public ReadOnly Property titleSize() As String
        Get
            '** return value
            Return m_titleSize
        End Get
    End Property
    Public ReadOnly Property titleColor() As String
        Get
            '** return value
            Return m_titleColor
        End Get
    End Property
    Public ReadOnly Property descriptionFont() As String
        Get
            '** return value
            Return m_descriptionFont
        End Get
    End Property
    Public ReadOnly Property descriptionSize() As String
        Get
            '** return value
            Return m_descriptionSize
        End Get
    End Property
    ''' <summary>
    ''' Returns the description colour text as stored, without checking its format.
    ''' </summary>
    Public ReadOnly Property descriptionColor() As String
        Get
            '** return value
            Return m_descriptionColor
        End Get
    End Property
    Public ReadOnly Property urlFont() As String
        Get
            '** return value
            Return m_urlFont
        End Get
    End Property
    Public ReadOnly Property urlSize() As String
        Get
            '** return value
            Return m_urlSize
        End Get
    End Property
    ''' <summary>
    ''' Returns the url colour text unchanged from the row.
    ''' </summary>
    Public ReadOnly Property urlColor() As String
        Get
            '** return value
            Return m_urlColor
        End Get
    End Property
    Public ReadOnly Property extractFont() As String
        Get
            '** return value
            Return m_extractFont
        End Get
    End Property
    Public ReadOnly Property extractSize() As String
        Get
            '** return value
            Return m_extractSize
        End Get
    End Property
    Public ReadOnly Property extractColor() As String
        Get
            '** return value
            Return m_extractColor
        End Get
    End Property
    ''' <summary>
    ''' The category font, size and colour values come from the categoryfont, categorysize and
    ''' categorycolor columns.
    ''' </summary>
    Public ReadOnly Property categoryFont() As String
        Get
            '** return value
            Return m_categoryFont
        End Get
    End Property
    Public ReadOnly Property categorySize() As String
        Get
            '** return value
            Return m_categorySize
        End Get
    End Property
    Public ReadOnly Property categoryColor() As String
        Get
            '** return value
            Return m_categoryColor
        End Get
    End Property
    ''' <summary>
    ''' The A-to-Z font, size and colour values are read from the atoz columns of the same row.
    ''' </summary>
    Public ReadOnly Property atozFont() As String
        Get
            '** return value
            Return m_atozFont
        End Get
    End Property
    Public ReadOnly Property atozSize() As String
        Get
            '** return value
            Return m_atozSize
        End Get
    End Property
    ''' <summary>
    ''' Backed by m_atozcolor, which is filled from the atozcolor column.
    ''' </summary>
    Public ReadOnly Property atozColor() As String
        Get
            '** return value
            Return m_atozcolor
        End Get
    End Property
    ''' <summary>
    ''' Returns the formattype code as text. Any meaning given to its values lies in the calling
    ''' code.
    ''' </summary>
    Public ReadOnly Property formatType() As String
        Get
            '** return value
            Return m_formatType
        End Get
    End Property
    ''' <summary>
    ''' Returns the sortlinks column as text, or "" when that column was NULL.
    ''' </summary>
    Public ReadOnly Property sortLinks() As String
        Get
            '** return value
            Return m_sortLinks
        End Get
    End Property
    ''' <summary>
    ''' Backed by the categories column rather than a column named displayCategories.
    ''' </summary>
    Public ReadOnly Property displayCategories() As Boolean
        Get
            '** return value
            Return m_displayCategories
        End Get
    End Property
    ''' <summary>
    ''' Returns the sortcategories column as text.
    ''' </summary>
    Public ReadOnly Property sortCategoriesType() As String
        Get
            '** return value
            Return m_sortCategoriesType
        End Get
    End Property
    ''' <summary>
    ''' Returns the template column as stored, or "" for NULL.
    ''' </summary>
    Public ReadOnly Property template() As String
        Get
            '** return value
            Return m_template
        End Get
    End Property
    ''' <summary>
    ''' Returns the stylesheet column as stored, or "" for NULL.
    ''' </summary>
    Public ReadOnly Property stylesheet() As String
        Get
            '** return value
            Return m_stylesheet
        End Get
    End Property
    ''' <summary>
    ''' Pairs with cssTitle. Both come from the same row, so they are always consistent within one
    ''' instance.
    ''' </summary>
    Public ReadOnly Property useCssTitle() As Boolean
        Get
            '** return value
            Return m_usecsstitle
        End Get
    End Property
    Public ReadOnly Property useCssDescription() As Boolean
        Get
            '** return value
            Return m_usecssdescription
        End Get
    End Property
    ''' <summary>
    ''' Pairs with cssURL and is copied from the usecssurl column.
    ''' </summary>
    Public ReadOnly Property useCssURL() As Boolean
        Get
            '** return value
            Return m_usecssurl
        End Get
    End Property
    Public ReadOnly Property useCssExtract() As Boolean
        Get
            '** return value
            Return m_usecssextract
        End Get
    End Property
    ''' <summary>
    ''' Pairs with cssCategory and is copied from the usecsscategory column.
    ''' </summary>
    Public ReadOnly Property useCssCategory() As Boolean
        Get
            '** return value
            Return m_usecsscategory
        End Get
    End Property
    ''' <summary>
    ''' Pairs with cssAtoZ and is copied from the usecssatoz column.
    ''' </summary>
    Public ReadOnly Property useCssAtoZ() As Boolean
        Get
            '** return value
            Return m_usecssatoz
        End Get
    End Property
    ''' <summary>
    ''' Returns the csstitle text, or "" when that column was NULL.
    ''' </summary>
    Public ReadOnly Property cssTitle() As String
        Get
            '** return value
            Return m_csstitle
        End Get
    End Property
    Public ReadOnly Property cssDescription() As String
        Get
            '** return value
            Return m_cssdescription
        End Get
    End Property
    ''' <summary>
    ''' Returns the cssurl text, or "" when that column was NULL.
    ''' </summary>
    Public ReadOnly Property cssURL() As String
        Get
            '** return value
            Return m_cssurl
        End Get
    End Property
    Public ReadOnly Property cssExtract() As String
        Get
            '** return value
            Return m_cssextract
        End Get
    End Property
    ''' <summary>
    ''' Returns the csscategory text, or "" when that column was NULL.
    ''' </summary>
    Public ReadOnly Property cssCategory() As String
        Get
            '** return value
            Return m_csscategory
        End Get
    End Property
    ''' <summary>
    ''' Returns the cssatoz text. Like the other strings, it is Nothing if the constructor loaded no
    ''' row.
    ''' </summary>
    Public ReadOnly Property cssAtoZ() As String
        Get
            '** return value
            Return m_cssatoz
        End Get
    End Property
End Class
