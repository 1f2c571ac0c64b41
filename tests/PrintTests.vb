''' <summary>
''' Tests for the printed purchase order. PrintHtml checks that the report window gets the branch,
''' type and number, then builds the HTML by calling the form's private ConvertToHtmlFileTAX, and
''' the tests look for expected text and figures in it.
''' </summary>
<Collection("ui")>
Public Class PrintTests
    Private Function PrintHtml(ByVal f As POUpdtPOR) As String
        Dim shown As String = ""
        WithDialogs(Sub() f.cmdPrnt.PerformClick(), Sub(d)
                                                        Dim r = CType(d, ShowHTMLRpt)
                                                        shown = r.brancode.Text & "|" & r.doctype.Text & "|" & r.docno.Text
                                                    End Sub)
        Assert.Equal("1|POR|" & f.vochno.Text, shown)
        ' Mono's WebBrowser has no engine here, so the HTML is read from the form that built it.
        Return CStr(Raise(f, "ConvertToHtmlFileTAX", 1))
    End Function

    <Fact>
    Public Sub PrintBuildsThePurchaseOrderWithTaxDiscountAndCartage()
        Seed()
        Dim f = Launch()
        f.cmdNew.PerformClick()
        f.vochdate.Value = New Date(2026, 3, 10)
        f.corrcode.Text = "V001"
        AddLine(f, "101", 1, 0)
        AddLine(f, "102", 2, 0)
        f.invdiscp.Text = "10"
        f.cartamnt.Text = "75"
        f.cmdSav.PerformClick()
        Dim html = PrintHtml(f)
        ' Item 101 gives 10 × 250 = 2500 with 17% tax of 425, and item 102 gives 100 × 12 = 1200.
        ' The total is 3700, or 4125 with tax. 10% of 4125 is 412.5, shown as 412, leaving 3713.
        ' Adding 75 cartage gives 3788.
        For Each part In {"Test Trading", "POR - 1-26000001", "10-Mar-2026", "V001", "Alpha Supplies", "0300-1",
                          "A-101", "Copier Paper", "B-102", "Ball Pen", "SalesTax%", "Total: ", "3,700.00", "425.00", "4,125.00",
                          "Less: Invoice Discount : 10 % ", "-412.00", "Value After Discount : ", "3,713.00",
                          "Add: Cartage : ", "75.00", "Net Amount : ", "3,788.00"}
            Assert.Contains(part, html)
        Next
        f.Close()
    End Sub

    <Fact>
    Public Sub PrintLeavesOutTaxDiscountAndCartageWhenNoneIsSet()
        Seed()
        SeedOrder("26000001", "V002", Line(102, 10, 120))
        Dim f = Launch(extra:="<LINKDOC>26000001</LINKDOC>")
        Dim html = PrintHtml(f)
        Assert.Contains("Beta Traders", html)
        Assert.Contains("120.00", html)
        ' The seeded order has no tax, discount or cartage, so their lines must be absent.
        For Each part In {"SalesTax%", "Invoice Discount", "Add: Cartage"}
            Assert.DoesNotContain(part, html)
        Next
        f.Close()
    End Sub
End Class
