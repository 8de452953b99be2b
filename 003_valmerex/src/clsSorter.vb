' Picks one of six stored sort queries from the category display flag and the link and category
' sort orders, reads that query's rows for one site through dbHelper, and returns the resulting
' table. On a database error it logs to a table and a per-site text file when logging is on, and
' resets the cursor.
Option Explicit On
Option Strict On
Imports System.Data
Imports System.Data.SqlClient
Public Class clsSorter

#Region "Local Variables"
    Private m_strConnect As String 'Database connection
    ''' <summary>
    ''' Set once in the constructor; filters every query and names the per-site error file.
    ''' </summary>
    Private m_intSite_id As Integer 'Site Identifier
#End Region

    Public Sub New(ByVal site_id As Integer)
        m_intSite_id = site_id
        m_strConnect = databaseConnection
    End Sub

#Region "Public functions and subroutines"

    ''' <summary>
    ''' With displayCategories True, sortLinks equal to sortorder.strZ_A and sortCategories equal to
    ''' sortorder.strA_Z, the query read is qrySortOrder_strZ_A_with_folder_sort_A_Z.
    ''' </summary>
    Public Function GetData(ByVal displayCategories As Boolean, ByVal sortCategories As String, ByVal sortLinks As String) As DataTable

        Dim intNumberOfCatsFound As Integer
        Dim dtLocalTable As DataTable
        Dim strError As String
        Dim strSql As String = ""
        Dim strQueryName As String = ""

        ' Without categories only the link order picks the query, so sortCategories is ignored
        ' here.
        If Not displayCategories Then
            Select Case sortLinks
                Case sortorder.strA_Z
                    strQueryName = "qrySortOrder_strA_Z_no_folder_sort"
                Case sortorder.strZ_A
                    strQueryName = "qrySortOrder_strZ_A_no_folder_sort"
            End Select
        Else
            Select Case sortLinks
                Case sortorder.strA_Z
                    Select Case sortCategories
                        Case sortorder.strA_Z
                            strQueryName = "qrySortOrder_strA_Z_with_folder_sort_A_Z"
                        Case sortorder.strZ_A
                            strQueryName = "qrySortOrder_strA_Z_with_folder_sort_Z_A"
                    End Select
                Case sortorder.strZ_A
                    Select Case sortCategories
                        Case sortorder.strA_Z
                            strQueryName = "qrySortOrder_strZ_A_with_folder_sort_A_Z"
                        Case sortorder.strZ_A
                            strQueryName = "qrySortOrder_strZ_A_with_folder_sort_Z_A"
                    End Select
            End Select
        End If

        ' For site 7 this builds "SELECT * FROM <query> WHERE site_id = 7".
        strSql = "SELECT * FROM " & strQueryName & " WHERE site_id = " & m_intSite_id
        dtLocalTable = dbHelper.DataTable(strSql)
        ' dbHelper reports failure through errorMessage rather than an exception; an empty string
        ' means the read succeeded.
        strError = dbHelper.errorMessage

        If strError = "" Then
            intNumberOfCatsFound = dtLocalTable.Rows.Count
        Else
            ' Logging happens only when loggingState is the exact text "true"; the text goes to
            ' error_<site id>.txt in the current directory.
            If loggingState = "true" Then
                Dim objLogTable As New clsLogTable
                objLogTable.AddToTable("Error in sorting [clsSorter, GetData]", strError)
                Dim objLogger As New clsLogToTextFile
                objLogger.AddText("Error in sorting [clsSorter, GetData]" & strError & ControlChars.NewLine, CurDir() & "\error_" & m_intSite_id & ".txt")
            End If
            Cursor.Current = Cursors.Default
        End If

        ' The table from dbHelper is returned on both paths, so callers get it even after an
        ' error.
        Return (dtLocalTable)
    End Function

#End Region

End Class
