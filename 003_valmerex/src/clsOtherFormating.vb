Imports System.Data
Imports System.Data.OleDb
''' <summary>
''' Loads one site's page-formatting options from tbldefinesite once, in the constructor; the
''' properties are read-only afterwards.
''' </summary>
Public Class clsOtherFormating

#Region "Local variables"
    Private m_strMetaTagDescription As String 'clean string to use as meta data
    Private m_intBlankLinesBetweenLinks As Integer 'number of blank lines between links
    Private m_intBlankLinesBetweenGroups As Integer 'number of blank lines between group titles
    ''' <summary>
    ''' Filled from the length_of_extract column, which is listed after start_of_extract in the
    ''' query.
    ''' </summary>
    Private m_intContentSampleLength As Integer
    Private m_intContentSampleStart As Integer
    ''' <summary>
    ''' The WC3 fields and properties are filled from the w3c-named columns.
    ''' </summary>
    Private m_bolIncludeWC3Declaration As Boolean
    Private m_strWC3DocTypeDeclaration As String
    Private m_strGroupNameForUnnamedGroups As String
    Private m_intTableBorderWidth As Integer
    Private m_intTableCellPadding As Integer
    Private m_intTableCellSpacing As Integer
    Private m_bolDisplayEllipsis As Boolean


    Private m_strConnect As String 'Connection string - the database connection
    ''' <summary>
    ''' Used both in the WHERE clause of the query and in the error log file name.
    ''' </summary>
    Private m_intSite_id As Integer
#End Region

#Region " Properties"
    Public ReadOnly Property MetaTagDescription() As String
        Get
            MetaTagDescription = m_strMetaTagDescription
        End Get
    End Property
    Public ReadOnly Property BlankLinesBetweenLinks() As Integer
        Get
            BlankLinesBetweenLinks = m_intBlankLinesBetweenLinks
        End Get
    End Property
    Public ReadOnly Property BlankLinesBetweenGroups() As Integer
        Get
            BlankLinesBetweenGroups = m_intBlankLinesBetweenGroups
        End Get
    End Property
    Public ReadOnly Property ContentSampleLength() As Integer
        Get
            ContentSampleLength = m_intContentSampleLength
        End Get
    End Property
    Public ReadOnly Property ContentSampleStart() As Integer
        Get
            ContentSampleStart = m_intContentSampleStart
        End Get
    End Property
    Public ReadOnly Property IncludeWC3Declaration() As Boolean
        Get
            IncludeWC3Declaration = m_bolIncludeWC3Declaration
        End Get
    End Property
    Public ReadOnly Property WC3DocTypeDeclaration() As String
        Get
            WC3DocTypeDeclaration = m_strWC3DocTypeDeclaration
        End Get
    End Property
    Public ReadOnly Property GroupNameForUnnamedGroups() As String
        Get
            GroupNameForUnnamedGroups = m_strGroupNameForUnnamedGroups
        End Get
    End Property
    Public ReadOnly Property TableBorderWidth() As Integer
        Get
            TableBorderWidth = m_intTableBorderWidth
        End Get
    End Property
    Public ReadOnly Property TableCellPadding() As Integer
        Get
            TableCellPadding = m_intTableCellPadding
        End Get
    End Property
    Public ReadOnly Property TableCellSpacing() As Integer
        Get
            TableCellSpacing = m_intTableCellSpacing
        End Get
    End Property
    Public ReadOnly Property DisplayEllipsis() As Boolean
        Get
            DisplayEllipsis = m_bolDisplayEllipsis
        End Get
    End Property
#End Region

#Region " Public Constructors "

    ''' <summary>
    ''' Reads row 0 only. On a database error, or for a site id with no matching row, every field
    ''' keeps its default: strings stay Nothing, numbers 0 and flags False.
    ''' </summary>
    Public Sub New(ByVal site_id As Integer)

        m_intSite_id = site_id

        Dim dtLocalTable As DataTable
        Dim strError As String
        Dim strSql As String = ""

        strError = ""

        ' Every column named here must match a name looked up in Rows(0) below, because the
        ' lookups are by name and not by position.
        strSql = " SELECT metatagmap, blanklinesbetweenlinks, blanklinesbetweengroups, start_of_extract, length_of_extract, includew3cdeclaration, w3cdoctypedeclaration, groupnameforunnamedgroup, tableborderwidth, tablecellspacing, tablecellpadding, displayellipsis "
        ' The id is an Integer, so the appended text holds only digits and an optional minus sign.
        ' For example, site 7 gives "WHERE recid = 7".
        strSql = strSql & " FROM tbldefinesite WHERE recid = " & m_intSite_id
        dtLocalTable = dbHelper.DataTable(strSql)
        ' The helper reports failure through errorMessage rather than an exception, so this must
        ' be read right after the call.
        strError = dbHelper.errorMessage

        ' A failed query and a query that finds no row both take the Else branch. For example, an
        ' id with no row logs with an empty error text.
        If strError = "" AndAlso dtLocalTable.Rows.Count > 0 Then
            'Map to local variables
            If IsDBNull(dtLocalTable.Rows(0)("metatagmap")) Then
                m_strMetaTagDescription = ""
            Else
                m_strMetaTagDescription = CStr(dtLocalTable.Rows(0)("metatagmap"))
            End If
            ' CInt on a DBNull value throws InvalidCastException, so a NULL in any numeric or flag
            ' column ends the constructor with an exception.
            m_intBlankLinesBetweenLinks = CInt(dtLocalTable.Rows(0)("blanklinesbetweenlinks"))
            m_intBlankLinesBetweenGroups = CInt(dtLocalTable.Rows(0)("blanklinesbetweengroups"))
            m_intContentSampleLength = CInt(dtLocalTable.Rows(0)("length_of_extract"))
            ' ContentSampleStart and ContentSampleLength are stored as read. No range check ties
            ' the start to the length.
            m_intContentSampleStart = CInt(dtLocalTable.Rows(0)("start_of_extract"))
            ' CBool turns any nonzero stored value into True.
            m_bolIncludeWC3Declaration = CBool(dtLocalTable.Rows(0)("includew3cdeclaration"))
            If IsDBNull(dtLocalTable.Rows(0)("w3cdoctypedeclaration")) Then
                m_strWC3DocTypeDeclaration = ""
            Else
                m_strWC3DocTypeDeclaration = CStr(dtLocalTable.Rows(0)("w3cdoctypedeclaration"))
            End If
            If IsDBNull(dtLocalTable.Rows(0)("groupnameforunnamedgroup")) Then
                m_strGroupNameForUnnamedGroups = ""
            Else
                m_strGroupNameForUnnamedGroups = CStr(dtLocalTable.Rows(0)("groupnameforunnamedgroup"))
            End If
            ' Padding is read before spacing, unlike the order in the query. This has no effect
            ' because the lookups are by column name.
            m_intTableBorderWidth = CInt(dtLocalTable.Rows(0)("tableborderwidth"))
            m_intTableCellPadding = CInt(dtLocalTable.Rows(0)("tablecellpadding"))
            m_intTableCellSpacing = CInt(dtLocalTable.Rows(0)("tablecellspacing"))
            m_bolDisplayEllipsis = CBool(dtLocalTable.Rows(0)("displayellipsis"))

        Else        ' Else some error
            ' The comparison is case-sensitive, so logging happens only when loggingState is
            ' exactly the lowercase text "true".
            If loggingState = "true" Then
                Dim objLogTable As New clsLogTable
                ' The same message goes to the log table here and to the text file below.
                objLogTable.AddToTable("Error in sorting [clsOtherFormating, New]", strError)
                Dim objLogger As New clsLogToTextFile
                ' The error log is per site in the working folder. For example, site 7 writes to
                ' error_7.txt.
                objLogger.AddText("Error in sorting [clsOtherFormating, New] " & strError & ControlChars.NewLine, CurDir() & "\error_" & m_intSite_id & ".txt")
            End If
            ' The wait cursor is reset only on this failure path. The success path leaves
            ' Cursor.Current unchanged.
            Cursor.Current = Cursors.Default
        End If

    End Sub

#End Region

End Class
