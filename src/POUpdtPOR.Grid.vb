' Manages the item-line grid of the form. PopDataGridView1 builds the columns on its first call
' and loads the lines of the current branch, voucher type and number. Lines are added with BAdd1
' and removed with BDel1, and the order total is recomputed after a removal. In add or edit mode,
' picking an item through the "..." column fills that line's item details, its rate and its
' amounts. The current line is then copied into the itemcode and itemdesc boxes before ShowStock
' runs. AddMode decides whether any grid interaction acts, and MQuery is shared and rebuilt before
' each query.
Partial Public Class POUpdtPOR
    Inherits System.Windows.Forms.Form

#Region "Data Navigate On Datagridview"
    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        ' Grid editing only responds when AddMode is 1 or more; in view mode a click does nothing.
        If AddMode < 1 Then Exit Sub

        With DataGridView1
            If .Rows.Count < 1 Then Exit Sub
            ' Only a click on the "..." button column starts the lookup, and HelpShow's result
            ' goes into the itemcode cell of the same row.
            If UCase(DataGridView1.Columns(.CurrentCell.ColumnIndex).Name) = "H_ITEMCODE" Then
                DataGridView1.CurrentRow.Cells("itemcode").Value = HelpShow("itemcode", Me.Name, "", "itemcode", "")
                ' sYearTag selects the year-suffixed item table, and items with a positive
                ' iscancel are left out.
                MQuery = "Select * from icitems" + sYearTag + " "
                MQuery = MQuery + "where (iscancel is null or iscancel<=0) "
                ' Val turns the picked code into a number, so a blank or non-numeric pick queries
                ' code 0.
                MQuery = MQuery + "and itemcode=" & Val(DataGridView1.CurrentRow.Cells("itemcode").Value) & " "
                Dim dtItems As DataTable = getdata(dsnCompType, dsnCompStr, MQuery)
                ' mErrMessage is reset to a single space and is only set to the message when the
                ' lookup fails and the cell holds a non-blank code.
                mErrMessage = " "
                ' With no matching item, a blank code stays silent; a non-blank code selects the
                ' cell and beeps.
                If dtItems.Rows.Count <= 0 Then
                    If Len(Trim(DataGridView1.CurrentRow.Cells("itemcode").Value)) > 0 Then
                        mErrMessage = "Invalid Code, please enter a valid one!"
                        .CurrentCell.Selected = True
                        Beep()
                    End If
                Else
                    If IsDBNull(dtItems.Rows(0).Item("itemcode")) = True Then
                        ' The last grid row is exempt from the invalid-code message in this
                        ' branch.
                        If Len(Trim(DataGridView1.CurrentRow.Cells("itemcode").Value)) > 0 And Not (e.RowIndex = .Rows.Count - 1) Then
                            mErrMessage = "Invalid Code, please enter a valid one!"
                            .CurrentCell.Selected = True
                            Beep()
                        End If
                    Else
                        ' Each field is copied only when it is not null, into both the form box
                        ' and the grid cell; a null field leaves the row's earlier value in place.
                        If IsDBNull(dtItems.Rows(0).Item("itemdesc")) = True Then
                        Else
                            itemdesc.Text = Trim(dtItems.Rows(0).Item("itemdesc"))
                            DataGridView1.CurrentRow.Cells("itemdesc").Value = Trim(dtItems.Rows(0).Item("itemdesc"))
                        End If
                        If IsDBNull(dtItems.Rows(0).Item("packsize")) = True Then
                        Else
                            packsize.Text = Val(dtItems.Rows(0).Item("packsize"))
                            DataGridView1.CurrentRow.Cells("packsize").Value = Val(dtItems.Rows(0).Item("packsize"))
                        End If
                        If IsDBNull(dtItems.Rows(0).Item("pkngunit")) = True Then
                        Else
                            pkngunit.Text = Trim(dtItems.Rows(0).Item("pkngunit"))
                            DataGridView1.CurrentRow.Cells("pkngunit").Value = Trim(dtItems.Rows(0).Item("pkngunit"))
                        End If
                        If IsDBNull(dtItems.Rows(0).Item("measunit")) = True Then
                        Else
                            measunit.Text = Trim(dtItems.Rows(0).Item("measunit"))
                            DataGridView1.CurrentRow.Cells("measunit").Value = Trim(dtItems.Rows(0).Item("measunit"))
                        End If

                        If IsDBNull(dtItems.Rows(0).Item("staxpct")) = True Then
                        Else
                            DataGridView1.CurrentRow.Cells("staxpct").Value = Val(dtItems.Rows(0).Item("staxpct"))
                        End If
                        ' The rate starts at the item's purcprice, or 0 when that is null.
                        Dim mPRate As Double = 0
                        If IsDBNull(dtItems.Rows(0).Item("purcprice")) = True Then
                        Else
                            mPRate = Val(dtItems.Rows(0).Item("purcprice"))
                        End If
                        ' Fetches this item's rates for the price category of the account in
                        ' corrcode, effective on or before the voucher date; a null category
                        ' counts as 0. The highest batchrate sorts first, so row 0 holds it.
                        MQuery = "select * from icitemrate a "
                        MQuery = MQuery + "where a.itemcode='" & Replace(Trim(DataGridView1.CurrentRow.Cells("itemcode").Value), "'", "''") & "' "
                        MQuery = MQuery + "and a.pcatecode in(select top 1 isnull(x.pcatecode,0) as pcatecode from glaccts x "
                        MQuery = MQuery + "where x.acctcode='" & Replace(Trim(corrcode.Text), "'", "''") & "') "
                        MQuery = MQuery + "and a.effedate<='" & Format(vochdate.Value, sDtQuery) & "' "
                        MQuery = MQuery + "order by a.batchrate desc "
                        Dim dtRate As DataTable = getdata(dsnCompType, dsnCompStr, MQuery)
                        ' When a rate row exists and its batchrate is not null, that batchrate
                        ' replaces purcprice as the line rate.
                        If dtRate.Rows.Count <= 0 Then
                        Else
                            If IsDBNull(dtItems.Rows(0).Item("purcprice")) = True Then
                            Else
                                mPRate = Val(dtItems.Rows(0).Item("purcprice"))
                            End If
                            If IsDBNull(dtRate.Rows(0).Item("batchrate")) = True Then
                            Else
                                mPRate = Val(dtRate.Rows(0).Item("batchrate"))
                            End If
                        End If


                        ' The quantity is cartons times pack size plus loose units; for example,
                        ' qtyc 3, packsize 12 and qtyp 5 give 41.
                        DataGridView1.CurrentRow.Cells("qty").Value = (Val(DataGridView1.CurrentRow.Cells("qtyc").Value) * Val(DataGridView1.CurrentRow.Cells("packsize").Value) + Val(DataGridView1.CurrentRow.Cells("qtyp").Value))
                        DataGridView1.CurrentRow.Cells("rate").Value = mPRate
                        ' The amount is rounded to 2 places; for example, 41 × 2.5 gives 102.5.
                        DataGridView1.CurrentRow.Cells("amount").Value = Math.Round(Val(DataGridView1.CurrentRow.Cells("qty").Value) * Val(DataGridView1.CurrentRow.Cells("rate").Value), 2)
                        ' The discount and tax are rounded to whole units, and the tax is charged
                        ' on the amount less the discount. With 10% discount and 17% tax: 10.25
                        ' rounds to 10, 17% of 92.5 is 15.725 which rounds to 16, and the net is
                        ' 102.5 − 10 + 16 = 108.5.
                        DataGridView1.CurrentRow.Cells("discamnt").Value = Math.Round(Val(DataGridView1.CurrentRow.Cells("amount").Value) * calcDiv(Val(DataGridView1.CurrentRow.Cells("discpct").Value), 100), 0)
                        DataGridView1.CurrentRow.Cells("staxamnt").Value = Math.Round((Val(DataGridView1.CurrentRow.Cells("amount").Value) - Val(DataGridView1.CurrentRow.Cells("discamnt").Value)) * calcDiv(Val(DataGridView1.CurrentRow.Cells("staxpct").Value), 100), 0)
                        DataGridView1.CurrentRow.Cells("netamnt").Value = Math.Round(Val(DataGridView1.CurrentRow.Cells("amount").Value) - Val(DataGridView1.CurrentRow.Cells("discamnt").Value) + Val(DataGridView1.CurrentRow.Cells("staxamnt").Value), 2)
                    End If

                End If

                ' Copies the current line into the form boxes, showing 0 and an empty description
                ' for null cells, then refreshes the stock display.
                If AddMode >= 1 Then
                    If IsDBNull(DataGridView1.CurrentRow.Cells("itemcode").Value) = True Then
                        itemcode.Text = 0
                    Else
                        itemcode.Text = Val(DataGridView1.CurrentRow.Cells("itemcode").Value)
                    End If
                    If IsDBNull(DataGridView1.CurrentRow.Cells("itemdesc").Value) = True Then
                        itemdesc.Text = ""
                    Else
                        itemdesc.Text = Trim(DataGridView1.CurrentRow.Cells("itemdesc").Value)
                    End If
                    ShowStock()
                End If
            End If
        End With
    End Sub
    Private Sub DataGridView1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGridView1.KeyDown
        ' In add or edit mode, F2 in the itemcode column opens the same item help as the button
        ' column, and focus returns to the grid afterwards.
        If AddMode < 1 Then Exit Sub

        Select Case e.KeyCode
            Case Keys.F2
                With DataGridView1
                    If .Rows.Count < 1 Then Exit Sub
                    ' The column name is compared in upper case, so the lower-case "itemcode"
                    ' column matches.
                    If UCase(DataGridView1.Columns(.CurrentCell.ColumnIndex).Name) = "ITEMCODE" Then
                        DataGridView1.CurrentRow.Cells("itemcode").Value = HelpShow("itemcode", Me.Name, "", "itemcode", "")
                    End If
                    .Focus()
                End With
        End Select
    End Sub
    ''' <summary>
    ''' Fills the grid with the order's live lines of this branch, type and number in tranno
    ''' order; a new order gets the columns and no lines.
    ''' </summary>
    Private Sub PopDataGridView1()
        With DataGridView1
            ' Columns are created only on the first call; later calls only clear the rows. The
            ' names must match the query's result columns and the cell names used elsewhere,
            ' because rows are filled by name.
            If .Columns.Count = 0 Then
                ' Lines are added with BAdd1 only, so the grid keeps no empty new-row.
                .AllowUserToAddRows = False
                ' H_ITEMCODE becomes a narrow button column showing "..."; every other name
                ' becomes a text column whose header equals its name.
                For Each mColName As String In Split("itemcode,H_ITEMCODE,itemdesc,packsize,pkngunit,measunit,qtyc,qtyp,qty,rate,amount,discpct,discamnt,staxpct,staxamnt,netamnt,itemremarks", ",")
                    If mColName = "H_ITEMCODE" Then
                        .Columns.Add(New DataGridViewButtonColumn With {.Name = mColName, .HeaderText = "", .Text = "...", .UseColumnTextForButtonValue = True, .Width = 30})
                    Else
                        .Columns.Add(mColName, mColName)
                    End If
                Next
            End If
            .Rows.Clear()
        End With
        MQuery = "select a.itemcode,b.itemdesc,b.packsize,b.pkngunit,b.measunit,a.qtyc,a.qtyp,a.qty,a.rate,a.amount,"
        MQuery = MQuery & "a.discpct,a.discamnt,a.staxpct,a.staxamnt,a.netamnt,a.itemremarks "
        MQuery = MQuery & "from ictran" & sYearTag & " a left join icitems" & sYearTag & " b on b.itemcode=a.itemcode "
        ' The ? placeholders are passed to getdata in order: the branch code as a number, then the
        ' voucher type, then the voucher number.
        MQuery = MQuery & "where (a.iscancel is null or a.iscancel<=0) and a.brancode=? and a.vochtype=? and a.vochno=? "
        MQuery = MQuery & "order by a.tranno"
        Dim dtLines As DataTable = getdata(dsnCompType, dsnCompStr, MQuery, Val(brancode.Text), vochtype.Text, vochno.Text)
        For Each mRow As DataRow In dtLines.Rows
            ' Each query column is written to the grid cell of the same name; a result column with
            ' no matching grid column would make the cell lookup throw.
            Dim mRowIndx As Integer = DataGridView1.Rows.Add()
            For Each mCol As DataColumn In dtLines.Columns
                DataGridView1.Rows(mRowIndx).Cells(mCol.ColumnName).Value = mRow(mCol)
            Next
        Next
    End Sub
    Private Sub BAdd1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BAdd1.Click
        ' Adds an empty row and makes its itemcode cell current, ready for F2 or the "..." button.
        DataGridView1.CurrentCell = DataGridView1.Rows(DataGridView1.Rows.Add()).Cells("itemcode")
    End Sub
    Private Sub BDel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BDel1.Click
        ' With no current row there is nothing to remove; after a removal, RefrTotal recomputes
        ' the totals from the remaining lines.
        If DataGridView1.CurrentRow Is Nothing Then Exit Sub
        DataGridView1.Rows.Remove(DataGridView1.CurrentRow)
        Call RefrTotal()
    End Sub
    ''' <summary>
    ''' In add or edit mode, shows the clicked line's item and its stock per store, as ActiForm
    ''' does. Under Mono, CellClick runs before a click moves the current row, so its own refresh
    ''' still shows the line that was current before.
    ''' </summary>
    Private Sub DataGridView1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.Click
        ' Repeats the tail of CellClick for whichever row is current once the click has moved it,
        ' and does nothing in view mode or with no current row.
        If AddMode < 1 Or DataGridView1.CurrentRow Is Nothing Then Exit Sub
        If IsDBNull(DataGridView1.CurrentRow.Cells("itemcode").Value) Then
            itemcode.Text = 0
        Else
            itemcode.Text = Val(DataGridView1.CurrentRow.Cells("itemcode").Value)
        End If
        If IsDBNull(DataGridView1.CurrentRow.Cells("itemdesc").Value) Then
            itemdesc.Text = ""
        Else
            itemdesc.Text = Trim(DataGridView1.CurrentRow.Cells("itemdesc").Value)
        End If
        ShowStock()
    End Sub


#End Region


End Class
