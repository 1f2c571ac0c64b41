' Handles totals, stock lookup, branch and order selection, and printing for a purchase-order
' form. RefrTotal sums the grid rows into the total text boxes and derives the net figures; the
' cartamnt and invdiscp handlers re-run it only while AddMode is 1 or more. ShowStock queries
' per-location stock for the entered item as of the voucher date and then fills packsize, measunit
' and pkngunit from the item record. Branch switching and picking an open order both end in
' InitReco. RefrPrnt loads the voucher into dtTable before building the HTML report.
Partial Public Class POUpdtPOR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Counts the grid rows visited by RefrTotal; it is reset to zero on each recalculation.
    ''' </summary>
    Dim mtranno As Integer
    ''' <summary>
    ''' Holds the header-and-line rows that RefrPrnt loads for the current voucher, one row per
    ''' joined ictran line.
    ''' </summary>
    Dim dtTable As DataTable

    Private Sub RefrTotal()
        ' Any runtime error in the summing lines is skipped, and execution goes on, until error
        ' handling is switched off at the end.
        On Error Resume Next
        ' The totals start at zero because each loop step adds to the text box's own current
        ' value.
        tqty.Text = 0
        tamount.Text = 0
        tdiscamnt.Text = 0
        tstaxamnt.Text = 0
        gnetamnt.Text = 0
        mtranno = 0
        For I = 0 To DataGridView1.Rows.Count - 1
            mtranno = mtranno + 1
            tqty.Text = Val(tqty.Text) + Val(DataGridView1.Rows(I).Cells("qty").Value)
            tamount.Text = Val(tamount.Text) + Val(DataGridView1.Rows(I).Cells("amount").Value)
            tdiscamnt.Text = Val(tdiscamnt.Text) + Val(DataGridView1.Rows(I).Cells("discamnt").Value)
            tstaxamnt.Text = Val(tstaxamnt.Text) + Val(DataGridView1.Rows(I).Cells("staxamnt").Value)
        Next I
        Dim mgnetamnt As Double = 0
        Dim minvdiscamnt As Double = 0
        ' The gross net is amount minus line discounts plus tax. For example, amounts 100 and 200,
        ' discounts 10 and 0, and tax 15 and 5 give 300 - 10 + 20 = 310.
        gnetamnt.Text = Val(tamount.Text) - Val(tdiscamnt.Text) + Val(tstaxamnt.Text)
        ' An invoice discount is recomputed only when a percentage is set. With a zero percentage,
        ' invdisca keeps whatever value it already holds.
        If Val(invdiscp.Text) <> 0 Then
            mgnetamnt = Val(gnetamnt.Text) : minvdiscamnt = 0
            ' Math.Round with zero digits uses banker's rounding, so a result of exactly 15.5
            ' becomes 16 and 14.5 becomes 14.
            minvdiscamnt = Math.Round(mgnetamnt * calcDiv(Val(invdiscp.Text), 100), 0)
            invdisca.Text = minvdiscamnt
        End If
        ' Continuing the example, a gross of 310 with an invdisca of 16 gives 294, and a cartamnt
        ' of 50 then makes nnetamnt 344.
        tnetamnt.Text = Val(gnetamnt.Text) - Val(invdisca.Text)
        nnetamnt.Text = Val(tnetamnt.Text) + Val(cartamnt.Text)
        On Error GoTo 0
    End Sub
    Private Sub ShowStock()
        ' Stock per branch and location is the sum of qty times drcrsign, with nulls taken as 0,
        ' so issues and receipts offset each other.
        MQuery = "select a.brancode,a.locacode,b.LocaDesc as StoreName,sum(isnull(a.qty,0)*isnull(a.drcrsign,0)) as Stock "
        MQuery = MQuery & "from (ictran" & sYearTag & " a left join icloca b on b.locacode=a.locacode) "
        ' Only uncancelled rows flagged as stock transactions for this item count. itemcode is
        ' passed through Val, so non-numeric input becomes 0.
        MQuery = MQuery & "where (a.iscancel is null or a.iscancel<=0) and a.stcktran=1 and a.itemcode=" & Val(itemcode.Text) & " "
        ' Only movements on or before the voucher date are counted, which gives stock as of that
        ' date.
        MQuery = MQuery & "and a.vochdate<='" & Format(vochdate.Value, sDtQuery) & "' "
        MQuery = MQuery & "group by a.brancode,a.locacode,b.locadesc order by a.brancode,a.locacode "
        Dim dtStock As DataTable = getdata(dsnCompType, dsnCompStr, MQuery)
        GridStock.DataSource = dtStock
        GridStock.Refresh()
        With GridStock
            ' The code columns are hidden but stay in the bound table.
            .Columns("brancode").Visible = False
            .Columns("locacode").Visible = False
            .Columns("StoreName").Width = 150
            .Columns("Stock").Width = 100
        End With
        MQuery = "Select a.* "
        MQuery = MQuery & "from icitems" & sYearTag & " a "
        MQuery = MQuery & "where (a.iscancel is null or a.iscancel<=0) "
        MQuery = MQuery & "and (a.inactive is null or a.inactive<=0) "
        MQuery = MQuery & "and a.itemcode=" & Val(itemcode.Text) & " "
        Dim itemtable As DataTable = getdata(dsnCompType, dsnCompStr, MQuery)
        ' If the item is not found, or its record is cancelled or inactive, the pack fields keep
        ' their earlier values.
        If Not (itemtable.Rows.Count > 0) Then Exit Sub
        If IsDBNull(itemtable.Rows(0).Item("itemcode")) Then Exit Sub
        ' Each pack field is overwritten only when the column is non-null. measunit goes through
        ' Val and so shows a number, while pkngunit is shown as trimmed text.
        If IsDBNull(itemtable.Rows(0).Item("packsize")) Then
        Else
            packsize.Text = Val(itemtable.Rows(0).Item("packsize"))
        End If
        If IsDBNull(itemtable.Rows(0).Item("measunit")) Then
        Else
            measunit.Text = Val(itemtable.Rows(0).Item("measunit"))
        End If
        If IsDBNull(itemtable.Rows(0).Item("pkngunit")) Then
        Else
            pkngunit.Text = Trim(itemtable.Rows(0).Item("pkngunit"))
        End If
    End Sub
    Private Sub cmdSwBranch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSwBranch.Click
        ' Branch switching is refused while AddMode is above 0.
        If AddMode > 0 Then Exit Sub
        Dim sh As String = ""
        sh = HelpShow("brancode", Me.Name, brancode.Text, "brancode", "")
        ' An empty or blank HelpShow result is treated as no selection, and the branch and record
        ' stay as they were.
        If Len(Trim(sh)) > 0 Then
            brancode.Text = sh
            InitReco()
        End If
    End Sub


    Private Sub ExitToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem2.Click
        Me.Close()
    End Sub
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub
    Private Sub cmdext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExt.Click
        Me.Close()
    End Sub

    Private Sub corrcode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles corrcode.TextChanged
    End Sub

    Private Sub cartamnt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cartamnt.TextChanged
        If AddMode < 1 Then Exit Sub
        Call RefrTotal()
    End Sub

    Private Sub invdiscp_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles invdiscp.TextChanged
        If AddMode < 1 Then Exit Sub
        Call RefrTotal()
    End Sub
    Private Sub cmdViewUnInvoiced_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdViewUnInvoiced.Click
        TabControl1.SelectedTab = TabPage1
        ' sHelpSele is cleared before the dialog opens, so a selection left over from an earlier
        ' lookup cannot pass the check below.
        sHelpSele = False
        With New POROpenOrders
            .vochtype.Text = vochtype.Text
            .brancode.Text = brancode.Text
            .ShowDialog()
        End With
        If Not sHelpSele Then Exit Sub
        Dim mhelp As String = sHelpText
        If Len(Trim(mhelp)) = 0 Then Exit Sub
        vochno.Text = mhelp
        ' AddMode is cleared before InitReco loads the chosen order number.
        AddMode = Nothing
        InitReco()
    End Sub

    Private Sub cmdPrvw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RefrPrnt(1)
    End Sub

    Private Sub cmdPrnt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrnt.Click
        RefrPrnt(2)
    End Sub
    ''' <summary>
    ''' A destout of 2 builds the report with ConvertToHtmlFileTAX(1); any other value uses
    ''' ConvertToHtmlFileTAX(0). Both paths show the result in ShowHTMLRpt.
    ''' </summary>
    Private Sub RefrPrnt(ByVal destout As Integer)
        TabControl1.SelectedTab = TabPage1
        Me.Cursor = Cursors.AppStarting
        MQuery = "select a.vochtype,a.vochno,a.vochdate,a.refno,a.refdate,a.remarks,a.prtyname as PrtyName,"
        MQuery = MQuery & "a.address as PrtyAddr,a.telno as PrtyTel,c.strno as PrtyGST,"
        MQuery = MQuery & "a.corrcode as PrtyCode,c.acctdesc as PrtyDesc,a.footer1,a.footer2,"
        MQuery = MQuery & "a.spercode,e.acctdesc as spername,a.cartamnt,a.invdiscp,a.invdisca,a.roundamnt,"
        MQuery = MQuery & "b.tranno,b.locacode,b.itemcode,d.refitemcode,d.itemdesc,d.packsize,b.baseunit,b.pkngunit,"
        MQuery = MQuery & "g.branddesc as itembrand,d.itemcode as itempictcode,"
        MQuery = MQuery & "b.qty,b.qtyc,b.qtyp,b.rate,b.amount,b.discpct,b.discamnt,"
        MQuery = MQuery & "b.staxpct,b.staxamnt,b.netamnt,b.commpct,b.commamnt,isnull(b.qtydsp,0) as qtydsp,"
        MQuery = MQuery & "a.cheqno,a.cheqdate,a.cheqbank,a.tcollamnt as collamnt,"
        MQuery = MQuery & "isnull(a.collcash,0) as collcash,a.collcheq as collcheq,"
        MQuery = MQuery & "a.adjcode,isnull(a.adjamnt,0) as adjamnt,1 as seqno,'Sales Invoice' as invtype,"
        MQuery = MQuery & "a.squoteno,a.sorderno,a.smsno,a.emailid,a.projcode,a.projdesc,"
        MQuery = MQuery & "a.commcode2,a.commdesc2,a.commamnt2,a.commremarks2,"
        MQuery = MQuery & "a.plumbcode,a.plumbdesc,a.plumbchgs,a.cardcode,a.carddesc,a.cardchgs,"
        MQuery = MQuery & "a.cardcd,isnull(a.collcard,0) as collcard,a.cardno,a.cardbank "
        ' Every table name has sYearTag appended, and the parentheses group each left join in turn
        ' onto glmast.
        MQuery = MQuery & "from (((((glmast" & sYearTag & " a "
        MQuery = MQuery & "left join ictran" & sYearTag & " b on b.brancode=a.brancode and b.vochtype=a.vochtype and b.vochno=a.vochno) "
        MQuery = MQuery & "left join glaccts" & sYearTag & " c on c.brancode=a.brancode and c.acctcode=a.corrcode) "
        MQuery = MQuery & "left join icitems" & sYearTag & " d on d.itemcode=b.itemcode) "
        MQuery = MQuery & "left join glaccts" & sYearTag & " e on e.brancode=a.brancode and e.acctcode=a.spercode) "
        MQuery = MQuery & "left join icitembrands g on g.brandcode=d.brandcode) "
        ' brancode is passed through Val, and single quotes in vochtype and vochno are doubled so
        ' the values stay inside their SQL string literals.
        MQuery = MQuery & "where (a.iscancel is null or a.iscancel<=0) and a.brancode=" & Val(brancode.Text) & " "
        MQuery = MQuery & "and a.vochtype='" & Replace(vochtype.Text, "'", "''") & "' "
        MQuery = MQuery & "and a.vochno='" & Replace(vochno.Text, "'", "''") & "' "
        dtTable = getdata(dsnCompType, dsnCompStr, MQuery)
        ' The cursor is restored before the message box, so it is not left in the busy state when
        ' the method exits early.
        If Not (dtTable.Rows.Count > 0) Then
            Me.Cursor = Cursors.Default
            MsgBox("Data not exist for selected criteria")
            Exit Sub
        End If
        If destout = 2 Then
            Me.Cursor = Cursors.Default
            Dim htmlContent As String = ConvertToHtmlFileTAX(1)
            With New ShowHTMLRpt
                .brancode.Text = brancode.Text
                .doctype.Text = vochtype.Text
                .docno.Text = vochno.Text
                .WebBrowser1.DocumentText = htmlContent
                .ShowDialog()
            End With
        Else
            Me.Cursor = Cursors.Default
            Dim htmlContent As String = ConvertToHtmlFileTAX(0)
            With New ShowHTMLRpt
                .brancode.Text = brancode.Text
                .doctype.Text = vochtype.Text
                .docno.Text = vochno.Text
                .WebBrowser1.DocumentText = htmlContent
                .ShowDialog()
            End With
        End If
    End Sub
End Class
