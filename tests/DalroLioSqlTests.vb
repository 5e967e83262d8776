Imports System.Data.SqlClient
Imports System.Diagnostics

''' <summary>
''' DalroLio's SQL Server and mail jobs, against the SQL Server stand-in (on a fresh copy of its
''' sample data) and a local SMTP server whose printout of each mail the tests read.
''' </summary>
<TestFixture>
Public Class DalroLioSqlTests
    ''' <summary>
    ''' Goes four folders up from the test binary's folder and keeps the trailing separator, so the
    ''' paths below can be appended directly; this holds only while the binary sits exactly four
    ''' levels under the repository root.
    ''' </summary>
    Shared ReadOnly sRepo As String = Path.GetFullPath(AppDomain.CurrentDomain.BaseDirectory & "../../../../")
    ReadOnly cComm As New DalroLio.DalroLio
    ''' <summary>
    ''' A new folder name for each fixture instance, so each run gets its own copy of the database
    ''' and its own mail log.
    ''' </summary>
    ReadOnly sWork As String = Path.Combine(Path.GetTempPath(), "DalroLioSql" & Guid.NewGuid().ToString("N"))
    ReadOnly servers As New List(Of Process)
    Dim cn As SqlConnection

    Private Sub Start(ByVal command As String, ByVal port As Integer)
        ' exec makes bash replace itself with the command, so the Process kept here is the server
        ' itself and Kill in the teardown stops it, not just a wrapping shell.
        servers.Add(Process.Start(New ProcessStartInfo("bash", "-c 'exec " & command & "'") With {.UseShellExecute = False}))
        ' Polls the port up to 50 times, 200 ms apart. If it never opens, Start still returns
        ' after about ten seconds, and the failure shows in the first test that connects.
        For i As Integer = 1 To 50
            Try
                Using c As New Net.Sockets.TcpClient("127.0.0.1", port)
                    Exit Sub
                End Using
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(200)
            End Try
        Next
    End Sub

    <OneTimeSetUp>
    Public Sub StartTheServers()
        Directory.CreateDirectory(sWork)
        ' WaitForExit makes sqlite3 finish loading the schema and sample data before the server is
        ' started on that file.
        Process.Start("bash", "-c 'sqlite3 " & sWork & "/standin.db < " & sRepo & "stubs/SqlServer/Schema.sql'").WaitForExit()
        Start("mono " & sRepo & "stubs/SqlServer/bin/Debug/net48/SqlServerStandIn.exe 14331 " & sWork & "/standin.db", 14331)
        Start("bash " & sRepo & "stubs/smtp.sh > " & sWork & "/mail.log", 25)
        ' One connection shared by every test in the fixture; the port after the comma must match
        ' the one the server was started on.
        cn = New SqlConnection("Data Source=localhost,14331;Initial Catalog=StandIn;User ID=sa;Password=standin")
    End Sub

    <OneTimeTearDown>
    Public Sub StopTheServers()
        ' Empties the SqlClient pool first, so no pooled connection is left pointing at a server
        ' that is about to be killed.
        SqlConnection.ClearAllPools()
        For Each p As Process In servers
            p.Kill()
        Next
    End Sub

    ''' <summary>Each mail the SMTP server printed: its To address and its decoded body.</summary>
    Private Function Mails() As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)
        For Each m As String In File.ReadAllText(sWork & "/mail.log").Split({"---------- MESSAGE FOLLOWS ----------"}, StringSplitOptions.RemoveEmptyEntries)
            ' Headers and body split at the first blank line; a later mail to the same To address
            ' overwrites an earlier one in the result.
            Dim parts() As String = m.Split({vbLf & vbLf}, 2, StringSplitOptions.None)
            Dim sTo As String = Text.RegularExpressions.Regex.Match(parts(0), "^To: (.*)$", Text.RegularExpressions.RegexOptions.Multiline).Groups(1).Value
            Dim sBody As String = parts(1).Replace("------------ END MESSAGE ------------", "").Trim()
            ' Base64 bodies arrive wrapped over several lines, so line feeds are removed before
            ' decoding.
            If parts(0).Contains("Content-Transfer-Encoding: base64") Then sBody = Text.Encoding.UTF8.GetString(Convert.FromBase64String(sBody.Replace(vbLf, "")))
            result(sTo) = sBody
        Next
        Return result
    End Function

    <Test>
    Public Sub ExADONET_FillsTheNamedTable()
        Dim ds As DataSet = cComm.fExADONET("SELECT TOP 2 PDA_ID, Sales_User_Name FROM dbo.tVALBERO_PDA_Mobile_Sales_Users ORDER BY PDA_ID DESC", cn, "tUsers")
        Assert.That(ds.Tables("tUsers").Rows.Cast(Of DataRow).Select(Function(r) r("Sales_User_Name")), [Is].EqualTo({"Carol", "Bob"}))
    End Sub

    <Test>
    Public Sub ExecSQLCommand_GivesTrueOrTheErrorText()
        Dim cmd As New SqlCommand With {.Connection = cn}
        ' fExecSQLCommand returns the string True on success and the error text on failure; the
        ' second case expects SQLite's wording, which the server passes through.
        Assert.That(cComm.fExecSQLCommand("UPDATE tItems SET ItemName = 'Claw Hammer' WHERE ItemNumber = 'HW100'", cmd), [Is].EqualTo("True"))
        Assert.That(cComm.fExADONET("SELECT ItemName FROM tItems WHERE ItemNumber = 'HW100'", cn, "t").Tables("t").Rows(0)(0), [Is].EqualTo("Claw Hammer"))
        Assert.That(cComm.fExecSQLCommand("UPDATE tNoSuchTable SET x = 1", cmd), Does.Contain("no such table: tNoSuchTable"))
        cn.Close()
    End Sub

    <Test>
    Public Sub NewHeaderKey_StartsAtTheTillAndCountsOn()
        Assert.That(cComm.fGetNewHeaderKey("C1", "S1", Today, "", "007", cn, Nothing), [Is].EqualTo("00700000000"))
        Dim cmd As New SqlCommand With {.Connection = cn}
        Assert.That(cComm.fExecSQLCommand("INSERT INTO tTransHeader VALUES ('C1', 'S1', '2026-03-01 00:00:00', '00700000041', '007')", cmd), [Is].EqualTo("True"))
        ' Worked case: with 00700000041 on file for C1/S1, the next key is that number plus one,
        ' still 11 characters. Store S2 has no header, so it starts again from the till prefix and
        ' eight zeros.
        Assert.That(cComm.fGetNewHeaderKey("C1", "S1", Today, "", "007", cn, Nothing), [Is].EqualTo("00700000042"))
        Assert.That(cComm.fGetNewHeaderKey("C1", "S2", Today, "", "007", cn, Nothing), [Is].EqualTo("00700000000"))
    End Sub

    <Test>
    Public Sub SendPDASalesEmails_MailsEachUserWithSalesInTheRange()
        ' The en-AU culture gives the $ sign and the two decimals that the totals below are
        ' matched against.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-AU")
        Using d As New Dialogs()
            cComm.fSendPDASalesEmails(cn, #3/1/2026#, #3/31/2026#, Nothing)
            Assert.That(d.Seen, [Is].Empty)
        End Using
        Dim m = Mails()
        Assert.That(m.Keys, [Is].EquivalentTo({"alice@shop.example", "bob@shop.example"}))
        Assert.That(m("alice@shop.example"), Does.Contain("Sales Person Alice").And.Contain("Docket# SO1").And.Contain("Docket# SO2").And.Not.Contain("SO4"))
        Assert.That(m("alice@shop.example"), Does.Contain("Stock=>GD300</td><td style=""border: medium groove #000000;""> PriceEx=>$5.50</td>"))
        Assert.That(m("alice@shop.example"), Does.Contain("** Total Sales Value =>$33.00 -- Total Qty =>6.00**"))
        Assert.That(m("bob@shop.example"), Does.Contain("** Total Sales Value =>$10.00 -- Total Qty =>5.00**"))
        ' fSendPDASalesEmails must leave the shared connection closed when it returns.
        Assert.That(cn.State, [Is].EqualTo(ConnectionState.Closed))
    End Sub
End Class
