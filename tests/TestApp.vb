Imports System.Reflection

''' <summary>
''' Launches the form as the menu program does, against the test database, and answers the
''' modal windows that open on the way.
''' </summary>
Module TestApp
    ''' <summary>
    ''' The form reaches this ODBC database through the connection string that Tag places in the
    ''' launch tag.
    ''' </summary>
    Public Const TestDbStr As String = "Driver={PostgreSQL Unicode};Server=localhost;Port=5432;Database=poupdtpor_test;Uid=erp;Pwd=erp;sslmode=disable;Parse=1"

    Public Sub Sql(ByVal query As String, ByVal ParamArray values() As Object)
        ' exec_sql returns an error text that is empty on success. Throwing here makes a test fail
        ' at the statement that went wrong.
        Dim err As String = exec_sql("System.Data.Odbc", TestDbStr, query, values)
        If err <> "" Then Throw New Exception(err & ": " & query)
    End Sub

    Public Function Rows(ByVal query As String, ByVal ParamArray values() As Object) As DataTable
        ' getdata reports failure through sErrMessage rather than its return value.
        Rows = getdata("System.Data.Odbc", TestDbStr, query, values)
        If sErrMessage <> "" Then Throw New Exception(sErrMessage)
    End Function

    ''' <summary>Empties every table and lays down the company, two branches, the user,
    ''' vendors, items, stores and some stock.</summary>
    Public Sub Seed()
        For Each t In Split("adcompany,adbranches,aduserbrans,adusers,admenu,adsetup,glaccts,glmast,gltran,ictran,icitems,icitemrate,icitembrands,icloca", ",")
            Sql("delete from " & t)
        Next
        Sql("insert into adcompany (compcode,compid,compname) values ('01','1','Test Trading')")
        Sql("insert into adbranches (brancode,brandesc,address,city,telno) values (1,'Head Office','1 Main Rd','Lahore','042-1'),(2,'City Store','2 Mall Rd','Lahore','042-2')")
        ' Type S is the user type that is offered every branch in the branch switch.
        Sql("insert into adusers (userid,username,usertype,brancode) values ('U1','User One','S',1)")
        ' componentpath points at the test binaries folder, without a trailing slash.
        Sql("insert into adsetup (brancode,componentpath) values (1,?)", AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c))
        ' The customer account is seeded so the vendor list can be shown to leave it out.
        Sql("insert into glaccts (brancode,acctcode,acctdesc,telno,accttype,ctrldetl) values (1,'V001','Alpha Supplies','0300-1','VENDORS',2),(1,'V002','Beta Traders','0300-2','VENDORS',2),(1,'C001','A Customer','','CUSTOMERS',2)")
        ' Pack sizes, units, tax percentages and prices here drive the figures the order tests
        ' expect.
        Sql("insert into icitems (brancode,itemcode,refitemcode,itemdesc,packsize,pkngunit,measunit,staxpct,purcprice) values (1,101,'A-101','Copier Paper',10,'CTN','REAM',17,250),(1,102,'B-102','Ball Pen',50,'BOX','PCS',0,12)")
        Sql("insert into icloca (locacode,locadesc) values (1,'Main Store'),(2,'Back Store')")
        ' Store 1 gets 40 in and 5 out, which is 35, and store 2 gets 15 in.
        Sql("insert into ictran (brancode,vochtype,vochno,tranno,vochdate,locacode,itemcode,qty,stcktran,drcrsign) values (1,'OP','1',1,'2026-01-01',1,101,40,1,1),(1,'OP','1',2,'2026-01-01',2,101,15,1,1),(1,'OP','1',3,'2026-01-01',1,101,5,1,-1)")
    End Sub

    ''' <summary>
    ''' By default all five access flags are 1.
    ''' </summary>
    Public Function Tag(Optional ByVal access As String = "11111", Optional ByVal extra As String = "") As String
        Return "<CTYPE>System.Data.Odbc</CTYPE><CSTR>" & TestDbStr & "</CSTR><CID>01</CID><BID>1</BID><UID>U1</UID><MDES>Purchase Order</MDES><FPAR>POR</FPAR><ACCESS>" & access & "</ACCESS>" & extra
    End Function

    ''' <summary>Starts the form through the DLL's start class.</summary>
    Public Function Launch(Optional ByVal access As String = "11111", Optional ByVal extra As String = "") As POUpdtPOR
        ' ShowForm returns a plain Form, so the result is cast to the purchase-order form.
        Launch = CType(New StartUp().ShowForm(Tag(access, extra)), POUpdtPOR)
        ' Pending messages are processed so that the form has finished loading before the test
        ' reads it.
        Application.DoEvents()
    End Function

    ''' <summary>Runs body; each modal window that opens meanwhile gets the next answer.</summary>
    Public Sub WithDialogs(ByVal body As Action, ByVal ParamArray answers() As Action(Of Form))
        ' Windows already open are recorded so that only windows appearing during body get
        ' answers.
        Dim seen As New List(Of Form)(Application.OpenForms.Cast(Of Form))
        Dim queue As New Queue(Of Action(Of Form))(answers)
        ' A Windows Forms timer ticks on the UI thread, and it still ticks while body is blocked
        ' in a modal window's message loop.
        Dim timer As New Timer With {.Interval = 150}
        Dim failure As Exception = Nothing
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       If f.Visible And Not seen.Contains(f) Then
                                           seen.Add(f)
                                           Try
                                               ' Answers go to new windows in the order they
                                               ' appear. A window with no answer left is simply
                                               ' closed.
                                               If queue.Count > 0 Then queue.Dequeue()(f)
                                               ' If an answer left its window open, it is closed so
                                               ' that body can continue.
                                               If f.Visible Then f.Close()
                                           Catch ex As Exception
                                               ' Only the first failure is kept. The window is
                                               ' closed so body does not hang.
                                               failure = If(failure, ex)
                                               f.Close()
                                           End Try
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Try
            body()
        Finally
            timer.Stop()
        End Try
        ' The failure is rethrown only after the timer has stopped. Every answer must have been
        ' used.
        If failure IsNot Nothing Then Throw New Exception("In a dialog: " & failure.Message, failure)
        Assert.Equal(0, queue.Count)
    End Sub

    ''' <summary>Answers a message box by clicking the button with the given text.</summary>
    Public Function Press(ByVal text As String) As Action(Of Form)
        ' The & marking an access key is removed before the button text is compared.
        Return Sub(f) Descendants(f).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = text).PerformClick()
    End Function

    Public Function Descendants(ByVal c As Control) As IEnumerable(Of Control)
        ' Children are listed depth first, each followed by its own descendants.
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(Descendants(x)))
    End Function

    ''' <summary>Calls a protected or private method, as a click or key press would.</summary>
    Public Function Raise(ByVal target As Object, ByVal method As String, ByVal ParamArray args() As Object) As Object
        Dim t As Type = target.GetType()
        ' DeclaredOnly finds only methods declared on that exact type, so the search climbs the
        ' base types until one declares the method. This reaches private members of a base class.
        Do Until t.GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.DeclaredOnly) IsNot Nothing
            t = t.BaseType
        Loop
        Return t.GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.DeclaredOnly).Invoke(target, args)
    End Function
End Module

Module Orders
    ''' <summary>A saved order of branch 1 with one line per (itemcode, qty, netamnt).</summary>
    Public Sub SeedOrder(ByVal vochno As String, ByVal vendor As String, ByVal ParamArray lines()() As Object)
        ' The header has zero discount and cartage, so its totals come from the lines alone.
        Sql("insert into glmast (brancode,vochtype,vochno,vochdate,corrcode,iscancel,invdiscp,invdisca,cartamnt) values (1,'POR',?,'2026-03-01',?,0,0,0,0)", vochno, vendor)
        For i = 0 To lines.Length - 1
            ' Each line stores the quantity as pieces, with no cartons. Rate is 10, amount and net
            ' equal the netamnt given, and porqty equals the quantity. stcktran 0 keeps the line
            ' out of stock.
            Sql("insert into ictran (brancode,vochtype,vochno,tranno,vochdate,itemcode,qty,qtyc,qtyp,rate,amount,discpct,discamnt,staxpct,staxamnt,netamnt,stcktran,drcrsign,porno,porqty,iscancel) values (1,'POR',?,?,'2026-03-01',?,?,0,?,10,?,0,0,0,0,?,0,1,?,?,0)",
                vochno, i + 1, lines(i)(0), lines(i)(1), lines(i)(1), lines(i)(2), lines(i)(2), vochno, lines(i)(1))
        Next
    End Sub

    ''' <summary>A goods receipt against an order: a stock line carrying the order's number.</summary>
    Public Sub SeedReceipt(ByVal porno As String, ByVal itemcode As Integer, ByVal qty As Double)
        ' The receipt's number is G followed by the order number. porno is what links it to the
        ' order.
        Sql("insert into ictran (brancode,vochtype,vochno,tranno,vochdate,locacode,itemcode,qty,stcktran,drcrsign,porno,iscancel) values (1,'GRN','G' || ?,1,'2026-03-05',1,?,?,1,1,?,0)", porno, itemcode, qty, porno)
    End Sub

    Public Function Line(ByVal itemcode As Integer, ByVal qty As Double, ByVal netamnt As Double) As Object()
        Return {itemcode, qty, netamnt}
    End Function

    ''' <summary>Picks the grid row whose first cell is value, in a lookup dialog.</summary>
    Public Function PickRow(ByVal value As String) As Action(Of Form)
        Return Sub(d)
                   Dim g = Descendants(d).OfType(Of DataGridView).First()
                   ' The first cell is compared as text.
                   Dim r = g.Rows.Cast(Of DataGridViewRow).First(Function(x) CStr(x.Cells(0).Value) = value)
                   ' Raising the protected double-click handler acts as a user picking the row.
                   Raise(g, "OnCellDoubleClick", New DataGridViewCellEventArgs(0, r.Index))
               End Sub
    End Function

    ''' <summary>In add mode: a new line with cartons, pieces and discount %, its item picked
    ''' through the H_ITEMCODE button.</summary>
    Public Sub AddLine(ByVal f As POUpdtPOR, ByVal itemcode As String, ByVal qtyc As Double, ByVal qtyp As Double, Optional ByVal discpct As Double = 0)
        ' BAdd1 adds a row and makes it current.
        f.BAdd1.PerformClick()
        Dim r = f.DataGridView1.CurrentRow
        r.Cells("qtyc").Value = qtyc : r.Cells("qtyp").Value = qtyp : r.Cells("discpct").Value = discpct
        f.DataGridView1.CurrentCell = r.Cells("H_ITEMCODE")
        ' The click is raised for column 1 while the current cell is on H_ITEMCODE, which opens
        ' the item list answered by PickRow.
        WithDialogs(Sub() Raise(f.DataGridView1, "OnCellClick", New DataGridViewCellEventArgs(1, r.Index)), PickRow(itemcode))
    End Sub
End Module
