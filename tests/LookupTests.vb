''' <summary>
''' Tests for the lookup windows that the purchase-order form opens: the list of saved orders, the
''' ledger and control-code lists reached through HelpShow, the branch switch and the vendor list.
''' Each test seeds the database, launches the form from a menu tag, and then acts inside the modal
''' window that a click opens by passing WithDialogs one answer per window, usually a PickRow. It
''' then checks what the form shows. The "ui" collection keeps these tests from running in parallel
''' with the other form tests, which share the same database and module-level session variables.
''' </summary>
<Collection("ui")>
Public Class LookupTests
    <Fact>
    Public Sub FindOpensThePickedOrderAndAClosedListChangesNothing()
        Seed()
        SeedOrder("26000001", "V001", Line(101, 1, 10))
        SeedOrder("26000002", "V002", Line(102, 2, 20), Line(101, 3, 30))
        ' These two rows are a receipt, and an order on branch 2. The expected listing holds only
        ' the two seeded orders, so neither row may appear in the branch-1 order list.
        Sql("insert into glmast (brancode,vochtype,vochno,corrcode) values (1,'GRN','26000009','V001'),(2,'POR','26000008','V001')")
        Dim f = Launch(extra:="<LINKDOC>26000001</LINKDOC>")
        Dim listed As String = ""
        WithDialogs(Sub() f.cmdFind.PerformClick(),
                    Sub(d)
                        Assert.IsType(Of FindIC)(d)
                        Dim g = CType(d, FindIC).FindGrid
                        ' The rows are captured before filtering, as number/vendor code/vendor
                        ' name, and the expected text puts the higher number first.
                        listed = String.Join(";", g.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value & "/" & r.Cells(2).Value & "/" & r.Cells(3).Value))
                        ' Of the two numbers, only 26000002 contains "02", so the filter leaves
                        ' one row.
                        CType(d, FindIC).findvoch.Text = "02"
                        Assert.Equal(1, g.Rows.Count)
                        ' PickRow only builds the answer, and calling it with d double-clicks the
                        ' matching row.
                        PickRow("26000002")(d)
                    End Sub)
        Assert.Equal("26000002/V002/Beta Traders;26000001/V001/Alpha Supplies", listed)
        Assert.Equal("26000002", f.vochno.Text)
        Assert.Equal(2, f.DataGridView1.Rows.Count)
        ' Closing the list without a pick must leave the loaded order and its two lines as they
        ' were.
        WithDialogs(Sub() f.cmdFind.PerformClick(), Sub(d) d.Close())
        Assert.Equal("26000002", f.vochno.Text)
        Assert.Equal(2, f.DataGridView1.Rows.Count)
        f.Close()
    End Sub

    <Fact>
    Public Sub LedgerTypesGetTheSameDocumentList()
        Seed()
        ' No form is launched here, so the session is set straight from a tag before HelpShow is
        ' called.
        Para2Var(Tag())
        Sql("insert into glmast (brancode,vochtype,vochno) values (1,'JV','26000003')")
        ' For the JV type the test expects FindGL to open, and HelpShow to return the first cell
        ' of the picked row.
        WithDialogs(Sub() Assert.Equal("26000003", HelpShow("vochno", "x", "JV", "vochno", "")), Sub(d)
                                                                                                   Assert.IsType(Of FindGL)(d)
                                                                                                   PickRow("26000003")(d)
                                                                                               End Sub)
    End Sub

    <Fact>
    Public Sub ControlCodesAreListedByDescription()
        Seed()
        Para2Var(Tag())
        ' The table is dropped and recreated so that the test alone decides its columns and rows.
        Sql("drop table if exists glcontrols; create table glcontrols (ctrlcode varchar(20), ctrldesc varchar(100), iscancel int, inactive int)")
        ' Codes and descriptions run in opposite orders: C2 is Alpha and C1 is Beta. The listing
        ' "C2;C1" therefore shows a sort by description, not by code.
        Sql("insert into glcontrols values ('C2','Alpha',0,0),('C1','Beta',0,0)")
        Dim listed As String = ""
        WithDialogs(Sub() Assert.Equal("C1", HelpShow("ctrlcode", "x", "", "ctrlcode", "")), Sub(d)
                                                                                            listed = String.Join(";", Descendants(d).OfType(Of DataGridView).First().Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value))
                                                                                            PickRow("C1")(d)
                                                                                        End Sub)
        Assert.Equal("C2;C1", listed)
    End Sub

    <Fact>
    Public Sub SwitchBranchListsTheUsersBranchesAndReloads()
        Seed()
        ' This order exists only on branch 2, so it can be reached only after the switch.
        Sql("insert into glmast (brancode,vochtype,vochno,corrcode) values (2,'POR','26000008','V001')")
        Dim f = Launch()
        Dim listed As String = ""
        Dim list As Action(Of Form) = Sub(d) listed = String.Join(";", Descendants(d).OfType(Of DataGridView).First().Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value & "/" & r.Cells(1).Value))
        WithDialogs(Sub() f.cmdSwBranch.PerformClick(), Sub(d)
                                                             list(d)
                                                             PickRow("2")(d)
                                                         End Sub)
        Assert.Equal("1/Head Office;2/City Store", listed)
        Assert.Equal("2", f.brancode.Text)
        ' Next from the empty form lands on the branch-2 order, which shows the form reloaded for
        ' the new branch.
        f.cmdNext.PerformClick()
        Assert.Equal("26000008", f.vochno.Text)
        f.Close()
        ' A user of type O is offered only the branches listed for that user in aduserbrans.
        Sql("update adusers set usertype='O'")
        ' A type S held from an earlier start is kept by InitUser: this start is a new session.
        sUserType = ""
        Sql("insert into aduserbrans (userid,brancode) values ('U1',2)")
        f = Launch()
        WithDialogs(Sub() f.cmdSwBranch.PerformClick(), list)
        ' The list answer picks nothing, so the form keeps branch 1 even though only branch 2 was
        ' offered.
        Assert.Equal("2/City Store", listed)
        Assert.Equal("1", f.brancode.Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub VendorListNarrowsByNameAndPicksWithButtonOrEnter()
        Seed()
        Dim f = Launch()
        ' The vendor button is used in add mode, after New.
        f.cmdNew.PerformClick()
        WithDialogs(Sub() f.h_corrcode.PerformClick(),
                    Sub(d)
                        Dim w = CType(d, FindWind)
                        Assert.Equal("Find : Vendors", w.Text)
                        ' Only the two VENDORS accounts are listed, and the seeded customer
                        ' account is left out.
                        Assert.Equal(2, w.FindGrid.Rows.Count)
                        w.FindText.Text = "beta"
                        ' The filter matches case-sensitively: "beta" finds nothing, while "Beta"
                        ' finds one row.
                        Assert.Equal(0, w.FindGrid.Rows.Count)
                        w.FindText.Text = "Beta"
                        Assert.Equal(1, w.FindGrid.Rows.Count)
                        w.FindGrid.Focus()
                        ' Focus must be on the grid so that Enter is taken as a pick of the
                        ' current row.
                        w.ActiveControl = w.FindGrid
                        ' This is a Windows key-down message for Enter. It is handed to the
                        ' protected ProcessCmdKey through Raise, as a real key press would be.
                        Dim m = Message.Create(w.Handle, &H100, New IntPtr(Keys.Enter), IntPtr.Zero)
                        Raise(w, "ProcessCmdKey", m, Keys.Enter)
                    End Sub)
        Assert.Equal("V002", f.corrcode.Text)
        WithDialogs(Sub() f.h_corrcode.PerformClick(), PickRow("V001"))
        Assert.Equal("V001", f.corrcode.Text)
        f.Close()
    End Sub
End Class
