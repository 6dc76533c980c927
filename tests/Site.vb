' The tests share the settings row, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Talks to the site that stubs/serve runs (PORT, 8080 by default) and to the database that
' src/Web.config names.
Public Module Site
    Public ReadOnly Root As String = FindRoot()
    Public ReadOnly PageUrl As String = "http://127.0.0.1:" & If(Environment.GetEnvironmentVariable("PORT"), "8080") & "/DLInvoiceDetails.aspx"

    Private Function FindRoot() As String
        Dim Dir As String = AppContext.BaseDirectory
        Do Until File.Exists(Path.Combine(Dir, "src", "Web.config"))
            Dir = Path.GetDirectoryName(Dir)
        Loop
        Return Dir
    End Function

    ' Opens the page in a new session, which the sign-in stand-in signs in on the way.
    Public Function GetPage(ByVal Query As String) As String
        Using Client As New HttpClient()
            Return Client.GetStringAsync(PageUrl & Query).Result
        End Using
    End Function

    Private ReadOnly ConnectionString As String = XDocument.Load(Path.Combine(Root, "src", "Web.config"))...<connectionStrings>.<add>.@connectionString

    Public Sub Execute(ByVal Sql As String, ParamArray Values() As Object)
        Using con As New MySqlConnection(ConnectionString)
            con.Open()
            Using cmd As New MySqlCommand(Sql, con)
                For i = 0 To Values.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, Values(i))
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ' Gross 1000, Discount 10, Deduct 5 and Co-Pay % 20 on every item.
    Public Sub AddOPItem(ByVal ModuleNo As String, ByVal ModuleCode As String, ByVal Itemdesc As String, ByVal Copayment As Decimal, ByVal Ptpay As Decimal, ByVal Claim As Decimal, ByVal Ceiling As Decimal)
        Execute("INSERT INTO OPInvoiceItems (ModuleNo, Module, InvDate, Cptcode, Itemdesc, InternalCode, Qty, Gross, Discount, Deduct, Copayper, Copayment, Ptpay, Claim, OPCEILING) " &
                "VALUES (@p0, @p1, '2026-12-01 14:05:00', '99213', @p2, 'INT1', 1, 1000, 10, 5, 20, @p3, @p4, @p5, @p6)", ModuleNo, ModuleCode, Itemdesc, Copayment, Ptpay, Claim, Ceiling)
    End Sub

    Public Sub AddIPItem(ByVal ModuleNo As String, ByVal InternalCodeIP As String, ByVal Claim As Decimal)
        Execute("INSERT INTO IPInvoiceItems (ModuleNo, InvDate, Cptcode, Itemdesc, InternalCodeIP, Qty, Gross, Discount, Deduct, Copayper, Ptpay, Claim) " &
                "VALUES (@p0, '2026-12-02 09:30:00', '99221', 'Room', @p1, 1, 1000, 0, 0, 10, 100, @p2)", ModuleNo, InternalCodeIP, Claim)
    End Sub

    ' The text of each cell of the item table, row by row: the items, then the total row.
    Public Function Rows(ByVal Html As String) As List(Of String())
        Dim Body As String = Html.Substring(Html.IndexOf("</thead>"))
        Body = Body.Substring(0, Body.IndexOf("</table>"))
        Return Body.Split("<tr>").Skip(1).Select(Function(Row) Row.Split(vbLf).Where(Function(Line) Line.StartsWith("<td")).Select(Function(Line) Regex.Replace(Line, "<[^>]+>", "").Trim()).ToArray()).ToList()
    End Function

    Public Function NewModuleNo() As String
        Return Guid.NewGuid().ToString("N")
    End Function
End Module
