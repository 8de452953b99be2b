' Static data-access helpers that run stored procedures, plain SQL and batched row updates against
' one database. At each call they pick the SqlClient or OleDb provider from isSQLServer and read
' the connection string from databaseConnection. Every method except Builder opens its own
' connection, runs one command, and closes and disposes that connection in a Finally block, so no
' connection outlives a call. Failures are caught and their message is kept in the shared m_err,
' which callers read through errorMessage after the call. Each method clears m_err first, so only
' the latest call's error remains, while Builder lets exceptions reach the caller instead.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Public Class dbHelper

    ''' <summary>
    ''' There is one copy of this field for the whole process, shared by every caller and thread.
    ''' Each method resets it to empty and fills it only in a Catch block, so non-empty text right
    ''' after a call means that call failed.
    ''' </summary>
    Protected Shared m_err As String = ""

    ' Execute a stored procedure and return the number of rows affected
    Public Shared Function ExecuteNonQuerySP(ByVal storedProc As String) As Integer
        m_err = ""
        Dim databaseConnection As String = valmerex.databaseConnection
        ' The two branches are the same apart from the provider classes, so a change to one must
        ' be copied into the other.
        If isSQLServer = True Then
            Dim strConnect As String
            Dim conn As New SqlConnection
            Dim command As New SqlCommand
            Dim iRowsAffected As Integer

            strConnect = databaseConnection
            Try
                conn = New SqlConnection(strConnect)
                command = New SqlCommand(storedProc, conn)
                ' The command text holds only the procedure name, and CommandType tells the
                ' provider to call that procedure instead of running the text as a SQL batch.
                command.CommandType = CommandType.StoredProcedure

                conn.Open()
                iRowsAffected = command.ExecuteNonQuery
                ExecuteNonQuerySP = iRowsAffected
            Catch ex As Exception
                ' The procedure name is appended so the stored message shows which procedure
                ' failed, for example the provider's timeout text followed by the name.
                m_err = ex.Message & " " & storedProc
            Finally
                ' conn was created with New at its declaration, so Close and Dispose still run
                ' when the failure happened before the real connection was built or opened.
                If Not IsDBNull(conn) Then
                    conn.Close()
                    conn.Dispose()
                End If
                command.Dispose()
            End Try
        Else
            Dim strConnect As String
            Dim conn As New OleDbConnection
            Dim command As New OleDbCommand
            Dim iRowsAffected As Integer

            strConnect = databaseConnection
            Try
                conn = New OleDbConnection(strConnect)
                command = New OleDbCommand(storedProc, conn)
                command.CommandType = CommandType.StoredProcedure

                conn.Open()
                iRowsAffected = command.ExecuteNonQuery
                ExecuteNonQuerySP = iRowsAffected
            Catch ex As Exception
                m_err = ex.Message & " " & storedProc
            Finally
                If Not IsDBNull(conn) Then
                    conn.Close()
                    conn.Dispose()
                End If
                command.Dispose()
            End Try
        End If

    End Function

    ' Execute a stored procedure and return the number of rows affected
    ' this overload adds one parameter
    Public Shared Function ExecuteNonQuerySP(ByVal storedProc As String, ByVal recid As Integer) As Integer
        ' This follows the same flow as the one-argument version, but binds recid to an Int
        ' parameter named @rec, so on SqlClient the procedure must declare a parameter with
        ' exactly that name. The result is 0 on failure, as in the other overload.
        m_err = ""
        Dim databaseConnection As String = valmerex.databaseConnection
        If isSQLServer = True Then
            Dim strConnect As String
            Dim conn As New SqlConnection
            Dim command As New SqlCommand
            Dim iRowsAffected As Integer

            strConnect = databaseConnection
            Try
                ' Create a connection.
                conn = New SqlConnection(strConnect)
                ' Create the command object.
                command = New SqlCommand(storedProc, conn)
                ' Set the command type to StoredProcedure.
                command.CommandType = CommandType.StoredProcedure

                ' Add a parameter for the ID.
                command.Parameters.Add(New SqlParameter("@rec", SqlDbType.Int, 4))
                ' Set the parameter value.
                command.Parameters("@rec").Value = recid
                conn.Open()
                iRowsAffected = command.ExecuteNonQuery
                ExecuteNonQuerySP = iRowsAffected
            Catch ex As Exception
                m_err = ex.Message & " " & storedProc
            Finally
                If Not IsDBNull(conn) Then
                    conn.Close()
                    conn.Dispose()
                End If
                command.Dispose()
            End Try
        Else
            ' OleDb binds parameters by position, so here @rec fills the procedure's first
            ' parameter whatever name it was declared with.
            Dim strConnect As String
            Dim conn As New OleDbConnection
            Dim command As New OleDbCommand
            Dim iRowsAffected As Integer

            strConnect = databaseConnection
            Try
                ' Create a connection.
                conn = New OleDbConnection(strConnect)
                ' Create the command object.
                command = New OleDbCommand(storedProc, conn)
                ' Set the command type to StoredProcedure.
                command.CommandType = CommandType.StoredProcedure

                ' Add a parameter for the ID.
                command.Parameters.Add(New OleDbParameter("@rec", OleDbType.Integer, 4))
                ' Set the parameter value.
                command.Parameters("@rec").Value = recid
                conn.Open()
                iRowsAffected = command.ExecuteNonQuery
                ExecuteNonQuerySP = iRowsAffected
            Catch ex As Exception
                m_err = ex.Message & " " & storedProc
            Finally
                If Not IsDBNull(conn) Then
                    conn.Close()
                    conn.Dispose()
                End If
                command.Dispose()
            End Try
        End If
    End Function

    ' Generic procedure to run Stored Procedure returning a DataTable
    Public Shared Function DataTableSP(ByVal recid As Integer, ByVal storedProcedure As String, ByVal parameter As String) As DataTable
        ' The caller supplies both the parameter name and its Int value; for example, recid 42
        ' with parameter "@id" runs the procedure with @id = 42. Only the first result set is
        ' returned. If the procedure returns none, reading Tables(0) throws, the error is recorded
        ' and the empty DataTable created here comes back. Unlike the NonQuery methods, the error
        ' text does not include the procedure name.
        m_err = ""
        Dim strConnect As String
        Dim dt As New DataTable
        Dim ds As New DataSet
        strConnect = databaseConnection

        If isSQLServer = True Then
            Dim conn As New SqlConnection
            Dim cmd As SqlCommand

            Dim da As SqlDataAdapter
            Try
                conn = New SqlConnection(strConnect)
                cmd = New SqlCommand(storedProcedure, conn)
                cmd.CommandType = System.Data.CommandType.StoredProcedure

                cmd.Parameters.Add(New SqlParameter(parameter, SqlDbType.Int, 4))
                cmd.Parameters(parameter).Value = recid
                conn.Open()
                da = New SqlDataAdapter(cmd)
                ' The connection is already open, so Fill uses it as it is. Fill loads each result
                ' set into ds as a separate table: Table, Table1 and so on.
                da.Fill(ds)
                dt = ds.Tables(0)
                Return dt
            Catch ex As Exception
                m_err = ex.Message
            Finally
                If Not IsDBNull(conn) Then
                    conn.Close()
                    conn.Dispose()
                End If
            End Try
        Else
            Dim conn As New OleDbConnection
            Dim cmd As OleDbCommand
            Dim da As OleDbDataAdapter
            Try
                conn = New OleDbConnection(strConnect)
                cmd = New OleDbCommand(storedProcedure, conn)
                cmd.CommandType = System.Data.CommandType.StoredProcedure

                cmd.Parameters.Add(New OleDbParameter(parameter, OleDbType.Integer, 4))
                cmd.Parameters(parameter).Value = recid
                conn.Open()
                da = New OleDbDataAdapter(cmd)
                da.Fill(ds)
                dt = ds.Tables(0)
                Return dt
            Catch ex As Exception
                m_err = ex.Message
            Finally
                If Not IsDBNull(conn) Then
                    conn.Close()
                    conn.Dispose()
                End If
            End Try
        End If
        Return dt
    End Function

    ' Generic procedure to run Stored Procedure returning a DataSet
    Public Shared Function DataSetSP(ByVal storedProc As String) As DataSet
        ' Unlike DataTableSP, this method takes no parameters and keeps every result set the
        ' procedure returns. On failure the returned DataSet may hold no tables, so check
        ' errorMessage before indexing into ds.Tables.
        m_err = ""
        Dim ds As New DataSet
        Dim strConnect As String
        strConnect = databaseConnection

        If isSQLServer = True Then
            Dim conn As New SqlConnection
            Dim cmd As SqlCommand

            Dim da As SqlDataAdapter
            Try
                conn = New SqlConnection(strConnect)
                cmd = New SqlCommand(storedProc, conn)
                cmd.CommandType = System.Data.CommandType.StoredProcedure
                conn.Open()
                da = New SqlDataAdapter(cmd)
                da.Fill(ds)
            Catch ex As Exception
                m_err = ex.Message
            Finally
                If Not IsDBNull(conn) Then
                    conn.Close()
                    conn.Dispose()
                End If
            End Try
        Else
            Dim conn As New OleDbConnection
            Dim cmd As OleDbCommand
            Dim da As OleDbDataAdapter
            Try
                conn = New OleDbConnection(strConnect)
                cmd = New OleDbCommand(storedProc, conn)
                cmd.CommandType = System.Data.CommandType.StoredProcedure
                conn.Open()
                da = New OleDbDataAdapter(cmd)
                da.Fill(ds)
            Catch ex As Exception
                m_err = ex.Message
            Finally
                If Not IsDBNull(conn) Then
                    conn.Close()
                    conn.Dispose()
                End If
            End Try
        End If
        Return ds
    End Function

    ' Generic procedure to run SQL query returning a DataTable
    Public Shared Function DataTable(ByVal strSQL As String) As DataTable
        ' Runs the SQL text exactly as given, with no parameters, and returns its first result
        ' table. A query that matches nothing gives a table with columns but no rows. A failure
        ' gives back the empty DataTable created here, with the message in errorMessage.
        m_err = ""
        Dim strConnect As String
        Dim dt As New DataTable
        strConnect = databaseConnection

        ' The provider choice must match the dialect of strSQL, since the text reaches the
        ' database unchanged.
        If isSQLServer = True Then
            Dim conn As New SqlConnection
            Dim da As SqlDataAdapter
            Dim ds As New DataSet
            Try
                conn = New SqlConnection(strConnect)
                conn.Open()
                da = New SqlDataAdapter(strSQL, conn)
                da.Fill(ds)
                ds.Dispose()
                dt = ds.Tables(0)
                Return dt
            Catch ex As Exception
                m_err = ex.Message
            Finally
                If Not IsDBNull(conn) Then
                    conn.Close()
                    conn.Dispose()
                End If
            End Try
        Else
            Dim conn As New OleDbConnection
            Dim da As OleDbDataAdapter
            Dim ds As New DataSet
            Try
                conn = New OleDbConnection(strConnect)
                conn.Open()
                da = New OleDbDataAdapter(strSQL, conn)
                da.Fill(ds)
                ds.Dispose()
                dt = ds.Tables(0)
                Return dt
            Catch ex As Exception
                m_err = ex.Message
            Finally
                If Not IsDBNull(conn) Then
                    conn.Close()
                    conn.Dispose()
                End If
            End Try
        End If
        Return dt
    End Function

    ' Generic procedure used to run the execute verb on a sql statement
    ' creates a command and connection to run the verb and it passes
    ' this process back to whomever called the procedure
    Public Shared Function ExecuteSQL(ByVal sql As String) As Integer
        ' command is declared as IDbCommand so both branches can share one variable. Its
        ' CommandType stays at the default, Text, so sql runs as an ordinary statement or batch.
        ' The function returns the affected row count. If an exception is caught, the Return is
        ' never reached and the function returns 0, with the SQL text appended to errorMessage.
        m_err = ""
        Dim iRowsAffected As Integer
        Dim command As IDbCommand
        Dim databaseConnection As String = valmerex.databaseConnection

        If isSQLServer = True Then
            Dim conn As New SqlConnection

            Try
                conn = New SqlConnection(databaseConnection)
                command = New SqlCommand(sql, conn)
                conn.Open()
                iRowsAffected = command.ExecuteNonQuery
                Return iRowsAffected
            Catch ex As Exception
                m_err = ex.Message & " " & sql
            Finally
                If Not IsDBNull(conn) Then
                    conn.Close()
                    conn.Dispose()
                End If
            End Try
        Else
            Dim conn As New OleDbConnection
            Try
                conn = New OleDbConnection(databaseConnection)
                command = New OleDbCommand(sql, conn)
                conn.Open()
                iRowsAffected = command.ExecuteNonQuery
                Return iRowsAffected
            Catch ex As Exception
                m_err = ex.Message & " " & sql
            Finally
                If Not IsDBNull(conn) Then
                    conn.Close()
                    conn.Dispose()
                End If
            End Try
        End If
    End Function

    ' Another wacky idea.
    ' This will run SQL update and delete commands sent back through an arraylist
    Public Shared Sub Builder(ByVal sql As String, ByVal changedrows As ArrayList)
        ' sql is expected to be a SELECT over one table that has a primary key; the command
        ' builder derives the UPDATE, INSERT and DELETE commands from it. Each row in changedrows
        ' is then applied according to its RowState. There is no Catch block, so errors reach the
        ' caller and m_err stays empty.
        m_err = ""
        Dim databaseConnection As String = valmerex.databaseConnection

        ' The Using block closes the connection when the update ends, including when Update
        ' throws.
        If isSQLServer = True Then
            ' The connection is closed when the update ends, also when it throws.
            Using conn As New SqlConnection(databaseConnection)
            conn.Open()
            Dim da As New SqlDataAdapter(sql, conn)
            ' The builder is never referenced again, but creating it attaches it to da, and that
            ' is how da gets the generated commands. Without this line, Update has no command to
            ' run for modified or deleted rows.
            Dim builder As New SqlCommandBuilder(da)
            ' Send the changed rows to the database.
            Dim rows() As DataRow = changedrows.ToArray(GetType(DataRow))
            ' ToArray with GetType(DataRow) throws InvalidCastException if the list holds anything
            ' that is not a DataRow. An empty list gives an empty array, and Update then does
            ' nothing. Rows that are saved have AcceptChanges applied, so their RowState becomes
            ' Unchanged.
            da.Update(rows)
            End Using
        Else
            Using conn As New OleDbConnection(databaseConnection)
            conn.Open()
            Dim da As New OleDbDataAdapter(sql, conn)
            Dim builder As New OleDbCommandBuilder(da)
            ' Send the changed rows to the database.
            Dim rows() As DataRow = changedrows.ToArray(GetType(DataRow))
            ' As in the SqlClient branch, the OleDb command builder created above supplies the
            ' commands that Update runs for each row.
            da.Update(rows)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Returns the text of the most recent caught failure. It is empty when the latest call
    ''' succeeded or was Builder.
    ''' </summary>
    Public Shared ReadOnly Property errorMessage() As String
        Get
            Return m_err
        End Get
    End Property


End Class
