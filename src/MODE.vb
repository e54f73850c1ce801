Option Strict Off

Imports System.Data.Odbc
Imports System.IO
Imports System.Net
Module MODE

    Sub Main(ByVal args() As String)
        ' Each call opens its own connection from the first four arguments: server, database, user
        ' and password. args(4) is the account name and args(5) its password.
        Dim run = Function(sql As String) mycmd(args(0), args(1), args(2), args(3), sql)
        ' Any result other than "0" stops here. That includes "1", which mycmd returns when the
        ' connection or the statement fails.
        If run(scan(args(4))) <> "0" Then
            Console.WriteLine(args(4) & " is taken, or the server can't be reached")
            Return
        End If
        ' The insert with reg_date runs first. If the name still scans as "0", the plain insert
        ' without reg_date is tried next.
        run(inser2(args(4), args(5)))
        If run(scan(args(4))) = "0" Then run(inser(args(4), args(5)))
        ' A third scan decides the message. A failed scan also gives "1", so it reads as
        ' registered.
        Console.WriteLine(args(4) & If(run(scan(args(4))) = "0", " is not registered", " is registered"))
    End Sub

    Function mycmd(ByVal ip As String, ByVal data As String, ByVal uid As String, ByVal pwd As String, ByVal cmdstr As String) As String
        Dim result As String
        Dim connectionString As String = "DRIVER={MySQL ODBC 3.51 Driver};SERVER=" & ip & ";DATABASE=" & data & ";UID=" & uid & ";PWD=" & pwd & ";OPTION=3;"
        Dim conn As New OdbcConnection(connectionString)
        Try
            conn.Open()
            Dim command As New OdbcCommand(cmdstr, conn)
            ' With Option Strict Off, the Integer count is implicitly converted to String.
            result = command.ExecuteNonQuery()
        Catch ex As Exception
            ' Every exception, whether from opening or executing, collapses to "1".
            result = 1
        Finally
            conn.Close()
        End Try
        Return result
    End Function

    Function inser(ByVal userid As String, ByVal password As String) As String
        inser = "insert into account (name, password, superpass,VIP,netbar_ip) values ('" & SqlText(userid) & "','" & SqlText(password) & "','MCYS','0','" & SqlText(GetIP()) & "');"
    End Function

    Function inser2(ByVal userid As String, ByVal password As String) As String
        inser2 = "insert into account (name, password, superpass,VIP,netbar_ip, reg_date) values ('" & SqlText(userid) & "','" & SqlText(password) & "','MCYS','0','" & SqlText(GetIP()) & "','" & Date.Now.ToString("s") & "');"
    End Function

    Function scan(ByVal userid As String) As String
        scan = "select * from account where name='" & SqlText(userid) & "';"
    End Function

    Private Function SqlText(ByVal value As String) As String
        If value Is Nothing Then Return ""
        ' Backslashes are doubled first, then quotes, so "O'a\b" becomes "O''a\\b".
        Return value.Replace("\", "\\").Replace("'", "''")
    End Function

    Function GetIP() As String
        Try
            Dim request As HttpWebRequest
            Dim response As HttpWebResponse
            request = WebRequest.Create(New Uri("http://adr.example/"))
            request.Method = "GET"
            response = request.GetResponse
            Using response
                ' The whole response body becomes netbar_ip. Any failure yields "" so the inserts
                ' still run.
                GetIP = (New StreamReader(response.GetResponseStream())).ReadToEnd()
            End Using
        Catch ex As Exception
            GetIP = ""
        End Try
    End Function

End Module
