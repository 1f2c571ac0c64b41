''' <summary>
''' Tests that work the purchase-order form end to end. They cover entering lines and seeing the
''' derived quantities, amounts and footer totals, saving new and edited orders, warnings, undo,
''' cancelling with rollback, year-suffixed tables and document numbering. Orders are built either
''' by SeedOrder straight into the database or through the form with AddLine, and the tests check
''' both the controls and the rows that land in glmast and ictran. sYearTag and any added constraint
''' are module-wide or database-wide state, so the tests reset them in Finally blocks.
''' </summary>
<Collection("ui")>
Public Class OrderTests
    Private Function Cell(ByVal f As POUpdtPOR, ByVal row As Integer, ByVal col As String) As Double
        ' Val reads the leading number of the cell's text, so cells holding strings or numbers
        ' compare as Double.
        Return Val(f.DataGridView1.Rows(row).Cells(col).Value)
    End Function

    <Fact>
    Public Sub NewOrderTakesVendorLinesFiguresAndFooter()
        Seed()
        Dim f = Launch()
        f.cmdNew.PerformClick()
        Assert.Equal("**NEW**", f.vochno.Text)
        Assert.Equal(Today, f.vochdate.Value.Date)
        ' F2 in the vendor box opens the vendor list, just as the lookup button does.
        WithDialogs(Sub() Raise(f.corrcode, "OnKeyDown", New KeyEventArgs(Keys.F2)), PickRow("V002"))
        Assert.Equal("V002", f.corrcode.Text)
        AddLine(f, "101", 3, 5, 5)
        ' 3 cartons of 10 and 5 pieces at 250; 5% of 8750 is 437.5, rounded to even 438; 17% tax
        ' on 8312 is 1413.04, rounded to 1413.
        Assert.Equal("Copier Paper|10|CTN|REAM|35|250|8750|438|1413|9725", String.Join("|", Split("itemdesc,packsize,pkngunit,measunit,qty,rate,amount,discamnt,staxamnt,netamnt", ",").Select(Function(c) f.DataGridView1.Rows(0).Cells(c).Value)))
        ' After a line is picked, the header item box shows that line's item.
        Assert.Equal("101", f.itemcode.Text)
        ' One carton of the pen, packed 50 to a box, gives a quantity of 50.
        AddLine(f, "102", 1, 0)
        Assert.Equal(50, Cell(f, 1, "qty"))
        AddLine(f, "101", 1, 0)
        ' The third line was the current row, so BDel1 removes it and two lines stay.
        f.BDel1.PerformClick()
        Assert.Equal(2, f.DataGridView1.Rows.Count)
        ' The two remaining lines give 35 + 50 = 85.
        Assert.Equal(85, Val(f.tqty.Text))
        f.invdiscp.Text = "10"
        ' Gross 9725 + 600 = 10325; 10% is 1032.5, rounded to even 1032.
        Assert.Equal("10325|1032|9293", f.gnetamnt.Text & "|" & f.invdisca.Text & "|" & f.tnetamnt.Text)
        f.cartamnt.Text = "150"
        ' Net after the discount 9293, plus cartage 150, gives 9443.
        Assert.Equal(9443, Val(f.nnetamnt.Text))
        f.invdiscp.Text = "0"
        ' A fixed discount of 300 replaces the percentage: 10325 − 300 + 0 gives 10025.
        f.invdisca.Text = "300"
        f.cartamnt.Text = "0"
        Assert.Equal(10025, Val(f.nnetamnt.Text))
        f.Close()
    End Sub

    <Fact>
    Public Sub ClickingALineShowsItsItemAndStockPerStore()
        Seed()
        ' Each of these three receipts of 100 into store 2 is excluded in a different way: one is
        ' cancelled, one is not a stock line, one is dated in 2099. Back Store must stay at the
        ' seeded 15.
        Sql("insert into ictran (brancode,vochtype,vochno,tranno,vochdate,locacode,itemcode,qty,stcktran,drcrsign,iscancel) values (1,'GRN','9',1,'2026-01-02',2,101,100,1,1,1),(1,'GRN','9',2,'2026-01-02',2,101,100,0,1,0),(1,'GRN','9',3,'2099-01-02',2,101,100,1,1,0)")
        SeedOrder("26000001", "V001", Line(102, 5, 50), Line(101, 5, 50))
        Dim f = Launch(extra:="<LINKDOC>26000001</LINKDOC>")
        f.cmdEdt.PerformClick()
        f.DataGridView1.CurrentCell = f.DataGridView1.Rows(1).Cells("itemdesc")
        ' The click goes to the second line, item 101, which sets the item boxes and the per-store
        ' stock grid.
        Raise(f.DataGridView1, "OnClick", EventArgs.Empty)
        Assert.Equal("101|Copier Paper", f.itemcode.Text & "|" & f.itemdesc.Text)
        ' The grid's empty new row is skipped. Main Store's 35 is the seeded 40 in less 5 out.
        Assert.Equal("Main Store=35;Back Store=15", String.Join(";", f.GridStock.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) r.Cells("StoreName").Value & "=" & CDbl(r.Cells("Stock").Value))))
        f.Close()
    End Sub

    <Fact>
    Public Sub SaveNumbersWritesAndShowsTheOrder()
        Seed()
        Dim f = Launch()
        f.cmdNew.PerformClick()
        ' The 2026 date gives the year prefix 26, so the first number is 26000001.
        f.vochdate.Value = New Date(2026, 3, 10)
        f.corrcode.Text = "V001"
        AddLine(f, "101", 10, 0)
        AddLine(f, "102", 0, 7)
        f.remarks.Text = "Urgent"
        ' The hour is taken before and after the save so that a save crossing an hour boundary
        ' still passes.
        Dim hourBefore = Now.ToString("HH")
        f.cmdSav.PerformClick()
        Dim hours = {hourBefore, Now.ToString("HH")}
        Assert.Equal("26000001", f.vochno.Text)
        Assert.False(f.cmdSav.Enabled)
        Assert.True(f.cmdEdt.Enabled)
        Assert.Equal("Alpha Supplies", f.prtyname.Text)
        Dim h = Rows("select vochdate,corrcode,prtyname,remarks,entruser,iscancel from glmast where vochno='26000001'")
        Assert.Equal("2026-03-10|V001|Alpha Supplies|Urgent|U1|0", String.Join("|", CDate(h.Rows(0)(0)).ToString("yyyy-MM-dd"), h.Rows(0)(1), h.Rows(0)(2), h.Rows(0)(3), h.Rows(0)(4), h.Rows(0)(5)))
        Dim l = Rows("select tranno,itemcode,qty,porqty,porbalqty from ictran where vochtype='POR' order by tranno")
        ' Entry and update times are saved on the 24-hour clock.
        Dim t = Rows("select entrdate,updtdate from glmast where vochno='26000001'").Rows(0)
        ' The hour sits at different positions in the two stored texts, so each is cut out
        ' separately.
        Assert.Contains(Mid(t(0), 10, 2), hours)
        Assert.Contains(Mid(t(1), 12, 2), hours)
        ' Nothing is received yet, so the whole quantity stays open.
        Assert.Equal("1,101,100,100,100;2,102,7,7,7", String.Join(";", l.Rows.Cast(Of DataRow).Select(Function(r) String.Join(",", r.ItemArray.Select(Function(v) CDbl(v))))))
        Assert.Equal(2, f.DataGridView1.Rows.Count)
        ' A second new order takes the next number in the same year.
        f.cmdNew.PerformClick()
        f.corrcode.Text = "V002"
        AddLine(f, "102", 1, 0)
        f.cmdSav.PerformClick()
        Assert.Equal("26000002", f.vochno.Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub SaveWarnsOnceForNoLinesThenForNoVendor()
        Seed()
        Dim f = Launch()
        f.cmdNew.PerformClick()
        Dim said As New List(Of String)
        Dim note As Action(Of Form) = Sub(d)
                                          ' The message text is read from the dialog's private
                                          ' field msgbox_text, and OK then closes the dialog.
                                          said.Add(CStr(d.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(d)))
                                          Press("OK")(d)
                                      End Sub
        ' The first save has no lines. The second, after a line is added, has no vendor, and each
        ' save must give exactly one warning.
        WithDialogs(Sub() f.cmdSav.PerformClick(), note)
        AddLine(f, "101", 1, 0)
        WithDialogs(Sub() f.cmdSav.PerformClick(), note)
        Assert.Contains("No Child Transactions exist", said(0))
        Assert.Contains("Invalid Party Code", said(1))
        Assert.Equal(2, said.Count)
        Assert.Equal("**NEW**", f.vochno.Text)
        ' Neither save may write a header.
        Assert.Equal(0, Rows("select * from glmast").Rows.Count)
        f.Close()
    End Sub

    <Fact>
    Public Sub EditAndSaveAgainReplacesTheLines()
        Seed()
        SeedOrder("26000001", "V001", Line(101, 20, 200), Line(102, 5, 50))
        Dim f = Launch(extra:="<LINKDOC>26000001</LINKDOC>")
        f.cmdEdt.PerformClick()
        f.DataGridView1.CurrentCell = f.DataGridView1.Rows(0).Cells("itemcode")
        ' The deleted line is the first one, item 101 with 20.
        f.BDel1.PerformClick()
        AddLine(f, "101", 2, 0)
        f.cmdSav.PerformClick()
        Assert.Equal("26000001", f.vochno.Text)
        Dim l = Rows("select tranno,itemcode,qty,iscancel from ictran where vochtype='POR' order by tranno")
        ' Only two POR lines remain, numbered from 1, so the earlier saved lines were replaced
        ' rather than kept beside the new ones.
        Assert.Equal("1,102,5,0;2,101,20,0", String.Join(";", l.Rows.Cast(Of DataRow).Select(Function(r) String.Join(",", r.ItemArray.Select(Function(v) CDbl(v))))))
        Assert.Equal(2, f.DataGridView1.Rows.Count)
        f.Close()
    End Sub

    <Fact>
    Public Sub SaveRecomputesReceivedAndBalance()
        Seed()
        SeedOrder("26000001", "V001", Line(101, 100, 1000))
        ' The receipt carries the order number in porno, which links its 40 to the order.
        SeedReceipt("26000001", 101, 40)
        Dim f = Launch(extra:="<LINKDOC>26000001</LINKDOC>")
        f.cmdEdt.PerformClick()
        f.cmdSav.PerformClick()
        ' The receipt of 40 is received; the order's own line is not.
        Dim l = Rows("select porqty,porgrnqty,porbalqty from ictran where vochtype='POR'")
        ' 100 ordered, less the 40 received, leaves 60 open.
        Assert.Equal("100,40,60", String.Join(",", l.Rows(0).ItemArray.Select(Function(v) CDbl(v))))
        f.Close()
    End Sub

    <Fact>
    Public Sub SaveWithAYearSuffixWritesTheYearTables()
        Seed()
        For Each t In Split("glaccts,icitems,glmast,ictran", ",")
            ' Each year table is copied from the current one with its structure and seeded rows,
            ' so lookups in year 25 still find the vendor and items.
            Sql("drop table if exists " & t & "25; create table " & t & "25 as select * from " & t)
        Next
        ' A receipt of 4 against the number that the new year-25 order will receive.
        Sql("insert into ictran25 (brancode,vochtype,vochno,tranno,vochdate,locacode,itemcode,qty,stcktran,drcrsign,porno,iscancel) values (1,'GRN','G1',1,'2025-03-12',1,101,4,1,1,'25000001',0)")
        Dim f = Launch()
        Try
            ' The suffix is set after launch, so only the save and numbering use it.
            sYearTag = "25"
            f.cmdNew.PerformClick()
            f.vochdate.Value = New Date(2025, 3, 10)
            f.corrcode.Text = "V001"
            AddLine(f, "101", 1, 0)
            f.cmdSav.PerformClick()
            Assert.Equal("25000001|V001|U1", String.Join("|", Rows("select vochno,corrcode,entruser from glmast25").Rows(0).ItemArray))
            Assert.Equal(0, Rows("select * from glmast").Rows.Count)
            ' One carton of 10 is ordered and 4 received, leaving 6 open.
            Assert.Equal("10,4,6", String.Join(",", Rows("select porqty,porgrnqty,porbalqty from ictran25 where vochtype='POR'").Rows(0).ItemArray.Select(Function(v) CDbl(v))))
        Finally
            ' sYearTag is shared module state, so it is cleared even when an assertion fails.
            sYearTag = ""
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub UndoReloadsTheSavedOrder()
        Seed()
        SeedOrder("26000001", "V001", Line(101, 20, 200))
        Dim f = Launch(extra:="<LINKDOC>26000001</LINKDOC>")
        f.cmdEdt.PerformClick()
        f.corrcode.Text = "V002"
        AddLine(f, "102", 1, 0)
        ' Undo discards the vendor change and the added line and reloads the saved copy.
        f.cmdRev.PerformClick()
        Assert.Equal("V001", f.corrcode.Text)
        Assert.Equal(1, f.DataGridView1.Rows.Count)
        Assert.False(f.cmdSav.Enabled)
        f.Close()
    End Sub

    <Fact>
    Public Sub DeleteCancelsTheOrderAfterYes()
        Seed()
        SeedOrder("26000001", "V001", Line(101, 20, 200))
        ' One ledger row belongs to this order and one to another order, so only the first may be
        ' removed.
        Sql("insert into gltran (brancode,vochtype,vochno,acctcode,amount,iscancel) values (1,'POR','26000001','V001',200,0),(1,'POR','26000002','V001',50,0)")
        Dim f = Launch(extra:="<LINKDOC>26000001</LINKDOC>")
        ' Answering No must leave the order uncancelled.
        WithDialogs(Sub() f.cmdDel.PerformClick(), Press("No"))
        Assert.Equal("0", CStr(Rows("select iscancel from glmast").Rows(0)(0)))
        ' Yes confirms the cancel, and OK closes the message that follows.
        WithDialogs(Sub() f.cmdDel.PerformClick(), Press("Yes"), Press("OK"))
        Assert.Equal("1|U1", String.Join("|", Rows("select iscancel,cancuser from glmast").Rows(0).ItemArray))
        Assert.Equal("1", CStr(Rows("select iscancel from ictran where vochtype='POR'").Rows(0)(0)))
        ' The order's ledger row is gone and the other order's row remains.
        Assert.Equal("26000002", CStr(Rows("select vochno from gltran").Rows(0)(0)))
        Assert.Equal(1, Rows("select * from gltran").Rows.Count)
        ' After the cancel the form is cleared.
        Assert.Equal("", f.vochno.Text)
        Assert.Equal(0, f.DataGridView1.Rows.Count)
        f.Close()
    End Sub

    <Fact>
    Public Sub CancelRollsBackEveryStepWhenOneFails()
        Seed()
        SeedOrder("26000001", "V001", Line(101, 20, 200))
        Sql("insert into gltran (brancode,vochtype,vochno,acctcode,amount,iscancel) values (1,'POR','26000001','V001',200,0)")
        ' The header update, the last step, is refused.
        Sql("alter table glmast add constraint nocancel check (iscancel is null or iscancel<>1)")
        Try
            Dim f = Launch(extra:="<LINKDOC>26000001</LINKDOC>")
            ' Only Yes is answered, because the failure is shown in txtMessage rather than in a
            ' message box.
            WithDialogs(Sub() f.cmdDel.PerformClick(), Press("Yes"))
            Assert.Contains("nocancel", f.txtMessage.Text)
            ' Every sum is 0, so the cancel marks on the lines and the ledger row were rolled back
            ' along with the refused header. The ledger row still exists, since a sum over no rows
            ' would be null.
            Assert.Equal("0|0|0", String.Join("|", Rows("select (select sum(iscancel) from glmast),(select sum(iscancel) from ictran),(select sum(iscancel) from gltran)").Rows(0).ItemArray.Select(Function(v) CDbl(v))))
            f.Close()
        Finally
            ' The constraint is dropped in Finally so that later tests can cancel again.
            Sql("alter table glmast drop constraint nocancel")
        End Try
    End Sub

    <Fact>
    Public Sub NumberingStartsEachYearAndFollowsTheHighest()
        Seed()
        Para2Var(Tag())
        ' With no orders, numbering starts at the year prefix followed by 000001.
        Assert.Equal("26000001", GLModule.ChckGLVno(1, "POR", "26"))
        SeedOrder("26000041", "V001")
        SeedOrder("25000077", "V001")
        ' Higher numbers on branch 2 and under the GRN type do not count toward branch 1's POR
        ' sequence.
        Sql("insert into glmast (brancode,vochtype,vochno) values (2,'POR','26000090'),(1,'GRN','26000095')")
        ' The highest branch-1 order for 26 is 26000041, so the next is 26000042.
        Assert.Equal("26000042", GLModule.ChckGLVno(1, "POR", "26"))
        Assert.Equal("25000078", GLModule.ChckGLVno(1, "POR", "25"))
    End Sub
End Class
