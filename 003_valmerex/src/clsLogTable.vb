''' <summary>
''' Writes log rows to tblLogText through dbHelper and can empty that table; ErrorMessage returns
''' dbHelper's message from the latest call made on this instance.
''' </summary>
Public Class clsLogTable

    Private m_strConnect As String
    Private m_strError As String

    Public Sub New()
        m_strConnect = databaseConnection
    End Sub

    Public Sub DeleteTableContents()

        Dim strSQL As String

        strSQL = "DELETE FROM tblLogText"
        dbHelper.ExecuteSQL(strSQL)
        m_strError = dbHelper.errorMessage

    End Sub

    Public Sub AddToTable(ByVal strLogType As String, ByVal strLogText As String)

        Dim strSQL As String
        Dim strDate As String
        Dim intRecs As Integer

        ' Type is cut to 150 and text to 400 characters before quotes are doubled, so a doubled
        ' quote is never split, though the escaped text can then run longer.
        strLogType = Left(strLogType, 150)
        strLogText = Left(strLogText, 400)
        strLogType = Replace(strLogType, "'", "''")
        strLogText = Replace(strLogText, "'", "''")

        ' On SQL Server the database clock supplies the time as yyyymmdd hh:mm:ss (styles 112 and
        ' 108); otherwise the local Now is inserted as a quoted string in the machine's date
        ' format.
        If isSQLServer Then
            strDate = "CONVERT(CHAR(8), GetDate(), 112) + ' ' + CONVERT(CHAR(8), GetDate(), 108)"
        Else
            strDate = "'" & Now() & "'"
        End If

        strSQL = " INSERT INTO tblLogText (logtype, logtext, logwhen) " & _
                "Values ('" & strLogType & "', '" & strLogText & "', " & strDate & ")"

        intRecs = dbHelper.ExecuteSQL(strSQL)
        m_strError = dbHelper.errorMessage

    End Sub

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return m_strError
        End Get
    End Property

End Class
