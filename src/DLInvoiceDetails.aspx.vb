' Builds read-only invoice line tables for outpatient or inpatient bills and writes them as HTML
' into one page container. On the first request the page checks the session, loads the hospital's
' decimal places into a hidden field, and then uses the Call parameter to pick the outpatient or
' inpatient builder. Both builders read the decimal field for every amount, so it must be set
' before either runs. The outpatient builder can also show a ceiling panel and adjust the
' patient-pay and claim totals against that ceiling. Client messages and panel changes go through
' RunScript.
Imports System.Web
Imports System.Web.Services
Imports System.Web.Script.Services
Imports System.Web.Script.Serialization
Imports System.IO
Imports System.Drawing
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing.Color
Imports Velrarel_Web.ClsGlobal
Imports System.Drawing.Imaging
Imports System.Drawing.ColorTranslator
Imports System.Drawing.Drawing2D
Imports System.Net.Mail
Imports System.Text
Imports System.Globalization
Imports Cylaza.Sysatro.CAS.Core
Imports Cylaza.Sysatro.CAS.Domain

Partial Public Class Insurance_DLInvoiceDetails
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Shared helper that both the first-load session check and each builder's exception logging
    ''' use.
    ''' </summary>
    Dim _genFun As New GenFunction
    ''' <summary>
    ''' All work happens on the first GET only. Postbacks do nothing, so the rendered table lives
    ''' only in the markup sent on that first response.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        If Not IsPostBack Then
            _genFun.CheckSession()

            Dim HospitalSettingsDto As HospitalSettingsDto = New HospitalSettingsDto()
            Dim SettingsBLL As SettingsBLL = New SettingsBLL()
            HospitalSettingsDto = SettingsBLL.GetHospitalSettings()
            ' Later code reads this field through CInt to format every amount, so it must be
            ' filled before either builder runs. For example, a value of 2 turns 1234.5 into
            ' 1,234.50.
            hdnDecimal.Value = HospitalSettingsDto.HospitalDecimal


            ' Only the exact values OPBills and IPBills render a table. Any other value, or no
            ' value, leaves divItemSelection with its markup default. Both builders return a
            ' success flag, but it is not checked here.
            If Request("Call") = "OPBills" Then
                GetOPInvoiceDetails()

            ElseIf Request("Call") = "IPBills" Then

                LoadIPInvoiceDetails()


            End If

            Return
        Else

        End If
    End Sub

    ''' <summary>
    ''' Renders the outpatient invoice lines for the ModuleNo and Module query values. It returns
    ''' True once the markup is assigned, and False after any exception, which is logged and
    ''' reported to the client. When Module is OPC, it also fills the ceiling label and may replace
    ''' the patient-pay and claim totals with values adjusted against the ceiling.
    ''' </summary>
    Private Function GetOPInvoiceDetails() As Boolean
        Dim DiagnobllObj As DiagnoLinkBLL = New DiagnoLinkBLL
        Dim dtInvoices As DataTable = New DataTable
        Dim HospitalSettingsDto As HospitalSettingsDto
        Dim sbOPInvoices As StringBuilder = New StringBuilder()
        Dim ModuleCode As String
        Dim Ceil, TotCopay As Decimal
        Dim NewClaim, Diff, copay As Decimal
        Dim deduct As Decimal
        Dim drInvoices As DataRow
        Dim slno As Integer
        Dim SerialNo As Integer = 0
        Dim Success As Boolean
        Dim ModuleNo As String
        Dim PatPay As Decimal
        slno = 0
        HospitalSettingsDto = New HospitalSettingsDto
        Dim TOtptpay, Totclaim As Decimal
        Dim H As Integer
        Try
            ModuleNo = Request.QueryString("ModuleNo")
            ModuleCode = Request.QueryString("Module")
            dtInvoices = DiagnobllObj.GetOPInvoices(ModuleNo, ModuleCode)
            ' The exzero parameter must be present. Without it, ToString throws and the Catch
            ' block reports the load failure. When it is Y, the table is replaced by a filtered
            ' copy with only rows whose Claim is positive, so the rows and the totals below both
            ' leave out zero or negative claims.
            If Request("exzero").ToString = "Y" Then

                dtInvoices.DefaultView.RowFilter = "Claim > 0 "
                dtInvoices = dtInvoices.DefaultView.ToTable
            Else

            End If

            ' The ceiling panel applies to the OPC module only. The script is wrapped in a
            ' document-ready handler so the div exists before it is shown.
            If ModuleCode = "OPC" Then
                If dtInvoices.Rows.Count > 0 Then
                    RunScript("$('#DivCeil').css('display','block');", True)
                    ' The label shows the largest OPCEILING across all rows. For example, ceilings
                    ' of 100, 250 and 0 display 250, formatted to the hospital's decimals.
                    Ceil = Val(dtInvoices.Compute("max(OPCEILING)", ""))
                    If Ceil <> 0 Then
                        lblCeil.InnerText = FormatNumber(Ceil, CInt(hdnDecimal.Value))
                    Else
                        lblCeil.InnerText = FormatNumber("0.00", CInt(hdnDecimal.Value))
                    End If
                Else
                    lblCeil.InnerText = FormatNumber("0.00", CInt(hdnDecimal.Value))
                End If
            End If
            ' The header defines twelve columns. The "No Results Found" row spans all twelve, and
            ' the total row assumes the first six are non-amount columns.
            sbOPInvoices.AppendLine("<table id='tblOPInvoiceDetails' style='margin-top:-10px; ' width='100%' border='0' cellspacing='0' cellpadding='0' class='CommonTable'>")
            sbOPInvoices.AppendLine("<thead>")
            sbOPInvoices.AppendLine("<tr>")
            sbOPInvoices.AppendLine("<th style='width:3%'>Sl#</th> ")
            sbOPInvoices.AppendLine("<th style='width:11%'>Bill Date</th>")
            sbOPInvoices.AppendLine("<th  style='width:11%'>CPT / CDT / Drug Code</th>")
            sbOPInvoices.AppendLine("<th style='width:10%;white-space: pre-wrap;'>Item Name</th>")
            sbOPInvoices.AppendLine("<th style='width:8%';padding-left:10px;>Internal Code</th>")
            sbOPInvoices.AppendLine("<th style='width:6%;padding-left:10px;' align='left'>Unit</th>")
            sbOPInvoices.AppendLine("<th style='width:6%;padding-left:10px;text-align:right;'>Gross Amount</th>")
            sbOPInvoices.AppendLine("<th style='width:6%;padding-left:5px;text-align:right;'>Discount Amount</th>")
            sbOPInvoices.AppendLine("<th style='width:7%;padding-left:5px;text-align:right;'>Deductable</th>")
            sbOPInvoices.AppendLine("<th style='width:5%;padding-left:5px;text-align:right;'>Co-Pay %</th>")
            sbOPInvoices.AppendLine("<th style='width:7%;padding-left:5px;text-align:right;'>Patient Pay</th>")
            sbOPInvoices.AppendLine("<th style='width:6%;padding-left:5px;text-align:right;'>Claim Amount</th>")
            sbOPInvoices.AppendLine("</tr>")


            sbOPInvoices.AppendLine("</thead>")
            If dtInvoices.Rows.Count > 0 Then
                SerialNo = 1
                H = 0
                ' H counts up once per iteration in step with the For Each loop, so Rows(H) is
                ' always the same row as drInvoices.
                For Each drInvoices In dtInvoices.Rows
                    If ModuleCode = "OPC" Then
                        Ceil = CType(dtInvoices.Rows(H)("OPCEILING"), Decimal)
                        ' The summed co-payment covers the whole table, so it has the same value
                        ' on every iteration. Only Ceil and copay change from row to row.
                        TotCopay = Val(dtInvoices.Compute("sum(Copayment)", ""))
                        copay = CType(dtInvoices.Rows(H)("Copayment"), Decimal)

                        ' The adjustment applies only when the table's total co-payment is above
                        ' this row's own ceiling.
                        If TotCopay > Ceil Then


                            If copay > Ceil And copay <> 0 Then
                                slno = 1
                                ' Diff is how far this row's co-payment goes over the ceiling.
                                ' With a copay of 120 and a ceiling of 100, Diff is 20, so PatPay
                                ' is this row's Ptpay minus 20 and NewClaim is its Claim plus 20.
                                Diff = copay - Ceil
                                PatPay = CType(FormatNumber(CDbl(drInvoices("Ptpay")), CInt(hdnDecimal.Value), , , ) - Diff, Decimal)
                                NewClaim = CType(FormatNumber(CDbl(drInvoices("Claim")), CInt(hdnDecimal.Value), , , ) + Diff, Decimal)

                            Else

                                slno = 0
                            End If

                            ' The whole-table excess moves from patient pay to claim. For example,
                            ' with TotCopay 150 and Ceil 100, deduct is 50. If Ptpay sums to 400
                            ' and Claim sums to 600, the totals become 350 and 650. Each
                            ' qualifying row overwrites these values, so the last row that meets
                            ' the condition decides what the total row shows.
                            deduct = TotCopay - Ceil
                            TOtptpay = CType(FormatNumber(Val(dtInvoices.Compute("sum(Ptpay)", "")), CInt(hdnDecimal.Value), , , ) - deduct, Decimal)
                            Totclaim = CType(FormatNumber(Val(dtInvoices.Compute("sum(Claim)", "")), CInt(hdnDecimal.Value), , , ) + deduct, Decimal)
                        End If

                    End If
                    sbOPInvoices.AppendLine("<tbody>")
                    sbOPInvoices.AppendLine("<tr>")


                    ' The serial number counts rendered rows from 1. It advances after every row,
                    ' because this builder never skips a row inside the loop.
                    sbOPInvoices.AppendLine("<td style='width:3%;' class='content'><label id='slindx'>" & SerialNo & "</label>")
                    ' The date uses the invariant culture: day/month/year with a 12-hour clock and
                    ' AM/PM. Its output does not depend on the server's regional settings.
                    sbOPInvoices.AppendLine("<td style='width:11%;' class='content'>" & CDate(drInvoices("InvDate")).ToString("dd/MM/yyyy hh:mm:ss tt", CultureInfo.InvariantCulture) & "</td>")
                    ' Text columns are HTML-encoded because they are inserted straight into
                    ' InnerHtml. Amounts and dates come from numeric or date conversions, so they
                    ' are not encoded.
                    sbOPInvoices.AppendLine("<td style='width:11%;' class='content'>" & HttpUtility.HtmlEncode(Convert.ToString(drInvoices("Cptcode"))) & "</td>")
                    sbOPInvoices.AppendLine("<td style='width:10%;text-align:left;padding-left:10px;white-space: pre-wrap;' class='content'>" & HttpUtility.HtmlEncode(Convert.ToString(drInvoices("Itemdesc"))) & "</td>")
                    sbOPInvoices.AppendLine("<td style='width:8%;text-align:left;padding-left:10px;;' class='content'>" & HttpUtility.HtmlEncode(Convert.ToString(drInvoices("InternalCode"))) & "</td>")
                    sbOPInvoices.AppendLine("<td style='width:6%;text-align:left;padding-left:10px;' class='content'>" & HttpUtility.HtmlEncode(Convert.ToString(drInvoices("Qty"))) & "</td>")
                    ' Each amount cell is rendered straight from the row's stored value. The
                    ' ceiling adjustment above changes only the total row, never these cells.
                    sbOPInvoices.AppendLine("<td style='width:6%;padding-left:10px;text-align:right;' class='content'>" & FormatNumber(CDbl(drInvoices("Gross")), CInt(hdnDecimal.Value), , , ) & "</td>")
                    sbOPInvoices.AppendLine("<td style='width:6%;padding-left:5px;text-align:right;'class='content'>" & FormatNumber(CDbl(drInvoices("Discount")), CInt(hdnDecimal.Value), , , ) & "</td>")
                    sbOPInvoices.AppendLine("<td style='width:7%;padding-left:5px;text-align:right;' class='content'>" & FormatNumber(CDbl(drInvoices("Deduct")), CInt(hdnDecimal.Value), , , ) & "</td>")
                    sbOPInvoices.AppendLine("<td style='width:5%;padding-left:5px;text-align:right;' class='content'>" & FormatNumber(CDbl(drInvoices("Copayper")), CInt(hdnDecimal.Value), , , ) & "</td>")
                    sbOPInvoices.AppendLine("<td style='width:7%;padding-left:5px;text-align:right;' class='content'>" & FormatNumber(CDbl(drInvoices("Ptpay")), CInt(hdnDecimal.Value), , , ) & "</td>")
                    sbOPInvoices.AppendLine("<td style='width:6%;padding-left:5px;text-align:right;' class='content'>" & FormatNumber(CDbl(drInvoices("Claim")), CInt(hdnDecimal.Value), , , ) & "</td>")
                    sbOPInvoices.AppendLine("</tr>")
                    SerialNo = SerialNo + 1
                    H = H + 1
                Next
                ' The label cell spans the six non-amount columns, so the totals line up under
                ' Gross through Claim.
                sbOPInvoices.AppendLine("<tr>")
                sbOPInvoices.AppendLine("<td style='font-weight:bold;text-align:right;' colspan='6'>Total</td>")
                ' Totals are computed over the same table the loop rendered. This includes the
                ' Claim > 0 filter when exzero is Y.
                sbOPInvoices.AppendLine("<td style='width:5%;padding-left:10px;text-align:right;font-weight:bold;' class='content'>" & FormatNumber(Val(dtInvoices.Compute("sum(Gross)", "")), CInt(hdnDecimal.Value), , , ) & "</td>")
                sbOPInvoices.AppendLine("<td style='width:6%;padding-left:10px;text-align:right;font-weight:bold;' class='content'>" & FormatNumber(Val(dtInvoices.Compute("sum(Discount)", "")), CInt(hdnDecimal.Value), , , ) & "</td>")
                sbOPInvoices.AppendLine("<td style='width:7%;padding-left:10px;text-align:right;font-weight:bold;' class='content'>" & FormatNumber(Val(dtInvoices.Compute("sum(Deduct)", "")), CInt(hdnDecimal.Value), , , ) & "</td>")
                ' This cell is the plain sum of the per-row co-pay percentages, not an average.
                sbOPInvoices.AppendLine("<td style='width:5%;padding-left:10px;text-align:right;font-weight:bold;' class='content'>" & FormatNumber(Val(dtInvoices.Compute("sum(Copayper)", "")), CInt(hdnDecimal.Value), , , ) & "</td>")
                ' Ceil here holds the OPCEILING of the last row read in the loop, not the maximum
                ' computed for the label. The adjusted totals are chosen only when that last value
                ' is nonzero and the summed co-pay exceeds it; otherwise the plain sums are shown.
                If ModuleCode = "OPC" And Ceil <> 0 And TotCopay > Ceil Then

                    sbOPInvoices.AppendLine("<td style='width:7%;padding-left:10px;text-align:right;font-weight:bold;' class='content'>" & FormatNumber(Convert.ToDouble(TOtptpay), CInt(hdnDecimal.Value), , , ) & "</td>")
                    sbOPInvoices.AppendLine("<td style='width:6%;padding-left:10px;text-align:right;font-weight:bold;' class='content'>" & FormatNumber(Convert.ToDouble(Totclaim), CInt(hdnDecimal.Value), , , ) & "</td>")
                Else
                    ' Unadjusted sums are shown for non-OPC modules and for OPC when the last
                    ' row's ceiling is zero or is not exceeded.
                    sbOPInvoices.AppendLine("<td style='width:7%;padding-left:10px;text-align:right;font-weight:bold;' class='content'>" & FormatNumber(Val(dtInvoices.Compute("sum(Ptpay)", "")), CInt(hdnDecimal.Value), , , ) & "</td>")
                    sbOPInvoices.AppendLine("<td style='width:6%;padding-left:10px;text-align:right;font-weight:bold;' class='content'>" & FormatNumber(Val(dtInvoices.Compute("sum(Claim)", "")), CInt(hdnDecimal.Value), , , ) & "</td>")
                End If

                sbOPInvoices.AppendLine("</tr>")
            Else
                sbOPInvoices.AppendLine("<tr>")
                ' This row replaces both the line rows and the total row when the table is empty,
                ' including when exzero filtered out every row.
                sbOPInvoices.AppendLine("<td colspan='12' style='text-align:center;'>No Results Found..</td>")
                sbOPInvoices.AppendLine("</tr>")
            End If

            sbOPInvoices.AppendLine("</tbody>")
            sbOPInvoices.AppendLine("</table>")
            ' The built markup replaces the container's content in one assignment. If an exception
            ' occurs earlier, the container is never set from this method.
            divItemSelection.InnerHtml = sbOPInvoices.ToString

            Success = True


        Catch ex As Exception
            ' Logs the method name, the message and the raw URL, then shows a client-side error
            ' dialog. The partly built table is dropped.
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodInfo.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
            RunScript("ShowError('Error','Failed to load results');", False)
            Success = False
        End Try

        Return Success

    End Function
    ''' <summary>
    ''' Renders the inpatient invoice lines for ModuleNo. It applies no exzero filter and no ceiling
    ''' logic. It returns True once the markup is assigned, and False after a logged and reported
    ''' exception.
    ''' </summary>
    Private Function LoadIPInvoiceDetails() As Boolean
        Dim DiagnobllObj As DiagnoLinkBLL = New DiagnoLinkBLL
        Dim dtInvoices As DataTable = New DataTable
        Dim sbIPInvoices As StringBuilder = New StringBuilder()
        Dim drInvoices As DataRow
        Dim ModuleNo As String
        Dim SerialNo As Integer = 0
        Dim Success As Boolean
        Dim InvDate As Date
        Try
            ModuleNo = Request.QueryString("ModuleNo")
            ' Only ModuleNo is passed to the inpatient query. The Module query value plays no part
            ' in this path.
            dtInvoices = DiagnobllObj.LoadIPInvoices(ModuleNo)


            sbIPInvoices.AppendLine("<table id='tblIPInvoiceDetails' width='100%' border='0' cellspacing='1' cellpadding='4' class='CommonTable'>")
            sbIPInvoices.AppendLine("<thead>")
            sbIPInvoices.AppendLine("<tr>")
            sbIPInvoices.AppendLine("<th style='width:3%' align='left'>Sl#</th> ")
            sbIPInvoices.AppendLine("<th style='width:8%' align='left'>Bill Date</th>")
            sbIPInvoices.AppendLine("<th  style='width:8%' align='left'>CPT Code/Drug Code</th>")
            sbIPInvoices.AppendLine("<th style='width:7%; white-space: pre-wrap;' align='left'>Item Name</th>")
            sbIPInvoices.AppendLine("<th style='width:7%' align='left'>Internal Code</th>")
            sbIPInvoices.AppendLine("<th style='width:5%' align='left'>Unit</th>")
            sbIPInvoices.AppendLine("<th style='width:5%;text-align:right;' align='right'>Gross Amount</th>")
            sbIPInvoices.AppendLine("<th style='width:6%;text-align:right;' align='right'>Discount Amount</th>")
            sbIPInvoices.AppendLine("<th style='width:7%;text-align:right;' align='right'>Deductable</th>")
            sbIPInvoices.AppendLine("<th style='width:5%;text-align:right;' align='right'>Co-Pay %</th>")
            sbIPInvoices.AppendLine("<th style='width:7%;text-align:right;' align='right'>Patient Pay</th>")
            sbIPInvoices.AppendLine("<th style='width:6%;text-align:right;' align='right'>Claim Amount</th>")

            sbIPInvoices.AppendLine("</tr>")
            sbIPInvoices.AppendLine("</thead>")
            ' An empty result skips the loop and the total row and shows the "No Results Found"
            ' row instead.
            If dtInvoices.Rows.Count > 0 Then
                SerialNo = 1
                For Each drInvoices In dtInvoices.Rows
                    ' The date is converted before the claim check, so an invalid InvDate raises
                    ' an exception even on a row that would be hidden.
                    InvDate = CDate(drInvoices("InvDate"))

                    ' A row is listed only if its claim, rounded to the hospital's decimals, is
                    ' above zero. With two decimals a claim of 0.004 becomes 0.00 and the row is
                    ' hidden. SerialNo advances only for listed rows, so serial numbers stay
                    ' consecutive.
                    If CType(FormatNumber(CDbl(drInvoices("Claim")), CInt(hdnDecimal.Value), , , ), Double) > 0 Then


                        sbIPInvoices.AppendLine("<tbody>")
                        sbIPInvoices.AppendLine("<tr>")


                        ' Rows hidden by the claim check leave no gap in the numbering. Visible
                        ' rows are numbered 1, 2, 3 in order.
                        sbIPInvoices.AppendLine("<td style='width:3%' class='content'><label id='slindx'>" & SerialNo & "</label>")
                        sbIPInvoices.AppendLine("<td style='width:8%' class='content'>" & InvDate.ToString("dd/MM/yyyy hh:mm:ss tt", CultureInfo.InvariantCulture) & "</td>")

                        sbIPInvoices.AppendLine("<td style='width:8%' class='content'>" & HttpUtility.HtmlEncode(Convert.ToString(drInvoices("Cptcode"))) & "</td>")
                        sbIPInvoices.AppendLine("<td style='width:7%;white-space: pre-wrap;' class='content'>" & HttpUtility.HtmlEncode(Convert.ToString(drInvoices("Itemdesc"))) & "</td>")
                        ' The inpatient internal code is always shown with a "Dr. " prefix placed
                        ' before the encoded value.
                        sbIPInvoices.AppendLine("<td style='width:7%' class='content'>" & "Dr. " & HttpUtility.HtmlEncode(Convert.ToString(drInvoices("InternalCodeIP"))) & "</td>")
                        ' Unlike the outpatient table, the Unit column here is right-aligned.
                        sbIPInvoices.AppendLine("<td style='width:5%;padding-left:10px;text-align:right;' class='content'>" & HttpUtility.HtmlEncode(Convert.ToString(drInvoices("Qty"))) & "</td>")
                        sbIPInvoices.AppendLine("<td style='width:5%;padding-left:10px;text-align:right;' class='content'>" & FormatNumber(CDbl(drInvoices("Gross")), CInt(hdnDecimal.Value), , , ) & "</td>")
                        sbIPInvoices.AppendLine("<td style='width:6%;padding-left:10px;text-align:right;' class='content'>" & FormatNumber(CDbl(drInvoices("Discount")), CInt(hdnDecimal.Value), , , ) & "</td>")
                        sbIPInvoices.AppendLine("<td style='width:7%;padding-left:10px;text-align:right;' class='content'>" & FormatNumber(CDbl(drInvoices("Deduct")), CInt(hdnDecimal.Value), , , ) & "</td>")
                        sbIPInvoices.AppendLine("<td style='width:5%;padding-left:10px;text-align:right;' class='content'>" & FormatNumber(CDbl(drInvoices("Copayper")), CInt(hdnDecimal.Value), , , ) & "</td>")
                        sbIPInvoices.AppendLine("<td style='width:7%;padding-left:10px;text-align:right;' class='content'>" & FormatNumber(CDbl(drInvoices("Ptpay")), CInt(hdnDecimal.Value), , , ) & "</td>")
                        sbIPInvoices.AppendLine("<td style='width:6%;padding-left:10px;text-align:right;' class='content'>" & FormatNumber(CDbl(drInvoices("Claim")), CInt(hdnDecimal.Value), , , ) & "</td>")

                        sbIPInvoices.AppendLine("</tr>")
                        SerialNo = SerialNo + 1
                    End If
                Next
                ' The totals are computed over every row LoadIPInvoices returned, including rows
                ' the claim check kept out of the listing. For example, a hidden row with Gross 10
                ' still adds 10 to the Gross total.
                sbIPInvoices.AppendLine("<tr>")
                sbIPInvoices.AppendLine("<td style='font-weight:bold;text-align:right;' colspan='6'>Total</td>")
                sbIPInvoices.AppendLine("<td style='width:5%;padding-left:10px;text-align:right;font-weight:bold;' class='content'>" & FormatNumber(Val(dtInvoices.Compute("sum(Gross)", "")), CInt(hdnDecimal.Value), , , ) & "</td>")
                sbIPInvoices.AppendLine("<td style='width:6%;padding-left:10px;text-align:right;font-weight:bold;' class='content'>" & FormatNumber(Val(dtInvoices.Compute("sum(Discount)", "")), CInt(hdnDecimal.Value), , , ) & "</td>")
                sbIPInvoices.AppendLine("<td style='width:7%;padding-left:10px;text-align:right;font-weight:bold;' class='content'>" & FormatNumber(Val(dtInvoices.Compute("sum(Deduct)", "")), CInt(hdnDecimal.Value), , , ) & "</td>")
                sbIPInvoices.AppendLine("<td style='width:5%;padding-left:10px;text-align:right;font-weight:bold;' class='content'>" & FormatNumber(Val(dtInvoices.Compute("sum(Copayper)", "")), CInt(hdnDecimal.Value), , , ) & "</td>")
                ' Patient pay and claim are plain sums here. The ceiling adjustment applies only
                ' to outpatient OPC bills.
                sbIPInvoices.AppendLine("<td style='width:7%;padding-left:10px;text-align:right;font-weight:bold;' class='content'>" & FormatNumber(Val(dtInvoices.Compute("sum(Ptpay)", "")), CInt(hdnDecimal.Value), , , ) & "</td>")
                sbIPInvoices.AppendLine("<td style='width:6%;padding-left:10px;text-align:right;font-weight:bold;' class='content'>" & FormatNumber(Val(dtInvoices.Compute("sum(Claim)", "")), CInt(hdnDecimal.Value), , , ) & "</td>")

                sbIPInvoices.AppendLine("</tr>")
            Else
                sbIPInvoices.AppendLine("<tr>")
                sbIPInvoices.AppendLine("<td colspan='12' style='text-align:center;'>No Results Found..</td>")
                sbIPInvoices.AppendLine("</tr>")
            End If

            sbIPInvoices.AppendLine("</tbody>")
            sbIPInvoices.AppendLine("</table>")
            divItemSelection.InnerHtml = sbIPInvoices.ToString

            Success = True


        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodInfo.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
            RunScript("ShowError('Error','Failed to load results');", False)
            Success = False
        End Try

        Return Success
    End Function

    ''' <summary>
    ''' Registers a client script for the current response. With addScriptTag set, the script is
    ''' wrapped in a jQuery document-ready handler so it runs after the page's elements exist. The
    ''' library call adds the script tags itself.
    ''' </summary>
    Private Sub RunScript(ByVal Script As String, Optional ByVal addScriptTag As Boolean = False)

        If addScriptTag Then
            Script = "$(document).ready(function() {   " & Script & "});"
        End If
        ' The key combines a time stamp to the second with a random number, so several scripts
        ' registered in one request get different keys and none replaces another.
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), DateTime.Now.ToString("yyyyMMddHHmmss") & Rnd(1500), Script, True)
    End Sub
End Class
