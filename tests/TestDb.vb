Imports System.Data.SqlClient
Imports valmerex

''' <summary>
''' The database the tests share: the SQL Server stand-in that tests/run.sh starts on the address
''' in app.config. Reset empties the tables the jobs write; the seed tables stay.
''' </summary>
Public Module TestDb

    Private ReadOnly DataTables As String() = {"tblIndex", "tblFolderAlias", "tblLogText", "tblCheck", "tblfilenamesxml", "tblfilenameshtml", "tblDefineSite"}

    Public Sub Reset()
        ' Under Mono the first HtmlDecode (clsGetURL) looks up the web encoder in the web
        ' configuration, which replaces the application settings of this test domain with empty
        ' ones (the program's own process keeps them). Naming the default encoder skips the look-up.
        Dim encoder As Type = Type.GetType("System.Web.Util.HttpEncoder, System.Web, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")
        encoder.GetProperty("Current").SetValue(Nothing, encoder.GetProperty("Default").GetValue(Nothing))
        Globals.databaseConnection = Globals.connection
        Globals.isSQLServer = True
        Globals.loggingState = "true"
        Globals.attributeNumber = 21
        For Each table As String In DataTables
            Exec("DELETE FROM " & table)
        Next
    End Sub

    ''' <summary>
    ''' Creates "New Site" as the site manager does, renames it and returns its id.
    ''' </summary>
    Public Function NewSite(Optional ByVal name As String = "Test Site") As Integer
        Dim site As New clsDefineSite
        site.CreateSite()
        Exec("UPDATE tblDefineSite SET sitename = @p0 WHERE sitename = 'New Site'", name)
        Return site.RecId(name)
    End Function

    Public Function Exec(ByVal sql As String, ParamArray values As Object()) As Integer
        Using cmd As SqlCommand = NewCommand(sql, values), conn As SqlConnection = cmd.Connection
            conn.Open()
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    Public Function Query(ByVal sql As String, ParamArray values As Object()) As DataTable
        Using cmd As SqlCommand = NewCommand(sql, values), conn As SqlConnection = cmd.Connection, adapter As New SqlDataAdapter(cmd)
            Dim table As New DataTable
            adapter.Fill(table)
            Return table
        End Using
    End Function

    Private Function NewCommand(ByVal sql As String, ByVal values As Object()) As SqlCommand
        Dim cmd As New SqlCommand(sql, New SqlConnection(Globals.connection))
        For i As Integer = 0 To values.Length - 1
            cmd.Parameters.AddWithValue("@p" & i, values(i))
        Next
        Return cmd
    End Function

End Module
