' Builds a printable purchase order as one HTML string from the values currently held in the
' form's controls and its line-item table. The only database read is a lookup of the branch row by
' the branch code on the form. Everything else comes from text boxes, a date picker and the
' class-level dtTable. Markup is appended to one StringBuilder in a fixed order: style block,
' company name, title, a header table of document, vendor and remarks fields, the item grid with
' totals and summary rows, then a signature footer, all nested in one bordered outer cell. The
' sales-tax total on the form decides whether two tax columns exist, and the header, every item
' row, the totals row and each summary row check it separately, so those checks must agree for the
' columns to line up.
Partial Public Class POUpdtPOR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the finished markup as a String. It reads form state at call time, so the controls
    ''' and dtTable must already hold the order being printed.
    ''' </summary>
    Private Function ConvertToHtmlFileTAX(ByVal MShowImage As Integer) As String
        Dim bname As String = ""
        Dim baddress As String = ""
        Dim bCity As String = ""
        Dim bphone As String = ""
        Dim MTaxRegNo As String = ""
        ' Val turns the branch code text into a number before it is joined into the SQL. So '12'
        ' gives brancode=12, text with a leading number such as '12a' also gives 12, and text with
        ' no leading digits gives 0.
        MQuery = "Select * from adbranches where brancode=" & Val(brancode.Text) & " "
        ' getdata is handed the company connection settings kept outside this method, and only the
        ' first row of its result is read below.
        Dim DTable As DataTable = getdata(dsnCompType, dsnCompStr, MQuery)
        ' With no matching branch, the five values keep the empty-string defaults set above.
        If DTable.Rows.Count > 0 Then
            ' Each field goes through IIf so that a database null becomes an empty string before
            ' Trim; IIf evaluates both branches, which does no harm here because reading the raw
            ' field does not fail on null.
            bname = Trim(IIf(IsDBNull(DTable.Rows(0)("brandesc")), "", DTable.Rows(0)("brandesc")))
            baddress = Trim(IIf(IsDBNull(DTable.Rows(0)("Address")), "", DTable.Rows(0)("Address")))
            bCity = Trim(IIf(IsDBNull(DTable.Rows(0)("city")), "", DTable.Rows(0)("city")))
            bphone = Trim(IIf(IsDBNull(DTable.Rows(0)("telno")), "", DTable.Rows(0)("telno")))
            ' The tax registration number uses an explicit If instead of IIf, and stays empty when
            ' the column is null.
            If IsDBNull(DTable.Rows(0)("taxregno")) Then
            Else
                MTaxRegNo = Trim(DTable.Rows(0)("taxregno"))
            End If
        End If
        ' All markup goes into this one builder in document order, so the sequence of Append calls
        ' is the layout; moving a call moves its output.
        Dim StrContent As New System.Text.StringBuilder
        StrContent.Append("<html xmlns='http://www.w3.org/1999/xhtml'>")
        StrContent.Append("<head>")
        StrContent.Append("<title>")
        StrContent.Append("</title>")
        StrContent.Append("<style>")
        StrContent.Append("* {")
        StrContent.Append("box-sizing: border-box;")
        StrContent.Append("}")
        StrContent.Append(".column {")
        StrContent.Append("float: left;")
        StrContent.Append("padding: 10px;")
        StrContent.Append("}")
        'Left and right column
        StrContent.Append(".left {")
        StrContent.Append("width: 25%;")
        StrContent.Append("}")

        'Middle column
        StrContent.Append(".middle {")
        StrContent.Append("width: 25%;")
        StrContent.Append("}")
        StrContent.Append(".right {")
        StrContent.Append("width: 50%;")
        StrContent.Append("}")
        'Clear floats after the column
        StrContent.Append(".row:after {")
        StrContent.Append("content: '';")
        StrContent.Append("display: table;")
        StrContent.Append("clear: both;")
        StrContent.Append("}")
        StrContent.Append("</style>")
        StrContent.Append("</head>")
        StrContent.Append("<body>")
        'Company Header
        StrContent.Append("<div style='width:100%;'>")
        StrContent.Append("<table width='100%' align='center' cellpadding='5' cellspacing='0' style='font-size:x-small;'>")
        StrContent.Append("<tr align='center' valign='top'>")
        StrContent.Append("<td align='center' valign='top' style='width:100%;border:solid 1px blue;'>")
        StrContent.Append("<table width='100%' align='center' cellpadding='5' cellspacing='0' style='font-size:x-small;'>")
        StrContent.Append("<tr align='left' valign='center'>")
        StrContent.Append("<td width='10%'>")
        StrContent.Append("</td>")
        StrContent.Append("<td width='10%'>")
        StrContent.Append("</td>")
        StrContent.Append("<td width='80%'>")
        ' The company name comes from sCompName, a value held outside this method, and goes in the
        ' widest of three cells; the two 10% cells before it stay empty.
        StrContent.Append("<span style='font-size:20px;font-weight:bold;align:center;text-align:center;'>" & sCompName & "</span><br />")
        StrContent.Append("</td>")
        StrContent.Append("</tr>")
        StrContent.Append("</table>")

        'Line
        StrContent.Append("<table width='100%' align='center' cellpadding='5' cellspacing='0' style='font-size:x-small;'>")
        StrContent.Append("<tr align='left' valign='top'>")
        StrContent.Append("<td>")
        StrContent.Append("<hr style='height:2px;border-width:0;color:gray;background-color:gray;'></hr>")
        StrContent.Append("</td>")
        StrContent.Append("</tr>")
        StrContent.Append("</table>")


        'report head
        StrContent.Append("<table width='100%' align='center' cellpadding='5' cellspacing='0' style='font-size:x-small;'>")
        StrContent.Append("<tr align='left' valign='top'>")
        StrContent.Append("<td style='align:center;text-align:center;'>")
        ' The title is wrapped in a row-class div, so the float-clearing rule from the style block
        ' applies to it.
        StrContent.Append("<div class='row'>")
        StrContent.Append("<span style='font-size:14px;font-weight:bold;align:center;text-align:center;'>Purchase Order</span>")
        StrContent.Append("</div>")
        StrContent.Append("</td>")
        StrContent.Append("</tr>")
        StrContent.Append("</table>")

        'Line
        StrContent.Append("<table width='100%' align='center' cellpadding='5' cellspacing='0' style='font-size:x-small;'>")
        StrContent.Append("<tr align='left' valign='top'>")
        StrContent.Append("<td>")
        StrContent.Append("<hr style='height:2px;border-width:0;color:gray;background-color:gray;'></hr>")
        StrContent.Append("</td>")
        StrContent.Append("</tr>")
        StrContent.Append("</table>")

        'Main Heading

        StrContent.Append("<table style='border:solid 1px black;font-size:x-small;' width='100%' align='center' cellpadding='5' cellspacing='0'>")
        StrContent.Append("<tr style='align:left;valign:center;background-color:lightgrey;border:solid 1px black;'>")
        StrContent.Append("<td width='90px' align='left' valign='top' style='font-weight:bold;'>Document No.</td>")
        StrContent.Append("<td width='400px' align='left' valign='top'>")
        ' The document number joins voucher type, branch code and voucher number. With type PO,
        ' branch 1 and number 25 it reads 'PO - 1-25', with spaces only around the first dash.
        StrContent.Append(vochtype.Text & " - " & brancode.Text & "-" & vochno.Text)
        StrContent.Append("</td>")
        StrContent.Append("<td width='90px' align='left' valign='top' style='font-weight:bold;'>Date</td>")
        StrContent.Append("<td width='120px' align='left' valign='top'>")
        ' The dd-MMM-yyyy pattern prints a two-digit day, the abbreviated month name and a
        ' four-digit year, separated by dashes.
        StrContent.Append(Format(vochdate.Value, "dd-MMM-yyyy"))
        StrContent.Append("</td>")
        StrContent.Append("</tr>")

        StrContent.Append("<tr align='left' valign='top'>")
        StrContent.Append("<td width='90px' align='left' valign='top' style='font-weight:bold;'>Vendor Code:</td>")
        StrContent.Append("<td width='400px' align='left' valign='top'>")
        StrContent.Append(corrcode.Text)
        StrContent.Append("</td>")
        StrContent.Append("<td width='90px' align='left' valign='top' style='font-weight:bold;'></td>")
        StrContent.Append("<td width='120px' align='left' valign='top'>")
        StrContent.Append("</td>")
        StrContent.Append("</tr>")

        StrContent.Append("<tr align='left' valign='top'>")
        StrContent.Append("<td width='90px' align='left' valign='top' style='font-weight:bold;'>Name:</td>")
        StrContent.Append("<td width='400px' align='left' valign='top'>")
        ' A blank or whitespace-only name writes a non-breaking space so the cell keeps its line
        ' height, while a non-blank name is written untrimmed. The contact, general remarks and
        ' heading remarks rows below follow the same rule.
        If Len(Trim(prtyname.Text)) <= 0 Then
            StrContent.Append("&nbsp;")
        Else
            StrContent.Append(prtyname.Text)
        End If
        StrContent.Append("</td>")
        StrContent.Append("<td width='90px' align='left' valign='top' style='font-weight:bold;'></td>")
        StrContent.Append("<td colspan='2' width='210px' align='left' valign='top'>")
        StrContent.Append("</td>")
        StrContent.Append("</tr>")

        StrContent.Append("<tr align='left' valign='top'>")
        StrContent.Append("<td width='90px' align='left' valign='top' style='font-weight:bold;'>Contact No.</td>")
        StrContent.Append("<td width='400px' align='left' valign='top'>")
        If Len(Trim(telno.Text)) <= 0 Then
            StrContent.Append("&nbsp;")
        Else
            StrContent.Append(telno.Text)
        End If
        StrContent.Append("</td>")
        StrContent.Append("<td width='90px' align='left' valign='top' style='font-weight:bold;'></td>")
        StrContent.Append("<td colspan='2' width='210px' align='left' valign='top'>")
        StrContent.Append("</td>")
        StrContent.Append("</tr>")

        StrContent.Append("<tr align='left' valign='top'>")
        StrContent.Append("<td width='90px' align='left' valign='top' style='font-weight:bold;'>General Remarks</td>")
        StrContent.Append("<td width='400px' align='left' valign='top'>")
        If Len(Trim(remarks.Text)) <= 0 Then
            StrContent.Append("&nbsp;")
        Else
            StrContent.Append(remarks.Text)
        End If

        StrContent.Append("</td>")
        StrContent.Append("<td width='90px' align='left' valign='top' style='font-weight:bold;'></td>")
        StrContent.Append("<td colspan='2' width='210px' align='left' valign='top'>")
        StrContent.Append("</td>")
        StrContent.Append("</tr>")


        StrContent.Append("<tr align='left' valign='top'>")
        StrContent.Append("<td width='90px' align='left' valign='top' style='font-weight:bold;'>Heading Remarks</td>")
        StrContent.Append("<td width='400px' align='left' valign='top'>")
        If Len(Trim(remarksheading.Text)) <= 0 Then
            StrContent.Append("&nbsp;")
        Else
            StrContent.Append(remarksheading.Text)
        End If

        StrContent.Append("</td>")
        StrContent.Append("<td width='90px' align='left' valign='top' style='font-weight:bold;'></td>")
        StrContent.Append("<td colspan='2' width='210px' align='left' valign='top'>")
        StrContent.Append("</td>")
        StrContent.Append("</tr>")
        StrContent.Append("</table>")

        StrContent.Append("<br />")
        StrContent.Append("<br />")

        ' The item grid's header row fixes the column order that every data, total and summary row
        ' below must match: eight fixed columns, two optional tax columns, then Net Amount. That
        ' gives 9 cells without tax and 11 with it.
        StrContent.Append("<table width='100%' align='center' cellpadding='5' cellspacing='0' style='font-size:x-small;'>")
        StrContent.Append("<tr align='center' valign='top'>")
        StrContent.Append("<td align='center' valign='top' style='border: solid 1px blue;'>")
        StrContent.Append("<strong>")
        StrContent.Append("S.No.")
        StrContent.Append("</strong>")
        StrContent.Append("</td>")

        StrContent.Append("<td align='center' valign='top' style='border: solid 1px blue;'>")
        StrContent.Append("<strong>")
        StrContent.Append("Item_Code")
        StrContent.Append("</strong>")
        StrContent.Append("</td>")

        StrContent.Append("<td align='center' valign='top' style='border: solid 1px blue;'>")
        StrContent.Append("<strong>")
        StrContent.Append("Item_Description")
        StrContent.Append("</strong>")
        StrContent.Append("</td>")

        StrContent.Append("<td align='center' valign='top' style='border: solid 1px blue;'>")
        StrContent.Append("<strong>")
        StrContent.Append("Qty")
        StrContent.Append("</strong>")
        StrContent.Append("</td>")

        StrContent.Append("<td align='center' valign='top' style='border: solid 1px blue;'>")
        StrContent.Append("<strong>")
        StrContent.Append("Unit_Price")
        StrContent.Append("</strong>")
        StrContent.Append("</td>")

        StrContent.Append("<td align='center' valign='top' style='border: solid 1px blue;'>")
        StrContent.Append("<strong>")
        StrContent.Append("Amount")
        StrContent.Append("</strong>")
        StrContent.Append("</td>")

        StrContent.Append("<td align='center' valign='top' style='border: solid 1px blue;'>")
        StrContent.Append("<strong>")
        StrContent.Append("Disc%")
        StrContent.Append("</strong>")
        StrContent.Append("</td>")


        StrContent.Append("<td align='center' valign='top' style='border: solid 1px blue;'>")
        StrContent.Append("<strong>")
        StrContent.Append("Discount")
        StrContent.Append("</strong>")
        StrContent.Append("</td>")


        ' A zero sales-tax total drops both tax columns; blank or non-numeric text also counts as
        ' zero, because Val reads it as 0.
        If Val(tstaxamnt.Text) = 0 Then
        Else
            StrContent.Append("<td align='center' valign='top' style='border: solid 1px blue;'>")
            StrContent.Append("<strong>")
            StrContent.Append("SalesTax%")
            StrContent.Append("</strong>")
            StrContent.Append("</td>")

            StrContent.Append("<td align='center' valign='top' style='border: solid 1px blue;'>")
            StrContent.Append("<strong>")
            StrContent.Append("Sales Tax")
            StrContent.Append("</strong>")
            StrContent.Append("</td>")

        End If

        StrContent.Append("<td align='center' valign='top' style='border: solid 1px blue;'>")
        StrContent.Append("<strong>")
        StrContent.Append("Net Amount")
        StrContent.Append("</strong>")
        StrContent.Append("</td>")

        StrContent.Append("</tr>")

        ' Writes one table row per record in dtTable, in the table's current row order. An empty
        ' table puts the header directly above the totals row.
        For I = 0 To dtTable.Rows.Count - 1

            StrContent.Append("<tr align='left' valign='top'>")
            StrContent.Append("<td align='right' valign='top' >")
            ' Cell values are appended as raw field objects, so numbers appear in their default
            ' string form, without the rounding and grouping used in the totals row, and a null
            ' field gives an empty cell.
            StrContent.Append(dtTable.Rows(I)("tranno"))
            StrContent.Append("</td>")

            StrContent.Append("<td align='left' valign='top' >")
            StrContent.Append(dtTable.Rows(I)("refitemcode"))
            StrContent.Append("</td>")

            StrContent.Append("<td align='left' valign='top' >")
            ' Description and brand are written into one cell back to back, with nothing between
            ' them.
            StrContent.Append(dtTable.Rows(I)("itemdesc"))
            StrContent.Append(dtTable.Rows(I)("itembrand"))
            StrContent.Append("</td>")

            StrContent.Append("<td align='right' valign='top' >")
            StrContent.Append(dtTable.Rows(I)("qty"))
            StrContent.Append("</td>")

            StrContent.Append("<td align='right' valign='top' >")
            StrContent.Append(dtTable.Rows(I)("rate"))
            StrContent.Append("</td>")

            StrContent.Append("<td align='right' valign='top' >")
            StrContent.Append(dtTable.Rows(I)("amount"))
            StrContent.Append("</td>")

            StrContent.Append("<td align='right' valign='top' >")
            StrContent.Append(dtTable.Rows(I)("discpct"))
            StrContent.Append("</td>")

            StrContent.Append("<td align='right' valign='top' >")
            StrContent.Append(dtTable.Rows(I)("discamnt"))
            StrContent.Append("</td>")


            ' This tests the same value as the header, so each data row has exactly as many cells
            ' as the header has columns.
            If Val(tstaxamnt.Text) = 0 Then
            Else
                StrContent.Append("<td align='right' valign='top' >")
                StrContent.Append(dtTable.Rows(I)("staxpct"))
                StrContent.Append("</td>")

                StrContent.Append("<td align='right' valign='top' >")
                StrContent.Append(dtTable.Rows(I)("staxamnt"))
                StrContent.Append("</td>")
            End If
            StrContent.Append("<td align='right' valign='top' >")
            StrContent.Append(dtTable.Rows(I)("netamnt"))
            StrContent.Append("</td>")

            StrContent.Append("</tr>")
        Next

        ' The totals row reuses the grid's column positions. The Total label sits under the
        ' description, the quantity, amount and discount totals sit under their own columns, and
        ' S.No., item code, unit price and Disc% get blank cells.
        StrContent.Append("<tr align='left' valign='top'>")
        StrContent.Append("<td align='right' valign='top' style='border: solid 1px blue;'>")
        StrContent.Append("&nbsp;")
        StrContent.Append("</td>")

        StrContent.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
        StrContent.Append("&nbsp;")
        StrContent.Append("</td>")

        StrContent.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
        StrContent.Append("Total: ")
        StrContent.Append("</td>")

        StrContent.Append("<td align='right' valign='top' style='border: solid 1px blue;'>")
        ' Each total is read from its form text box with Val, rounded to two places and formatted
        ' with group separators; for example '1234.567' becomes 1,234.57.
        StrContent.Append(Format(Math.Round(Val(tqty.Text), 2), "#,##0.00"))
        StrContent.Append("</td>")

        StrContent.Append("<td align='right' valign='top' style='border: solid 1px blue;'>")
        StrContent.Append("&nbsp;")
        StrContent.Append("</td>")

        StrContent.Append("<td align='right' valign='top' style='border: solid 1px blue;'>")
        StrContent.Append(Format(Math.Round(Val(tamount.Text), 2), "#,##0.00"))
        StrContent.Append("</td>")

        StrContent.Append("<td align='right' valign='top' style='border: solid 1px blue;'>")
        StrContent.Append("&nbsp;")
        StrContent.Append("</td>")

        StrContent.Append("<td align='right' valign='top' style='border: solid 1px blue;'>")
        StrContent.Append(Format(Math.Round(Val(tdiscamnt.Text), 2), "#,##0.00"))
        StrContent.Append("</td>")


        ' When tax is shown, the SalesTax% column gets a blank and the Sales Tax column gets the
        ' tax total, which keeps this row at 11 cells.
        If Val(tstaxamnt.Text) = 0 Then

        Else
            StrContent.Append("<td align='right' valign='top' style='border: solid 1px blue;'>")
            StrContent.Append("&nbsp;")
            StrContent.Append("</td>")

            StrContent.Append("<td align='right' valign='top' style='border: solid 1px blue;'>")
            StrContent.Append(Format(Math.Round(Val(tstaxamnt.Text), 2), "#,##0.00"))
            StrContent.Append("</td>")

        End If

        ' The lines' net total, before the invoice discount (gnetamnt, Gross Amount on the form).
        StrContent.Append("<td align='right' valign='top' style='border: solid 1px blue;'>")
        StrContent.Append(Format(Math.Round(Val(gnetamnt.Text), 2), "#,##0.00"))
        StrContent.Append("</td>")

        StrContent.Append("</tr>")

        ' The two summary rows print when either the invoice discount amount or the percent is
        ' non-zero. They are left out only when both read as 0.
        If Val(invdisca.Text) = 0 And Val(invdiscp.Text) = 0 Then
        Else

            ' Each summary row starts with six empty cells, plus two more when tax is shown, so
            ' its label, spacer and value land under the last three grid columns. Those are Disc%,
            ' Discount and Net Amount without tax, or SalesTax%, Sales Tax and Net Amount with it.
            StrContent.Append("<tr align='left' valign='top'>")
            StrContent.Append("<td align='right' valign='top' >")
            StrContent.Append("</td>")

            StrContent.Append("<td align='left' valign='top' >")
            StrContent.Append("</td>")

            StrContent.Append("<td align='left' valign='top' >")
            StrContent.Append("</td>")

            StrContent.Append("<td align='center' valign='top' >")
            StrContent.Append("</td>")

            StrContent.Append("<td align='center' valign='top' >")
            StrContent.Append("</td>")

            StrContent.Append("<td align='center' valign='top' >")
            StrContent.Append("</td>")

            If Val(tstaxamnt.Text) = 0 Then
            Else
                StrContent.Append("<td align='right' valign='top' >")
                StrContent.Append("</td>")

                StrContent.Append("<td align='right' valign='top' >")
                StrContent.Append("</td>")
            End If

            StrContent.Append("<td align='left' valign='top' style='border-bottom: solid 1px black;'>")
            ' A zero percent prints the plain label. Otherwise the trimmed percent text is added,
            ' so '5' gives 'Less: Invoice Discount : 5 % '.
            If Val(invdiscp.Text) = 0 Then
                StrContent.Append("Less: Invoice Discount : ")
            Else
                StrContent.Append("Less: Invoice Discount : " & Trim(invdiscp.Text) & " % ")
            End If

            StrContent.Append("</td>")

            StrContent.Append("<td align='right' valign='top' style='border-bottom:1pt solid black;'>")
            StrContent.Append("&nbsp;")
            StrContent.Append("</td>")

            StrContent.Append("<td align='right' valign='top' style='border-bottom: solid 1px black;'>")
            ' The discount amount is negated before formatting so it reads as a deduction; 250
            ' prints as -250.00.
            StrContent.Append(Format(Math.Round(Val(invdisca.Text) * -1, 2), "#,##0.00"))
            StrContent.Append("</td>")

            StrContent.Append("</tr>")

            ' The second summary row uses the same layout to show the value after discount, with a
            ' blue underline instead of a black one.
            StrContent.Append("<tr align='left' valign='top'>")
            StrContent.Append("<td align='right' valign='top' >")
            StrContent.Append("</td>")

            StrContent.Append("<td align='left' valign='top' >")
            StrContent.Append("</td>")

            StrContent.Append("<td align='left' valign='top' >")
            StrContent.Append("</td>")

            StrContent.Append("<td align='center' valign='top' >")
            StrContent.Append("</td>")

            StrContent.Append("<td align='center' valign='top' >")
            StrContent.Append("</td>")

            StrContent.Append("<td align='center' valign='top' >")
            StrContent.Append("</td>")

            If Val(tstaxamnt.Text) = 0 Then
            Else
                StrContent.Append("<td align='right' valign='top' >")
                StrContent.Append("</td>")

                StrContent.Append("<td align='right' valign='top' >")
                StrContent.Append("</td>")
            End If

            StrContent.Append("<td align='left' valign='top' style='border-bottom: solid 1px blue;'>")
            StrContent.Append("Value After Discount : ")
            StrContent.Append("</td>")

            StrContent.Append("<td align='right' valign='top' style='border-bottom:1pt solid blue;'>")
            StrContent.Append("&nbsp;")
            StrContent.Append("</td>")

            StrContent.Append("<td align='right' valign='top' style='border-bottom: solid 1px blue;'>")
            ' tnetamnt already has the invoice discount taken off.
            StrContent.Append(Format(Math.Round(Val(tnetamnt.Text), 2), "#,##0.00"))
            StrContent.Append("</td>")

            StrContent.Append("</tr>")
        End If
        ' Cartage gets its own row only when its amount is non-zero. It does not depend on the
        ' discount rows, so either can appear without the other.
        If Val(cartamnt.Text) = 0 Then
        Else

            StrContent.Append("<tr align='left' valign='top'>")
            StrContent.Append("<td align='right' valign='top' >")
            StrContent.Append("</td>")

            StrContent.Append("<td align='left' valign='top' >")
            StrContent.Append("</td>")

            StrContent.Append("<td align='left' valign='top' >")
            StrContent.Append("</td>")

            StrContent.Append("<td align='center' valign='top' >")
            StrContent.Append("</td>")

            StrContent.Append("<td align='center' valign='top' >")
            StrContent.Append("</td>")

            StrContent.Append("<td align='center' valign='top' >")
            StrContent.Append("</td>")

            If Val(tstaxamnt.Text) = 0 Then
            Else
                StrContent.Append("<td align='right' valign='top' >")
                StrContent.Append("</td>")

                StrContent.Append("<td align='right' valign='top' >")
                StrContent.Append("</td>")
            End If

            ' Cartage is printed as a positive amount, unlike the negated discount.
            StrContent.Append("<td align='left' valign='top' style='border-bottom: solid 1px blue;'>")
            StrContent.Append("Add: Cartage : ")
            StrContent.Append("</td>")

            StrContent.Append("<td align='right' valign='top' style='border-bottom:1pt solid blue;'>")
            StrContent.Append("&nbsp;")
            StrContent.Append("</td>")

            StrContent.Append("<td align='right' valign='top' style='border-bottom: solid 1px blue;'>")
            StrContent.Append(Format(Math.Round(Val(cartamnt.Text), 2), "#,##0.00"))
            StrContent.Append("</td>")

            StrContent.Append("</tr>")
        End If

        ' The closing Net Amount row is always written, whatever the tax, discount and cartage
        ' values are.
        StrContent.Append("<tr align='left' valign='top'>")
        StrContent.Append("<td align='right' valign='top' >")
        StrContent.Append("</td>")

        StrContent.Append("<td align='left' valign='top' >")
        StrContent.Append("</td>")

        StrContent.Append("<td align='left' valign='top' >")
        StrContent.Append("</td>")

        StrContent.Append("<td align='center' valign='top' >")
        StrContent.Append("</td>")

        StrContent.Append("<td align='center' valign='top' >")
        StrContent.Append("</td>")

        StrContent.Append("<td align='center' valign='top' >")
        StrContent.Append("</td>")

        If Val(tstaxamnt.Text) = 0 Then
        Else
            StrContent.Append("<td align='right' valign='top' >")
            StrContent.Append("</td>")

            StrContent.Append("<td align='right' valign='top' >")
            StrContent.Append("</td>")
        End If

        ' The label spans two columns, covering the spacer position the summary rows leave blank.
        ' The row therefore still totals 9 or 11 columns, with the value under Net Amount.
        StrContent.Append("<td align='left' colspan='2' valign='top' style='border: solid 2px blue;'>")
        StrContent.Append("Net Amount : ")
        StrContent.Append("</td>")

        StrContent.Append("<td align='right' valign='top' style='border: solid 2px blue;'>")
        ' The final figure is read directly from the nnetamnt text box rather than computed from
        ' the rows above, so it shows whatever that box holds when the method runs.
        StrContent.Append(Format(Math.Round(Val(nnetamnt.Text), 2), "#,##0.00"))
        StrContent.Append("</td>")

        StrContent.Append("</tr>")
        StrContent.Append("</table>")

        StrContent.Append("<br />")
        StrContent.Append("<br />")

        'Footer
        StrContent.Append("<table width='100%' align='center' cellpadding='5' cellspacing='0' style='font-size: small;'>")

        StrContent.Append("<tr align='left' valign='top'>")
        StrContent.Append("<td align='left' valign='top' >-------------------------------</td>")
        StrContent.Append("</tr>")

        StrContent.Append("<tr align='left' valign='top'>")
        StrContent.Append("<td align='left' valign='top' >Representative Signature</td>")
        StrContent.Append("</tr>")
        StrContent.Append("</table>")

        StrContent.Append("<br />")
        StrContent.Append("<br />")



        ' These tags close the cell, row, table and div opened for the page frame at the top. They
        ' must come after the footer so that every section stays inside the frame.
        StrContent.Append("</td>")
        StrContent.Append("</tr>")
        StrContent.Append("</table>")
        StrContent.Append("</div>")

        StrContent.Append("</body>")
        StrContent.Append("</html>")

        ' Assigning to the function name sets the return value, and the builder is turned into a
        ' single string only at this point.
        ConvertToHtmlFileTAX = StrContent.ToString
    End Function
End Class
