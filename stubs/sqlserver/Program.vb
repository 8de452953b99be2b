' Stands in for Microsoft SQL Server (a TDS listener over SQLite) for 003's tests and runs.
' Usage: sqlserver PORT DBFILE SCHEMAFILE. A missing DBFILE is first made from SCHEMAFILE.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Microsoft.Data.Sqlite

Module Program

    Function Main(ByVal args As String()) As Integer
        Dim port As Integer = CInt(args(0))
        Dim connect As String = New SqliteConnectionStringBuilder With {.DataSource = args(1)}.ToString()
        If Not File.Exists(args(1)) Then
            Dim statement As String = ""
            Try
                Using db As SqliteConnection = TdsSession.Open(connect)
                    For Each statement In Translator.Statements(File.ReadAllText(args(2)))
                        If Translator.SetOption.IsMatch(statement) Then Continue For
                        Using cmd As SqliteCommand = db.CreateCommand()
                            cmd.CommandText = statement
                            cmd.ExecuteNonQuery()
                        End Using
                    Next
                End Using
            Catch ex As Exception
                SqliteConnection.ClearAllPools()
                File.Delete(args(1))
                Console.Error.WriteLine(ex.Message & vbLf & statement)
                Return 1
            End Try
        End If

        ' Binds only the loopback address, so, unlike SQL Server, it never accepts connections
        ' from other machines.
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("listening on 127.0.0.1:" & port)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim session As New Thread(Sub() Call New TdsSession(client, connect).Run())
            session.IsBackground = True
            session.Start()
        Loop
    End Function

End Module
