' Saves a purchase order and moves between saved orders. On save, the party name and phone are
' refreshed from the account table and the entry is validated. A voucher number is assigned if
' needed, the glmast header row is inserted or updated, the order's ictran lines are replaced from
' the grid, and received and balance quantities are recomputed. Prev, Next and Find pick a voucher
' number and reload it through InitReco. The handlers share the form fields MQuery, AddMode and
' CurRec, and use sYearTag as a suffix that chooses which table set is read and written.
Option Strict Off
Option Explicit On


Partial Public Class POUpdtPOR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs as a chain of steps that each check mErrMessage and show a message box and exit on the
    ''' first SQL error, so later steps run only if every earlier one succeeded.
    ''' </summary>
    Private Sub cmdsav_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSav.Click
        Dim dt_temp As DataTable

        ' When the party code matches no account, the name and phone boxes keep whatever they
        ' held; null columns are skipped one by one, so a row with only a phone still updates the
        ' phone.
        MQuery = "Select * from glaccts" & sYearTag & " where brancode=" & Val(brancode.Text) & " and acctcode='" & Replace(corrcode.Text, "'", "''") & "' "
        dt_temp = getdata(dsnCompType, dsnCompStr, MQuery)
        If dt_temp.Rows.Count < 1 Then
        Else
            If IsDBNull(dt_temp.Rows(0)("acctdesc")) Then
            Else
                prtyname.Text = dt_temp.Rows(0)("acctdesc")
            End If
            If IsDBNull(dt_temp.Rows(0)("telno")) Then
            Else
                telno.Text = dt_temp.Rows(0)("telno")
            End If
        End If
        ' Totals are refreshed before validation and before the header values are read, so the
        ' saved amount fields match the grid.
        Call RefrTotal()
        misErrors = 0
        ' Each check also requires misErrors <= 0, so only the first failing check shows its
        ' message; any failure puts focus on the date and stops the save before anything is
        ' written.
        If misErrors <= 0 And IsDBNull(vochdate.Value) Then
            MsgBox("Date not properly entered!", MsgBoxStyle.OkOnly, "WARNING")
            misErrors = misErrors + 1
        End If
        If misErrors <= 0 And DataGridView1.Rows.Count <= 0 Then
            MsgBox("No Child Transactions exist, save will not process further", MsgBoxStyle.OkOnly, "WARNING")
            misErrors = misErrors + 1
        End If
        If misErrors <= 0 And Len(Trim(corrcode.Text)) <= 0 Then
            MsgBox("Invalid Party Code, Document cannot be Saved!", MsgBoxStyle.OkOnly, "WARNING")
            misErrors = misErrors + 1
        End If
        If misErrors > 0 Then
            vochdate.Focus()
            Exit Sub
        End If
        txtMessage.Text = ""
        misErrors = 0
        mErrMessage = ""
        ' A number is generated only for a blank box or the "**NEW**" marker, using the branch,
        ' voucher type and the two-digit year of the voucher date; a date in a year ending 24, for
        ' example, passes "24".
        If Len(Trim(vochno.Text)) <= 0 Or vochno.Text = "**NEW**" Then
            vochno.Text = GLModule.ChckGLVno(Val(brancode.Text), vochtype.Text, Format(vochdate.Value, "yy"))
        End If
        MQuery = "brancode=" & Val(brancode.Text) & " and  vochtype='" & Replace(Trim(vochtype.Text), "'", "''") & "' "
        MQuery = MQuery & "and vochno='" & Replace(Trim(vochno.Text), "'", "''") & "' "
        ' The insert runs only for a header that does not yet exist, and it stamps the entry user
        ' and time and an OPEN status. An existing header keeps its entry stamp, and both new and
        ' existing headers then get all other fields from the update below.
        If check_tranexist(dsnCompType, dsnCompStr, "glmast" & sYearTag, MQuery) Then
        Else
            MQuery = "Insert Into glmast" & sYearTag & "(brancode,vochtype,vochno,"
            MQuery = MQuery & "iscancel,cancuser,cancdate,entruser,entrdate,docstatus) "
            MQuery = MQuery & "Values(" & Val(brancode.Text) & ",'" & Replace(vochtype.Text, "'", "''") & "',"
            MQuery = MQuery & "'" & Replace(Trim(vochno.Text), "'", "''") & "',"
            MQuery = MQuery & "0,'','','" & Replace(sUserId, "'", "''") & "','" & Format(Now, "yyyyMMdd HH:mm") & "','OPEN'"
            MQuery = MQuery & ")"
            mErrMessage = exec_sql(dsnCompType, dsnCompStr, MQuery)
            If Len(Trim(mErrMessage)) > 0 Then
                MsgBox(MQuery & " - " & mErrMessage)
                Exit Sub
            Else
                CurRec = vbNull
            End If
        End If
        If Len(Trim(mErrMessage)) <= 0 Then
            MQuery = "Update glmast" & sYearTag & " Set "
            MQuery = MQuery & "vochdate='" & Format(vochdate.Value, "yyyy/MM/dd") & "',"
            MQuery = MQuery & "corrcode='" & Replace(corrcode.Text, "'", "''") & "',"
            ' Free-text fields have single quotes removed, while code fields have them doubled;
            ' the party name is written to both corrdesc and prtyname.
            MQuery = MQuery & "corrdesc='" & Trim(Replace(prtyname.Text, "'", "")) & "',"
            MQuery = MQuery & "prtyname='" & Trim(Replace(prtyname.Text, "'", "")) & "',"
            MQuery = MQuery & "telno='" & Trim(Replace(telno.Text, "'", "")) & "',"
            MQuery = MQuery & "cartamnt=" & Val(cartamnt.Text) & ","
            MQuery = MQuery & "invdisca=" & Val(invdisca.Text) & ","
            MQuery = MQuery & "invdiscp=" & Val(invdiscp.Text) & ","
            MQuery = MQuery & "remarks='" & Trim(Replace(remarks.Text, "'", "")) & "',"
            MQuery = MQuery & "remarksheading='" & Trim(Replace(remarksheading.Text, "'", "")) & "',"
            MQuery = MQuery & "shipterms='" & Trim(Replace(shipterms.Text, "'", "")) & "',"
            MQuery = MQuery & "shipmethod='" & Trim(Replace(shipmethod.Text, "'", "")) & "',"
            MQuery = MQuery & "payterms='" & Trim(Replace(payterms.Text, "'", "")) & "',"
            MQuery = MQuery & "deliveryplace='" & Trim(Replace(deliveryplace.Text, "'", "")) & "',"
            MQuery = MQuery & "deliverydate='" & Trim(Replace(deliverydate.Text, "'", "")) & "',"
            ' Every save clears the cancel flag, the cancel user and the cancel date on the
            ' header.
            MQuery = MQuery & "iscancel=0,cancuser='',cancdate=null,"
            MQuery = MQuery & "updtuser='" & Replace(sUserId, "'", "''") & "',"
            MQuery = MQuery & "updtdate='" & Format(Now, "yyyy/MM/dd HH:mm") & "' where "
            MQuery = MQuery & "brancode=" & Val(brancode.Text) & " and vochtype='" & Replace(vochtype.Text, "'", "''") & "' and vochno='" & Replace(vochno.Text, "'", "''") & "' "
            mErrMessage = exec_sql(dsnCompType, dsnCompStr, MQuery)
            If Len(Trim(mErrMessage)) > 0 Then
                MsgBox(mErrMessage)
                Exit Sub
            End If
        End If
        If Len(Trim(mErrMessage)) <= 0 Then
            ' The existing lines are flagged iscancel=1 rather than deleted. New lines are
            ' inserted with iscancel 0, and the delete further down removes only the flagged rows,
            ' so old and new lines never mix.
            MQuery = "update ictran" & sYearTag & " set iscancel=1 where brancode=" & Val(brancode.Text) & " and vochtype='" & Replace(vochtype.Text, "'", "''") & "' and vochno='" & Replace(vochno.Text, "'", "''") & "' "
            mErrMessage = exec_sql(dsnCompType, dsnCompStr, MQuery)
            If Len(Trim(mErrMessage)) > 0 Then
                MsgBox(mErrMessage)
                Exit Sub
            End If
        End If
        Dim I As Integer
        Dim MSQL As String
        MSQL = ""
        If Len(Trim(mErrMessage)) <= 0 Then
            ' Line numbers restart at 1 on every save and count only grid rows that are kept, so
            ' skipped rows leave no gaps in tranno.
            mtranno = 0
            For I = 0 To DataGridView1.Rows.Count - 1
                ' Rows whose item code is null or whose Val is 0, such as a blank row or a
                ' non-numeric code, produce no insert.
                If IsDBNull(DataGridView1.Rows(I).Cells("itemcode").Value) Then
                    GoTo NxtRec
                End If
                If Val(DataGridView1.Rows(I).Cells("itemcode").Value) = 0 Then
                    GoTo NxtRec
                End If
                Dim iqty, iratepur, iamtpur As Double
                iqty = 0 : iratepur = 0 : iamtpur = 0
                If IsDBNull(DataGridView1.Rows(I).Cells("QTY").Value) Then
                Else
                    iqty = Val(DataGridView1.Rows(I).Cells("QTY").Value)
                End If
                If IsDBNull(DataGridView1.Rows(I).Cells("netamnt").Value) Then
                Else
                    iamtpur = Val(DataGridView1.Rows(I).Cells("netamnt").Value)
                End If
                ' The cost rate is derived from the line's net amount and quantity, and the net
                ' amount and quantity also fill the cost and debit columns below.
                iratepur = calcDiv(iamtpur, iqty)
                mtranno = mtranno + 1
                ' All inserts are joined into one string separated by semicolons and sent in a
                ' single exec_sql call after the loop.
                MSQL = MSQL & "Insert Into ictran" & sYearTag & "(brancode,vochtype,vochno,tranno,"
                MSQL = MSQL & "vochdate,itemcode,"
                MSQL = MSQL & "qty,qtyc,qtyp,rate,amount,"
                MSQL = MSQL & "discpct,discamnt,staxpct,staxamnt,netamnt,"
                MSQL = MSQL & "calccost,costqty,costrate,costamnt,"
                MSQL = MSQL & "stcktran,drcrtype,drcrsign,"
                MSQL = MSQL & "drqty,dramount,crqty,cramount,"
                MSQL = MSQL & "itemremarks,porno,porqty,"
                MSQL = MSQL & "iscancel) "
                MSQL = MSQL & "Values(" & Val(brancode.Text) & ",'" & Replace(vochtype.Text, "'", "''") & "','" & Replace(vochno.Text, "'", "''") & "',"
                MSQL = MSQL & mtranno & ","
                MSQL = MSQL & "'" & Format(vochdate.Value, "yyyy/MM/dd") & "',"
                If IsDBNull(DataGridView1.Rows(I).Cells("itemcode").Value) Then
                    MSQL = MSQL & "0,"
                Else
                    MSQL = MSQL & Val(DataGridView1.Rows(I).Cells("itemcode").Value) & ","
                End If
                If IsDBNull(DataGridView1.Rows(I).Cells("qty").Value) Then
                    MSQL = MSQL & "0,"
                Else
                    MSQL = MSQL & Val(DataGridView1.Rows(I).Cells("qty").Value) & ","
                End If
                If IsDBNull(DataGridView1.Rows(I).Cells("qtyc").Value) Then
                    MSQL = MSQL & "0,"
                Else
                    MSQL = MSQL & Val(DataGridView1.Rows(I).Cells("qtyc").Value) & ","
                End If
                If IsDBNull(DataGridView1.Rows(I).Cells("qtyp").Value) Then
                    MSQL = MSQL & "0,"
                Else
                    MSQL = MSQL & Val(DataGridView1.Rows(I).Cells("qtyp").Value) & ","
                End If
                If IsDBNull(DataGridView1.Rows(I).Cells("rate").Value) Then
                    MSQL = MSQL & "0,"
                Else
                    MSQL = MSQL & Val(DataGridView1.Rows(I).Cells("rate").Value) & ","
                End If
                If IsDBNull(DataGridView1.Rows(I).Cells("amount").Value) Then
                    MSQL = MSQL & "0,"
                Else
                    MSQL = MSQL & Val(DataGridView1.Rows(I).Cells("amount").Value) & ","
                End If
                If IsDBNull(DataGridView1.Rows(I).Cells("discpct").Value) Then
                    MSQL = MSQL & "0,"
                Else
                    MSQL = MSQL & Val(DataGridView1.Rows(I).Cells("discpct").Value) & ","
                End If
                If IsDBNull(DataGridView1.Rows(I).Cells("discamnt").Value) Then
                    MSQL = MSQL & "0,"
                Else
                    MSQL = MSQL & Val(DataGridView1.Rows(I).Cells("discamnt").Value) & ","
                End If
                If IsDBNull(DataGridView1.Rows(I).Cells("staxpct").Value) Then
                    MSQL = MSQL & "0,"
                Else
                    MSQL = MSQL & Val(DataGridView1.Rows(I).Cells("staxpct").Value) & ","
                End If
                If IsDBNull(DataGridView1.Rows(I).Cells("staxamnt").Value) Then
                    MSQL = MSQL & "0,"
                Else
                    MSQL = MSQL & Val(DataGridView1.Rows(I).Cells("staxamnt").Value) & ","
                End If
                If IsDBNull(DataGridView1.Rows(I).Cells("netamnt").Value) Then
                    MSQL = MSQL & "0,"
                Else
                    MSQL = MSQL & Val(DataGridView1.Rows(I).Cells("netamnt").Value) & ","
                End If
                ' Positional values in column order: calccost 0, costqty, costrate and costamnt
                ' from the derived values, stcktran 0, drcrtype 'D', drcrsign 1, drqty and
                ' dramount equal to quantity and net amount, and crqty and cramount 0. The
                ' stcktran value 0 keeps these order lines out of the received-quantity sum.
                MSQL = MSQL & "0,"
                MSQL = MSQL & iqty & ","
                MSQL = MSQL & iratepur & ","
                MSQL = MSQL & iamtpur & ","
                MSQL = MSQL & "0,"
                MSQL = MSQL & "'D',"
                MSQL = MSQL & "1,"
                MSQL = MSQL & iqty & ","
                MSQL = MSQL & iamtpur & ","
                MSQL = MSQL & "0,0,"
                If IsDBNull(DataGridView1.Rows(I).Cells("itemremarks").Value) Then
                    MSQL = MSQL & "'',"
                Else
                    MSQL = MSQL & "'" & Replace(Trim(DataGridView1.Rows(I).Cells("itemremarks").Value), "'", "''") & "',"
                End If
                ' porno is the order's own voucher number and porqty is the ordered quantity; the
                ' received-quantity update matches stock rows to these lines through porno.
                MSQL = MSQL & "'" & Replace(Trim(vochno.Text), "'", "''") & "',"
                If IsDBNull(DataGridView1.Rows(I).Cells("qty").Value) Then
                    MSQL = MSQL & "0,"
                Else
                    MSQL = MSQL & Val(DataGridView1.Rows(I).Cells("qty").Value) & ","
                End If
                MSQL = MSQL & "0);"
NxtRec:
            Next I
        End If
        ' When no grid row produced an insert, nothing is sent here, but the delete below still
        ' removes all flagged lines, leaving the order with no lines.
        If Len(Trim(mErrMessage)) <= 0 And Len(Trim(MSQL)) > 0 Then
            mErrMessage = exec_sql(dsnCompType, dsnCompStr, MSQL)
            If Len(Trim(mErrMessage)) > 0 Then
                MsgBox(mErrMessage)
                Exit Sub
            End If
        End If
        If Len(Trim(mErrMessage)) <= 0 Then
            MQuery = "Delete From ictran" & sYearTag & " Where iscancel=1 and brancode=" & Val(brancode.Text) & " and "
            MQuery = MQuery & "vochtype='" & Replace(vochtype.Text, "'", "''") & "' and vochno='" & Replace(vochno.Text, "'", "''") & "' "
            mErrMessage = exec_sql(dsnCompType, dsnCompStr, MQuery)
            If Len(Trim(mErrMessage)) > 0 Then
                MsgBox(mErrMessage)
                Exit Sub
            End If
        End If
        If Len(Trim(mErrMessage)) <= 0 Then
            ' Received quantity is the sum of qty × drcrsign over the non-cancelled stock rows
            ' (stcktran 1, as the Open Purchase Orders list counts them) with the same item whose
            ' porno is this order's number. The order's own lines (stcktran 0) do not count. For
            ' example, a receipt of 40 with sign 1 gives 40.
            MQuery = "update ictran" & sYearTag & " set porgrnqty=(select sum(isnull(a.qty,0)*isnull(a.drcrsign,0)) from ictran" & sYearTag & " a "
            MQuery = MQuery & "where isnull(a.iscancel,0)<=0 and isnull(a.stcktran,0)>=1 and a.itemcode=ictran" & sYearTag & ".itemcode "
            MQuery = MQuery & "and a.porno=ictran" & sYearTag & ".vochno "
            ' Only this order's non-cancelled lines are updated. A line with no matching stock
            ' rows gets NULL from the SUM of an empty set.
            MQuery = MQuery & ") Where isnull(iscancel,0)<=0 and brancode=" & Val(brancode.Text) & " and "
            MQuery = MQuery & "vochtype='" & Replace(vochtype.Text, "'", "''") & "' and vochno='" & Replace(vochno.Text, "'", "''") & "' "
            mErrMessage = exec_sql(dsnCompType, dsnCompStr, MQuery)
            If Len(Trim(mErrMessage)) > 0 Then
                MsgBox(mErrMessage)
                Exit Sub
            End If
        End If
        If Len(Trim(mErrMessage)) <= 0 Then
            ' NULL quantities count as 0, so porqty 100 with receipts of 40 gives a balance of 60,
            ' and 100 with no receipts gives 100.
            MQuery = "update ictran" & sYearTag & " set porbalqty=isnull(porqty,0)-isnull(porgrnqty,0) Where isnull(iscancel,0)<=0 and brancode=" & Val(brancode.Text) & " and "
            MQuery = MQuery & "vochtype='" & Replace(vochtype.Text, "'", "''") & "' and vochno='" & Replace(vochno.Text, "'", "''") & "' "
            mErrMessage = exec_sql(dsnCompType, dsnCompStr, MQuery)
            If Len(Trim(mErrMessage)) > 0 Then
                MsgBox(mErrMessage)
                Exit Sub
            End If
        End If
        If Len(Trim(mErrMessage)) > 0 Then
            misErrors = misErrors + 1
            txtMessage.Text = mErrMessage
            MsgBox("Saving Failed ...... " & Trim(mErrMessage))
        Else
            ' On success, the voucher date is kept in mCurrDate and add mode and the current
            ' record are cleared before the form is refreshed.
            mCurrDate = vochdate.Value
            AddMode = VariantType.Empty : CurRec = vbNull
            Call RefrForm()
            Call ActiForm()
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Clears the current-record and add-mode flags and reloads through InitReco, which drops
    ''' unsaved edits shown on the form.
    ''' </summary>
    Private Sub cmdrev_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRev.Click
        CurRec = VariantType.Empty : AddMode = VariantType.Empty
        InitReco()
    End Sub
    Private Sub cmdFind_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFind.Click
        TabControl1.SelectedTab = TabPage1
        Dim mhelp As String
        mhelp = ""
        ' An empty choice from the voucher list leaves the form as it was; any other choice
        ' becomes the voucher number and is loaded with add mode cleared.
        mhelp = HelpShow("vochno", Me.Name, vochtype.Text, "vochno", "")
        If Len(Trim(mhelp)) = 0 Then Exit Sub
        vochno.Text = mhelp
        AddMode = VariantType.Empty
        InitReco()
    End Sub

    Private Sub cmdPrev_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPrev.Click
        Dim mhelp As String
        Dim dttemp As DataTable
        TabControl1.SelectedTab = TabPage1
        mhelp = ""
        ' Goes to the largest voucher number below the current one for this branch and type,
        ' comparing as text, so from "2" with "1" and "10" on file it goes to "10". When a
        ' sales-person code is set and sSalesPers is at least 1, only that person's vouchers
        ' count.
        MQuery = "select max(vochno) as vochno From glmast" & sYearTag & " Where brancode=" & Val(brancode.Text) & " and vochtype='" & Replace(vochtype.Text, "'", "''") & "' and "
        MQuery = MQuery & "vochno<'" & Replace(vochno.Text, "'", "''") & "' "
        If sSalesPers >= 1 Then
            If Len(Trim(sSperCode)) > 0 Then MQuery = MQuery & "and spercode='" & Replace(sSperCode, "'", "''") & "' "
        End If
        dttemp = getdata(dsnCompType, dsnCompStr, MQuery)
        ' MAX always returns one row, so reaching no further voucher yields a null that the check
        ' after it turns into an early exit.
        If dttemp.Rows.Count <= 0 Then
            Exit Sub
        End If
        mhelp = IIf(IsDBNull(dttemp.Rows(0)("vochno")) = True, "", dttemp.Rows(0)("vochno"))
        If Len(Trim(mhelp)) = 0 Then Exit Sub
        vochno.Text = mhelp
        AddMode = VariantType.Empty
        InitReco()
    End Sub

    Private Sub cmdNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        Dim mhelp As String
        Dim dttemp As DataTable
        TabControl1.SelectedTab = TabPage1
        mhelp = ""
        ' Mirrors the Prev search with the smallest voucher number above the current one, under
        ' the same text ordering and sales-person filter; a null MIN means there is no later
        ' voucher and the form is unchanged.
        MQuery = "select min(vochno) as vochno From glmast" & sYearTag & " Where brancode=" & Val(brancode.Text) & "  and vochtype='" & Replace(vochtype.Text, "'", "''") & "' and "
        MQuery = MQuery & "vochno>'" & Replace(vochno.Text, "'", "''") & "' "
        If sSalesPers >= 1 Then
            If Len(Trim(sSperCode)) > 0 Then MQuery = MQuery & "and spercode='" & Replace(sSperCode, "'", "''") & "' "
        End If
        dttemp = getdata(dsnCompType, dsnCompStr, MQuery)
        If dttemp.Rows.Count <= 0 Then
            Exit Sub
        End If
        mhelp = IIf(IsDBNull(dttemp.Rows(0)("vochno")) = True, "", dttemp.Rows(0)("vochno"))
        If Len(Trim(mhelp)) = 0 Then Exit Sub
        vochno.Text = mhelp
        AddMode = VariantType.Empty
        InitReco()
    End Sub



    Private Sub h_corrcode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles h_corrcode.Click
        ' The vendor list opens only while AddMode is at least 1.
        If AddMode < 1 Then Exit Sub
        Dim mhelp As String
        ' The returned code replaces the box even when it is empty, so closing the list without a
        ' choice clears the party code.
        mhelp = HelpShow("vendcode", Me.Name, corrcode.Text, "acctcode", "")
        corrcode.Text = mhelp
        corrcode.Focus()
    End Sub
    Private Sub corrcode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles corrcode.KeyDown
        ' F2 opens the vendor list, as the button beside the box does.
        If e.KeyCode = Keys.F2 Then h_corrcode_Click(sender, e)
    End Sub


End Class
