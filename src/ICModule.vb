''' <summary>
''' Helper functions for inventory screens: each builds SQL text, runs it through getdata with the
''' company connection settings and returns a DataTable or a single value. Year-specific tables get
''' the sYearTag suffix appended to their names. Most functions build their text in the shared
''' mQuery field, so it holds only the last query built. The two rate functions treat branches 1 and
''' 3 as one group and every other branch as the group 2 and 4.
''' </summary>
Module ICModule
    ''' <summary>
    ''' Scratch text shared by the functions below; each overwrites it from its first assignment, so
    ''' nothing carries over between calls.
    ''' </summary>
    Dim mQuery As String
    'Calculating Costrate
    Public Function CalcCostRate(ByVal m_brancode As Decimal,
                                 ByVal m_itemcode As String) As Decimal
        CalcCostRate = CDec(0)



        ' The average cost is the summed cost amount divided by the summed cost quantity, computed
        ' in the database by Calcdiv, over all matching transaction rows.
        mQuery = "select " & sServerUid & ".Calcdiv(sum(isnull(costamnt,0)),sum(isnull(costqty,0))) as costrate "
        mQuery = mQuery & "from ictran" & sYearTag & " "
        mQuery = mQuery & "where (iscancel is null or iscancel<=0) "
        ' Trimming and doubling single quotes keeps the item code inside its string literal.
        mQuery = mQuery & "and itemcode='" & Replace(Trim(m_itemcode), "'", "''") & "' "
        ' Branch 1 or 3 pools rows from 1 and 3; any other value, including 0 or 5, falls to
        ' branches 2 and 4.
        If Val(m_brancode) = 1 Or Val(m_brancode) = 3 Then
            mQuery = mQuery & "and brancode in(1,3) "
        Else
            mQuery = mQuery & "and brancode in(2,4) "
        End If
        'Material costrate should only be calculated from goods/material receipts
        mQuery = mQuery & "and isnull(stcktran,0)>=1 "
        ' With the stock flag above, only receipt-type vouchers feed the average, so issues and
        ' sales do not move it.
        mQuery = mQuery & "and vochtype in('OP','IMP','PUR','PRT') "

        Dim dt As DataTable = getdata(dsnCompType, dsnCompStr, mQuery)
        ' A SUM query normally returns one row, with a null rate when nothing matched, so both
        ' branches leave the result at 0.
        If dt.Rows.Count < 1 Then
            Exit Function
        ElseIf IsDBNull(dt.Rows(0)("costrate")) Then
        Else
            CalcCostRate = CDec(Val(dt.Rows(0)("costrate")))
        End If

    End Function

    Public Function GetCostRate(ByVal m_brancode As Decimal,
                                ByVal m_itemcode As String,
                                ByVal m_vochtype As String,
                                ByVal m_vochno As String) As Decimal
        GetCostRate = CDec(0)

        ' Reads a stored rate rather than computing one; when several rows match, the first row
        ' returned is used, with no ordering applied.
        mQuery = "Select * from icitemrate" & sYearTag & " where itemcode='" & Replace(Trim(m_itemcode), "'", "''") & "' "
        If Val(m_brancode) = 1 Or Val(m_brancode) = 3 Then
            mQuery = mQuery & "and brancode in(1,3) "
        Else
            mQuery = mQuery & "and brancode in(2,4) "
        End If
        mQuery = mQuery & "and currency='PRS' "
        Dim dt As DataTable = getdata(dsnCompType, dsnCompStr, mQuery)
        If dt.Rows.Count < 1 Then
        Else
            ' A null stored rate becomes 0, matching the no-row case.
            GetCostRate = CDec(IIf(IsDBNull(dt.Rows(0)("costrate")), 0, dt.Rows(0)("costrate")))
        End If
    End Function
    ''' <summary>
    ''' Returns the next voucher number: a yyMM prefix from the voucher date plus a four-digit
    ''' sequence, starting at 0001 when the month has no vouchers for this type and branch.
    ''' </summary>
    Public Function ChckICVno(ByVal mvochdate, ByVal mvochtype, ByVal mbrancode) As String
        Dim mQuery As String
        mQuery = "select max(vochno) as MaxVochno "
        mQuery = mQuery & "from glmast" & sYearTag & " "
        ' The voucher type is quote-escaped, but the branch code is placed into the text unquoted,
        ' so it must be numeric.
        mQuery = mQuery & "where vochtype='" & Replace(mvochtype & "", "'", "''") & "' and brancode=" & mbrancode & " "
        mQuery = mQuery & "and left(vochno,4)='" & Format(mvochdate, "yyMM") & "' "
        Dim dt As DataTable = getdata(dsnCompType, dsnCompStr, mQuery)
        If dt.Rows.Count < 1 Then
            ChckICVno = Format(mvochdate, "yyMM") & "0001"
        ElseIf IsDBNull(dt.Rows(0)("MaxVochno")) Then
            ChckICVno = Format(mvochdate, "yyMM") & "0001"
        Else
            ' Val drops a leading zero, so the eight-digit format restores it: a highest number of
            ' 05010099 becomes 5010100, written as 05010100.
            ChckICVno = Format(Val(dt.Rows(0)("maxvochno")) + 1, "00000000")
        End If
    End Function
    Public Function GetCtrlItems() As DataTable
        ' Returns every column of the control table, while GetItemCtrls returns only the code and
        ' description.
        Return getdata(dsnCompType, dsnCompStr, "select * from icitemctrl" & sYearTag & " order by ctrldesc ")
    End Function

    Public Function GetItemType() As DataTable
        Return getdata(dsnCompType, dsnCompStr, "select itemType from icitemType order by itemtype")
    End Function

    Public Function GetFeedBack() As DataTable
        mQuery = "select fbackdesc from OPFeedbacktypes "
        mQuery = mQuery & "order by fbackdesc "
        Return getdata(dsnCompType, dsnCompStr, mQuery)
    End Function

    Public Function GetItemCode() As DataTable
        Return getdata(dsnCompType, dsnCompStr, "select Itemcode from icitems" & sYearTag & " order by itemcode")
    End Function

    Public Function GetProjects() As DataTable
        mQuery = "select * from CRMProjects order by projdesc "
        Return getdata(dsnCompType, dsnCompStr, mQuery)
    End Function

    Public Function GetSalePersons() As DataTable
        mQuery = "select acctdesc,acctcode from glaccts" & sYearTag & " "
        mQuery = mQuery & "where accttype='SALES PERSONS' "
        ' Limited to detail-level salesperson accounts of the current branch in sBranCode.
        mQuery = mQuery & "and ctrldetl=2 and brancode=" & sBranCode & " "
        mQuery = mQuery & "order by acctdesc"
        Return getdata(dsnCompType, dsnCompStr, mQuery)
    End Function

    Public Function GetBrands() As DataTable
        mQuery = "select brandcode,branddesc from ICItemBrands "
        mQuery = mQuery & "order by branddesc "
        Return getdata(dsnCompType, dsnCompStr, mQuery)
    End Function

    Public Function GetCategories() As DataTable
        mQuery = "select catecode,catedesc from ICItemCate "
        mQuery = mQuery & "order by catedesc "
        Return getdata(dsnCompType, dsnCompStr, mQuery)
    End Function

    Public Function GetItemGroup() As DataTable
        Return getdata(dsnCompType, dsnCompStr, "select itemgroup from icitemgroup order by itemgroup")
    End Function

#Region " Warehouse Datalist"
    Public Function GetItemCtrls() As DataTable
        Return getdata(dsnCompType, dsnCompStr, "select ctrlcode,ctrldesc from icitemctrl" & sYearTag & " order by ctrldesc")
    End Function
#End Region

    Public Function GetItemGroup(ByVal code) As DataTable
        Return getdata(dsnCompType, dsnCompStr, "select itemgroup from icitemgroup order by itemgroup")
    End Function

    Public Function GetItemType(ByVal code) As DataTable
        Return getdata(dsnCompType, dsnCompStr, "select itemType from icitemType order by itemtype")
    End Function
End Module
