''' <summary>
''' DalroLio's example: mails the mobile sales report for a date range to each sales user with
''' order lines in it, through the SQL Server named by the appSetting "SalesConnection".
''' Usage: SalesReportMail.exe from-date to-date [docket id], dates as yyyy-MM-dd.
''' </summary>
Module SalesReportMail
    Sub Main(ByVal args() As String)
        Dim cComm As New DalroLio.DalroLio
        Dim cn As New System.Data.SqlClient.SqlConnection(System.Configuration.ConfigurationManager.AppSettings("SalesConnection"))
        Dim dFrom As Date = Date.ParseExact(args(0), "yyyy-MM-dd", Nothing)
        Dim dTo As Date = Date.ParseExact(args(1), "yyyy-MM-dd", Nothing)
        Dim bSent As Boolean = cComm.fSendPDASalesEmails(cn, dFrom, dTo, If(args.Length > 2, args(2), Nothing))
        Console.WriteLine("Sales report mails " & If(bSent, "sent", "not sent") & " for " & args(0) & " to " & args(1))
        If Not bSent Then Environment.ExitCode = 1
    End Sub
End Module
