Namespace Cylaza.Sysatro.CAS.Core
    ''' <summary>
    ''' Reads a claim's invoice items into a DataTable, one query and connection per call, through
    ''' the shared GetInvoices.
    ''' </summary>
    Public Class DiagnoLinkBLL
        ' The OP invoice items of one claim and module, in the order they were billed.
        Public Function GetOPInvoices(ByVal ModuleNo As String, ByVal ModuleCode As String) As DataTable
            ' Unlike the IP query, this one also returns Copayment and OPCEILING and also filters
            ' on the module code.
            Return GetInvoices("SELECT InvDate, Cptcode, Itemdesc, InternalCode, Qty, Gross, Discount, Deduct, Copayper, Copayment, Ptpay, Claim, OPCEILING " &
                               "FROM OPInvoiceItems WHERE ModuleNo = @ModuleNo AND Module = @Module ORDER BY Id", ModuleNo, ModuleCode)
        End Function

        ' The IP invoice items of one claim, in the order they were billed.
        Public Function LoadIPInvoices(ByVal ModuleNo As String) As DataTable
            ' The IP query names no @Module, so the Nothing passed for it is never read.
            Return GetInvoices("SELECT InvDate, Cptcode, Itemdesc, InternalCodeIP, Qty, Gross, Discount, Deduct, Copayper, Ptpay, Claim " &
                               "FROM IPInvoiceItems WHERE ModuleNo = @ModuleNo ORDER BY Id", ModuleNo, Nothing)
        End Function

        ''' <summary>
        ''' Runs the given SELECT on a new connection from CASConnection. The adapter opens and
        ''' closes that connection itself, and a claim with no matching items gives a table with no
        ''' rows.
        ''' </summary>
        Private Function GetInvoices(ByVal Sql As String, ByVal ModuleNo As String, ByVal ModuleCode As String) As DataTable
            Dim dtInvoices As New DataTable
            Using con As New MySqlConnection(ConfigurationManager.ConnectionStrings("CASConnection").ConnectionString)
                Using da As New MySqlDataAdapter(Sql, con)
                    da.SelectCommand.Parameters.AddWithValue("@ModuleNo", ModuleNo)
                    da.SelectCommand.Parameters.AddWithValue("@Module", ModuleCode)
                    da.Fill(dtInvoices)
                End Using
            End Using
            Return dtInvoices
        End Function
    End Class
End Namespace
