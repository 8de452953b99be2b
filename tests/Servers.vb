Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Real servers for the tests, on 127.0.0.1 only: python3's http.server, pyftpdlib and a small
''' SMTP sink. Each is stopped by its process id.
''' </summary>
Public Module Servers

    ''' <summary>
    ''' Binding to port 0 on the loopback address lets the operating system choose an unused port.
    ''' The chosen number is read back from the bound endpoint, and the listener is stopped so that
    ''' a server process started next can bind that port.
    ''' </summary>
    Public Function FreePort() As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Return port
    End Function

    ''' <summary>
    ''' Starts a program and waits until the port accepts connections.
    ''' </summary>
    Public Function Start(ByVal program As String, ByVal arguments As String, ByVal port As Integer) As Process
        ' UseShellExecute is off, so the program is started directly from its path with these
        ' arguments. This is also required for redirecting output and error. With both streams
        ' redirected, the server's own messages stay out of the test console.
        Dim info As New ProcessStartInfo(program, arguments)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.RedirectStandardError = True
        Dim server As Process = Process.Start(info)
        ' Makes up to 100 attempts, 100 ms apart, so a server has about ten seconds to open its
        ' port. The first connection that succeeds returns the process. A refused connection
        ' raises SocketException, which is caught and followed by another attempt.
        For i As Integer = 1 To 100
            Try
                ' The client is opened and disposed at once. A completed connection is the only
                ' sign used that the server is listening.
                Using client As New TcpClient("127.0.0.1", port)
                End Using
                Return server
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        ' Reached only after all 100 attempts were refused. The process that was started is left
        ' as it is.
        Throw New InvalidOperationException(program & " " & arguments & " did not start")
    End Function

    Public Function Http(ByVal folder As String, ByVal port As Integer) As Process
        ' The folder path is wrapped in quotes so that a temp path with spaces stays a single
        ' argument. The port is passed twice: once to the server and once to Start's wait.
        Return Start("python3", "-m http.server --bind 127.0.0.1 --directory """ & folder & """ " & port, port)
    End Function

    Public Function Ftp(ByVal folder As String, ByVal port As Integer, ByVal user As String, ByVal password As String) As Process
        ' pyftpdlib is given these options: -i for the interface, -p for the port, -w to allow
        ' writes, -d for the root folder, and -u/-P for a single login. -r restricts passive data
        ' connections to ports 30000 to 30010.
        Return Start("/usr/bin/python3", "-m pyftpdlib -i 127.0.0.1 -p " & port & " -w -d """ & folder & """ -u " & user & " -P " & password & " -r 30000-30010", port)
    End Function

    ''' <summary>
    ''' An SMTP sink that writes every message it receives to a file of its own in folder.
    ''' </summary>
    Public Function Smtp(ByVal folder As String, ByVal port As Integer) As Process
        ' The script is written into the same folder the sink later writes messages to. That
        ' folder must therefore already exist, and smtpsink.py ends up beside the mail files.
        Dim script As String = Path.Combine(folder, "smtpsink.py")
        ' The script accepts one connection at a time and greets it with 220. It answers 250 to
        ' EHLO and to any command it does not know, 235 to AUTH, and 221 to QUIT before closing.
        ' After DATA it collects lines up to a lone dot and writes them to mail<n>.eml. Here n
        ' counts accepted connections from 0, so the first message of the first connection is
        ' mail0.eml.
        File.WriteAllText(script, String.Join(vbLf, New String() {
            "import socket, sys, os, itertools",
            "s = socket.socket(); s.setsockopt(socket.SOL_SOCKET, socket.SO_REUSEADDR, 1)",
            "s.bind(('127.0.0.1', int(sys.argv[1]))); s.listen(5)",
            "for n in itertools.count():",
            "    c, _ = s.accept(); f = c.makefile('rwb'); data = []",
            "    f.write(b'220 sink\r\n'); f.flush()",
            "    while True:",
            "        line = f.readline()",
            "        if not line: break",
            "        cmd = line.strip().upper()",
            "        if cmd == b'DATA':",
            "            f.write(b'354 go\r\n'); f.flush()",
            "            while True:",
            "                l = f.readline()",
            "                if l in (b'.\r\n', b'.\n', b''): break",
            "                data.append(l)",
            "            open(os.path.join(sys.argv[2], 'mail%d.eml' % n), 'wb').write(b''.join(data))",
            "            f.write(b'250 ok\r\n')",
            "        elif cmd.startswith(b'EHLO'): f.write(b'250 sink\r\n')",
            "        elif cmd == b'QUIT': f.write(b'221 bye\r\n'); f.flush(); break",
            "        elif cmd.startswith(b'AUTH'): f.write(b'235 ok\r\n')",
            "        else: f.write(b'250 ok\r\n')",
            "        f.flush()",
            "    c.close()"}) & vbLf)
        ' The script reads the port as sys.argv[1] and the output folder as sys.argv[2]. Both
        ' paths are quoted for spaces.
        Return Start("/usr/bin/python3", """" & script & """ " & port & " """ & folder & """", port)
    End Function

    Public Sub [Stop](ByVal server As Process)
        Try
            ' Kill raises InvalidOperationException when the process has already exited. Catching
            ' it lets Stop be called on a server that has ended, or twice. WaitForExit makes sure
            ' the process is gone before the test continues.
            server.Kill()
            server.WaitForExit()
        Catch ex As InvalidOperationException
        End Try
    End Sub

End Module
