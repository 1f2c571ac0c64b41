Imports MySql.Data.MySqlClient
''' <summary>
''' Lists purchase-order lines that still have quantity left to receive, and hands the chosen order
''' number back through shared variables. Find_Now builds one SQL query from the branch code and
''' three optional filter boxes, runs it through getdata and binds the result to FindGrid. The load
''' event, the Find button and the filter boxes' TextChanged handlers all call Find_Now; the load
''' event and the filter boxes do so only while AutoRefresh is checked. Double-clicking a row sets
''' sFindVochType, sFindVochNo, sHelpSele and sHelpText, then closes the form.
''' </summary>
Public Class POROpenOrders
    Inherits System.Windows.Forms.Form
    Dim misErrors As VariantType
    Dim mFindQuery As String
    Private mErrMessage As String
    Dim dtFindHelpData As DataTable
    Dim mTopFindSw As Integer = 0
    ''' <summary>
    ''' Turns Enter into Tab for text boxes, combo boxes and date pickers, so Enter moves focus to
    ''' the next control. Returning True stops the form from also handling that Enter, and every
    ''' other key or control goes to the base handler.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Dim keypressed As Keys = CType(msg.WParam.ToInt32(), System.Windows.Forms.Keys)
        If keypressed = Keys.Enter Then
            Dim controlname As String
            controlname = Me.ActiveControl.GetType().Name.ToUpper
            Select Case controlname
                Case "TextBox".ToUpper
                    SendKeys.Send("{tab}")
                    Return True
                Case "ComboBox".ToUpper
                    SendKeys.Send("{tab}")
                    Return True
                Case "DateTimePicker".ToUpper
                    SendKeys.Send("{tab}")
                    Return True
                Case Else
                    Return MyBase.ProcessCmdKey(msg, keyData)
            End Select
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
    ''' <summary>
    ''' The branch box is filled from the shared sBranCode before any search, because Find_Now reads
    ''' the branch from that box.
    ''' </summary>
    Private Sub POROpenOrders_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        brancode.Text = sBranCode
        AutoRefresh.Checked = sFindAutoRefr
        If AutoRefresh.Checked Then
            Find_Now()
        End If
    End Sub
    Private Sub POROpenOrders_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' The grid styling is applied again on every call, and the query is rebuilt from an empty
    ''' string so no earlier filter carries over.
    ''' </summary>
    Private Sub Find_Now()
        With FindGrid.ColumnHeadersDefaultCellStyle
            .BackColor = Color.Navy
            .ForeColor = Color.White
            .Font = New Font(FindGrid.Font, FontStyle.Bold)
            .Alignment = DataGridViewContentAlignment.MiddleCenter
        End With
        With FindGrid
            .ReadOnly = True
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCellsExceptHeaders
            .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
            .CellBorderStyle = DataGridViewCellBorderStyle.Single
            .GridColor = Color.Black
            .RowHeadersVisible = False
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .MultiSelect = True
        End With
        mFindQuery = ""

        mFindQuery += "select dt.PORNumber,dt.PORDate,dt.VendorId,dt.VendorName,dt.ItemCode,dt.ItemDEsc,"
        mFindQuery += "sum(isnull(dt.porqty,0)-isnull(dt.grnqty,0)) as Balance_PORQty "
        ' The inner union puts order quantities and received quantities in separate columns, so
        ' the outer sum gives the open balance of each order line. Example: an order line of 10
        ' with one receipt of qty 4 and drcrsign 1 gives 10-4 = 6 and is listed; receipts that
        ' total 10 give 0, and the HAVING clause drops the line.
        mFindQuery += "from ("
        mFindQuery += "select a.vochno as PORNumber,a.vochdate as PORDate,"
        mFindQuery += "a.corrcode as VendorId,c.acctdesc as VendorName,"
        mFindQuery += "b.itemcode,d.itemdesc,b.qty as PORQty,0 as GRNQty "
        ' sYearTag is appended to every table name in both halves of the union.
        mFindQuery += "from (((glmast" & sYearTag & " a "
        mFindQuery += "left join ictran" & sYearTag & " b on b.vochtype=a.vochtype and b.vochno=a.vochno and b.brancode=a.brancode) "
        mFindQuery += "left join glaccts" & sYearTag & " c on c.acctcode=a.corrcode and c.brancode=a.brancode) "
        mFindQuery += "left join icitems" & sYearTag & " d on d.itemcode=b.itemcode) "
        ' Val turns the branch text into a number, so text with no leading digits becomes 0.
        mFindQuery += "where (a.iscancel is null or a.iscancel<=0) and a.brancode=" & Val(brancode.Text) & " "
        mFindQuery += "and a.vochtype='POR' "
        mFindQuery += "union all "
        ' Receipts are matched back to their order header through porno to get the order date and
        ' vendor, and each receipt's sign comes from drcrsign.
        mFindQuery += "select a.porno as PORNumber,b.vochdate as PORDate,"
        mFindQuery += "b.corrcode as VendorId,c.acctdesc as VendorName,"
        mFindQuery += "a.itemcode,d.itemdesc,0 as PORQty,isnull(qty,0)*isnull(drcrsign,0) as GRNQty "
        mFindQuery += "from (((ictran" & sYearTag & " a "
        mFindQuery += "left join glmast" & sYearTag & " b on b.vochtype='POR' and b.vochno=a.porno and b.brancode=a.brancode) "
        mFindQuery += "left join glaccts" & sYearTag & " c on c.acctcode=b.corrcode and c.brancode=b.brancode) "
        mFindQuery += "left join icitems" & sYearTag & " d on d.itemcode=a.itemcode) "
        mFindQuery += "where (a.iscancel is null or a.iscancel<=0) and a.brancode=" & Val(brancode.Text) & " "
        ' Only stock transactions that carry a nonblank order number count as receipts.
        mFindQuery += "and isnull(a.stcktran,0)>=1 and len(ltrim(rtrim(isnull(a.porno,''))))>0 "
        mFindQuery += ") dt where 1=1 "
        ' Each filter is a substring match. Single quotes are doubled so a quote typed in the box
        ' stays inside the SQL string literal.
        If Len(Trim(FindAcct.Text)) > 0 Then
            mFindQuery += "and ( dt.vendorname like '%" & Replace(Trim(FindAcct.Text), "'", "''") & "%' ) "
        End If
        If Len(Trim(findvoch.Text)) > 0 Then
            mFindQuery += "and dt.pornumber like '%" & Replace(Trim(findvoch.Text), "'", "''") & "%' "
        End If
        If Len(Trim(FindItem.Text)) > 0 Then
            mFindQuery += "and dt.itemdesc like '%" & Replace(Trim(FindItem.Text), "'", "''") & "%' "
        End If
        mFindQuery += "group by dt.PORNumber,dt.PORDate,dt.VendorId,dt.VendorName,dt.ItemCode,dt.ItemDEsc "
        ' Lines with a balance of zero or less are left out.
        mFindQuery += "having sum(isnull(dt.porqty,0)-isnull(dt.grnqty,0))>0 "
        ' Sorts on the first column, the order number, from highest to lowest.
        mFindQuery += "order by 1 desc "

        dtFindHelpData = getdata(dsnCompType, dsnCompStr, mFindQuery)
        FindGrid.DataSource = dtFindHelpData.DefaultView
    End Sub
    Private Sub FindNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindNow.Click
        Find_Now()
    End Sub


    ''' <summary>
    ''' Column 0 holds the order number because it is the query's first column. A header
    ''' double-click has RowIndex -1 and sets nothing, yet the form still closes.
    ''' </summary>
    Private Sub FindGrid_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles FindGrid.CellDoubleClick
        If FindGrid.Rows.Count > 0 Then
            If Not (e.RowIndex < 0) Then
                With FindGrid
                    sFindVochType = vochtype.Text
                    sFindVochNo = CStr(.Rows(e.RowIndex).Cells(0).Value)
                    sHelpSele = True
                    sHelpText = sFindVochNo
                End With
            End If
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' While AutoRefresh is checked, each keystroke in a filter box runs the search again.
    ''' </summary>
    Private Sub FindAcct_TextChanged(sender As Object, e As EventArgs) Handles FindAcct.TextChanged
        If AutoRefresh.Checked Then
            Find_Now()
        End If
    End Sub

    Private Sub findvoch_TextChanged(sender As Object, e As EventArgs) Handles findvoch.TextChanged
        If AutoRefresh.Checked Then
            Find_Now()
        End If
    End Sub

    Private Sub findrefno_TextChanged(sender As Object, e As EventArgs)
        If AutoRefresh.Checked Then
            Find_Now()
        End If
    End Sub

    Private Sub FindItem_TextChanged(sender As Object, e As EventArgs) Handles FindItem.TextChanged
        If AutoRefresh.Checked Then
            Find_Now()
        End If
    End Sub

    Private Sub branddesc_TextChanged(sender As Object, e As EventArgs)
        If AutoRefresh.Checked Then
            Find_Now()
        End If
    End Sub

End Class
