''' <summary>
''' Tests for how the form starts and moves about. They cover the caption and buttons that come from
''' the launch tag, reading the tag into session variables, the access flags, opening a linked
''' document, stepping through numbers, the open-orders window, the exit commands and Enter
''' handling. Each test seeds the database and launches the form through StartUp, as the menu
''' program does.
''' </summary>
<Collection("ui")>
Public Class StartTests
    <Fact>
    Public Sub StartShowsCaptionButtonsAndBranchSwitch()
        Seed()
        Dim f = Launch()
        Assert.Equal("Purchase Order @ Test Trading (U1) Rel. 1.0.0.0", f.Text)
        Assert.Equal("POR", f.vochtype.Text)
        Assert.True(f.cmdNew.Enabled)
        Assert.False(f.cmdEdt.Enabled)
        Assert.True(f.cmdSwBranch.Visible)
        f.Close()
        ' With only one branch left, the branch-switch button is hidden.
        Sql("delete from adbranches where brancode=2")
        f = Launch()
        Assert.False(f.cmdSwBranch.Visible)
        f.Close()
    End Sub

    <Fact>
    Public Sub LinkDocOpensThatOrderAndAccessRulesTheButtons()
        Seed()
        SeedOrder("26000005", "V001", Line(101, 20, 200), Line(102, 5, 50))
        Dim f = Launch(extra:="<LINKDOC>26000005</LINKDOC>")
        Assert.Equal("26000005", f.vochno.Text)
        Assert.Equal("V001", f.corrcode.Text)
        Assert.Equal("Alpha Supplies", f.prtyname.Text)
        Assert.Equal(2, f.DataGridView1.Rows.Count)
        Assert.True(f.cmdEdt.Enabled And f.cmdDel.Enabled And f.cmdPrnt.Enabled)
        f.Close()
        ' Access "1000" sets only the first flag, which leaves New enabled and Edit, Delete and
        ' Print disabled.
        f = Launch("1000", "<LINKDOC>26000005</LINKDOC>")
        Assert.True(f.cmdNew.Enabled)
        Assert.False(f.cmdEdt.Enabled Or f.cmdDel.Enabled Or f.cmdPrnt.Enabled)
        f.Close()
    End Sub

    <Fact>
    Public Sub Para2VarReadsTheLaunchTag()
        ' The password travels Base64-encoded in the tag and comes out decoded.
        Para2Var(Tag("10110", "<LINKDOC>7</LINKDOC><PASSWORD>" & Convert.ToBase64String(Text.Encoding.UTF8.GetBytes("s3cret")) & "</PASSWORD>"))
        Assert.Equal("System.Data.Odbc", dsnCompType)
        Assert.Equal(TestDbStr, dsnCompStr)
        Assert.Equal("01|1|U1|Purchase Order|POR|10110|7|s3cret", String.Join("|", sCompCode, sBranCode, sUserId, sMenudesc, sFormpara, sAccess, sLinkDoc, sUserpwd))
        ' A tag without these elements clears the earlier values rather than keeping them.
        Para2Var("<CID>02</CID>")
        Assert.Equal("||", sBranCode & "|" & sLinkDoc & "|" & sUserpwd)
    End Sub

    <Fact>
    Public Sub PreviousAndNextStepThroughTheNumbers()
        Seed()
        SeedOrder("26000001", "V001", Line(101, 1, 10))
        SeedOrder("26000002", "V002", Line(101, 2, 20))
        SeedOrder("26000003", "V001", Line(101, 3, 30))
        Dim f = Launch(extra:="<LINKDOC>26000002</LINKDOC>")
        f.cmdPrev.PerformClick()
        Assert.Equal("26000001", f.vochno.Text)
        f.cmdPrev.PerformClick()
        ' Previous at the first number stays on that number.
        Assert.Equal("26000001", f.vochno.Text)
        f.cmdNext.PerformClick()
        f.cmdNext.PerformClick()
        Assert.Equal("26000003", f.vochno.Text)
        ' SeedOrder stores the quantity given as qty, so the third order shows 3.
        Assert.Equal(3, f.DataGridView1.Rows(0).Cells("qty").Value)
        f.Close()
    End Sub

    <Fact>
    Public Sub OpenOrdersListsBalancesFiltersAndOpensThePick()
        Seed()
        SeedOrder("26000001", "V001", Line(101, 100, 1000), Line(102, 10, 100))
        SeedOrder("26000002", "V002", Line(101, 50, 500))
        SeedReceipt("26000001", 101, 40)
        SeedReceipt("26000002", 101, 50)
        Dim f = Launch()
        Dim listed As String = ""
        WithDialogs(Sub() f.cmdViewUnInvoiced.PerformClick(),
                    Sub(d)
                        Dim o = CType(d, POROpenOrders)
                        ' FindNow fills the grid with the open lines.
                        o.FindNow.PerformClick()
                        ' Item 101 on the first order has 100 − 40 = 60 open, and item 102 all 10.
                        ' The second order is fully received, so it is not listed.
                        listed = String.Join(";", o.FindGrid.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value & "/" & r.Cells("ItemCode").Value & "/" & CDbl(r.Cells("Balance_PORQty").Value)))
                        o.FindAcct.Text = "Beta"
                        o.FindNow.PerformClick()
                        ' The Beta vendor's only order is fully received, so nothing matches.
                        Assert.Equal(0, o.FindGrid.Rows.Count)
                        o.FindAcct.Text = "Alpha"
                        ' With AutoRefresh on, typing in the item box refilters without FindNow.
                        o.AutoRefresh.Checked = True
                        o.FindItem.Text = "Pen"
                        Assert.Equal(1, o.FindGrid.Rows.Count)
                        PickRow("26000001")(d)
                    End Sub)
        Assert.Equal("26000001/101/60;26000001/102/10", listed)
        Assert.Equal("26000001", f.vochno.Text)
        Assert.Equal(2, f.DataGridView1.Rows.Count)
        f.Close()
    End Sub

    <Fact>
    Public Sub CloseAndExitCloseTheForm()
        Seed()
        ' Each of the three exit commands must dispose the form.
        For Each pick As Func(Of POUpdtPOR, ToolStripItem) In {Function(x As POUpdtPOR) CType(x.cmdExt, ToolStripItem), Function(x As POUpdtPOR) x.ExitToolStripMenuItem, Function(x As POUpdtPOR) x.ExitToolStripMenuItem2}
            Dim f = Launch()
            pick(f).PerformClick()
            Assert.True(f.IsDisposed)
        Next
    End Sub

    <Fact>
    Public Sub EnterIsTakenAsTabInFieldsButNotOnButtons()
        Seed()
        Dim f = Launch()
        f.cmdNew.PerformClick()
        Dim m = Message.Create(f.Handle, &H100, New IntPtr(Keys.Return), IntPtr.Zero)
        For Each c As Control In {CType(f.shipmethod, Control), f.vochdate, f.BAdd1}
            f.ActiveControl = c
            ' Enter is taken as handled, returning True, in the text and date fields, but not on a
            ' button, where it is left to click.
            Assert.Equal(Not TypeOf c Is Button, CBool(Raise(f, "ProcessCmdKey", m, Keys.Return)))
        Next
        f.Close()
    End Sub
End Class
