' Turns a field key into a lookup: HelpShow picks the SQL text, caption and column settings for
' that key, stores them in the module's public fields, then opens a modal search dialog and
' returns what was picked. Most keys go through FindWind, which is created without arguments, so
' these fields must be fully set before ShowDialog runs. VOCHNO and ITEMCODE open their own
' dialogs instead, preloaded with the current value and branch. The result comes back through
' sHelpSele and sHelpText, which HelpShow resets on entry and reads after the dialog closes.
' Because this is shared module state, a HelpShow call made while a lookup dialog is still open
' would overwrite it.
Option Strict Off
Option Explicit On

Module HelpModule
    
	''' <summary>
	''' Selection flag read after the dialog closes. HelpShow sets it False on entry and never sets
	''' it True itself, so a True value comes from code run during the dialog and means sHelpText
	''' holds the pick.
	''' </summary>
	Public sHelpSele As Boolean
	''' <summary>
	''' True when the key should be served by the generic FindWind dialog. Keys with their own
	''' dialog set it False, and an unknown key keeps the False set on entry, so no window opens.
	''' </summary>
	Public sHelpExst As Boolean
	''' <summary>
	''' Value returned by HelpShow when sHelpSele is True; it is cleared on entry so a pick from a
	''' previous lookup cannot be returned again.
	''' </summary>
	Public sHelpText As String
    ''' <summary>
    ''' Window caption; starts as the upper-cased key and is replaced by a "Find : ..." title in
    ''' each matched case.
    ''' </summary>
    Public sHelpCapt As Object
    ''' <summary>
    ''' sHelpRSet receives the complete SQL statement built from the parts below; it is typed Object
    ''' but is only assigned strings here.
    ''' </summary>
    Public sHelpRSet, sshelptext As Object
    ''' <summary>
    ''' Column widths as a comma-separated list with a trailing comma; every case here uses "20,60,"
    ''' for the two-column layout.
    ''' </summary>
    Public sHelpColWidth As String
	''' <summary>
	''' sHelpCol and sHelpDescCol are zero-based positions of the code and description columns in
	''' the select list; every case sets 0 and 1, matching selects such as "select
	''' compcode,compdesc".
	''' </summary>
	Public sHelpCol As Integer
	Public sHelpDescCol As Integer
	''' <summary>
	''' Select-and-from part of the lookup; each case ends it with a space so "where" can follow
	''' directly.
	''' </summary>
	Public sHelpQuery As String
	''' <summary>
	''' Filter parts joined with a space after "where". sHelpCond1 holds each case's filter, and
	''' sHelpCond2 is empty in every case, so the join only adds blanks.
	''' </summary>
	Public sHelpCond1 As String
	Public sHelpCond2 As String
	''' <summary>
	''' Group-by clause placed between the filter and "order by". Only the invoice, order and
	''' quotation cases set it, and it is reset on entry.
	''' </summary>
	Public sHelpQuery2 As String
	''' <summary>
	''' Order-by expression; most cases use the description column, so lists come out sorted by
	''' name.
	''' </summary>
	Public sHelpOrder As String
	''' <summary>
	''' Copy of the value the caller passed. VOCHNO and ITEMCODE hand it to their dialogs, and for
	''' VOCHNO it is a document type rather than a number.
	''' </summary>
	Public sHelpCurrValu As Object
	''' <summary>
	''' Name of the column matching the description in the select; for the grouped document lookups
	''' it is the qualified a.vochno.
	''' </summary>
	Public sHelpColName As String
	''' <summary>
	''' Copy of the caller's retuCol argument, kept in shared state; nothing in HelpShow reads it
	''' back.
	''' </summary>
	Public sHelpRetuCol As String

	''' <summary>
	''' Escapes text for a single-quoted SQL literal by doubling backslashes and single quotes, e.g.
	''' it's becomes it''s and a\b becomes a\\b. Every string value spliced into a filter here
	''' passes through it, while numeric branch codes go through Val instead.
	''' </summary>
	Private Function SqlText(ByVal value As String) As String
		Return Replace(Replace(value, "\", "\\"), "'", "''")
	End Function
	
	''' <summary>
	''' memVar selects the lookup, currValu is the field's current content, and oCol is the branch
	''' code. Returns the picked value, or currValu when nothing was picked; some cases clear
	''' currValu first, so cancelling them yields an empty string.
	''' </summary>
	Function HelpShow(ByVal memVar As String, ByVal progName As String, ByVal currValu As String, ByVal retuCol As String, Optional ByVal oCol As String = "") As String
		
		' Keys are matched upper-case, so "compcode" and "CompCode" reach the same case.
		memVar = UCase(memVar)
		progName = UCase(progName)
		
        ' Reset the per-call outputs and filter parts before the Select. Cases that never assign
        ' sHelpCond2 or sHelpQuery2 rely on these blanks. An unmatched key falls through with
        ' sHelpExst and sHelpSele both False and returns currValu unchanged.
        sHelpSele = False
		sHelpText = ""
		sHelpExst = False
		' Default caption is the upper-cased key itself, which shows only if a case does not
		' replace it.
		sHelpCapt = memVar
		sHelpRSet = ""
		sHelpCurrValu = currValu
		sHelpCol = 0
		sHelpRetuCol = retuCol
		sHelpCond1 = ""
		sHelpCond2 = ""
		sHelpQuery2 = ""
		' A blank or all-space oCol falls back to DLLModule.sBranCode, so callers can omit the
		' branch argument.
		If Len(Trim(oCol)) <= 0 Then
			oCol = DLLModule.sBranCode
		End If
		
		
		' Each case fills the shared fields, and most build sHelpRSet as query, "where", cond1, a
		' space, cond2, "order by", order. For COMPCODE that gives "select compcode,compdesc from
		' crmcomptypes where (iscancel is null or iscancel<=0) and ctrldetl=2   order by
		' compdesc", with the extra blanks coming from the empty sHelpCond2.
		Select Case memVar
			
			Case "COMPCODE"
				
				sHelpCapt = "Find : CRM Complaint Types"
                sHelpExst = True
                sHelpColWidth = "20,60,"
				sHelpCol = 0
				sHelpDescCol = 1
				sHelpQuery = "select compcode,compdesc from crmcomptypes "
				sHelpCond1 = "(iscancel is null or iscancel<=0) and ctrldetl=2 "
				sHelpCond2 = ""
				sHelpOrder = "compdesc"
				sHelpColName = "compdesc"

                sHelpRSet = sHelpQuery & "where " & sHelpCond1 & " " & sHelpCond2 & " order by " & sHelpOrder
				
			Case "VOCHNO"
                sHelpCapt = "Find : Document"
                sHelpExst = False
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1


                ' InStr returns the 1-based position of the value within the list, and any
                ' non-zero position counts as True, so "JV" (found at 13) opens FindGL. The test
                ' is a substring match on the whole text, not a match against separate list items.
                If InStr("CR,CP,BR,BP,JV,RV,PV,PC,RVC,PVV", sHelpCurrValu) Then

                    ' The dialog is preloaded with the document type and branch and opened
                    ' modally. The instance is not kept after End With, so whatever it picks can
                    ' only come back through the shared fields.
                    With New FindGL
                        .vochtype.Text = sHelpCurrValu
                        .brancode.Text = oCol
                        .ShowDialog()
                    End With
                Else
                    ' Types not found in the list go to FindIC, preloaded the same way.
                    With New FindIC
                        .vochtype.Text = sHelpCurrValu
                        .brancode.Text = oCol
                        .ShowDialog()
                    End With
                End If
                ' currValu carried the document type, not a number: a closed list returns "".
                currValu = ""
            Case "PROJCODE"
				
                sHelpCapt = "Find : CRM Projects"
                sHelpExst = True
                sHelpColWidth = "20,60,"
                sHelpCol = 0
				sHelpDescCol = 1
				sHelpQuery = "select projcode,projdesc from crmprojects "
				sHelpCond1 = "(iscancel is null or iscancel<=0) "
				sHelpCond2 = ""
				sHelpOrder = "projdesc"
				sHelpColName = "projdesc"

                sHelpRSet = sHelpQuery & "where " & sHelpCond1 & " " & sHelpCond2 & " order by " & sHelpOrder
				
			Case "BRANCODE"
				
                sHelpCapt = "Find : Branches"
                sHelpExst = True
                sHelpColWidth = "20,60,"
				sHelpCol = 0
				sHelpDescCol = 1
                ' Users of type S or A see every non-cancelled branch; anyone else sees only
                ' branches linked to their user id through aduserbrans.
                If sUserType = "S" Or sUserType = "A" Then
                    sHelpQuery = "select brancode,brandesc from adbranches "
                    sHelpCond1 = "(iscancel is null or iscancel<=0) "
                Else
                    sHelpQuery = "select a.brancode,a.brandesc from adbranches a inner join aduserbrans b on b.brancode=a.brancode "
                    ' The user id goes through SqlText so a quote in it cannot end the literal
                    ' early.
                    sHelpCond1 = "b.userid='" & SqlText(sUserId) & "' "
                End If
                sHelpCond2 = ""
				sHelpOrder = "brancode"
				sHelpColName = "brandesc"
				
                sHelpRSet = sHelpQuery & "where " & sHelpCond1 & " " & sHelpCond2 & " order by " & sHelpOrder
				
			Case "USERID"
				
                sHelpCapt = "Find : Users"
                sHelpExst = True
                sHelpColWidth = "20,60,"
				sHelpCol = 0
				sHelpDescCol = 1
				sHelpQuery = "select userid,username from adusers "
				sHelpCond1 = "(iscancel is null or iscancel<=0) and (inactive is null or inactive<=0) "
				sHelpCond2 = ""
				sHelpOrder = "userid"
				sHelpColName = "username"

                sHelpRSet = sHelpQuery & "where " & sHelpCond1 & " " & sHelpCond2 & " order by " & sHelpOrder
				
			Case "REFNO"
				
                sHelpCapt = "Find : Reference Documents"
                sHelpExst = True
                sHelpColWidth = "20,60,"
				sHelpCol = 0
				sHelpDescCol = 1
				
				' Table names carry the sYearTag suffix, so this lookup and the other suffixed
				' ones read the table for that tag.
				sHelpQuery = "select vochno,vochdate,remarks from glmast" & sYearTag & " "
				' Here currValu is the voucher type to list, not a current number. Val turns the
				' branch code into a number, so "12" gives brancode=12 and non-numeric text gives
				' 0.
				sHelpCond1 = "(iscancel is null or iscancel<=0) and brancode=" & Val(oCol) & " and vochtype='" & SqlText(currValu) & "' "
				sHelpCond2 = ""
				sHelpOrder = "vochno"
				sHelpColName = "vochno"
				
				sHelpRSet = sHelpQuery & "where " & sHelpCond1 & " " & sHelpCond2 & " order by " & sHelpOrder
				
			Case "HDSKCODE"
				
                sHelpCapt = "Find : Helpdesk Team "
                sHelpExst = True
                sHelpColWidth = "20,60,"
				sHelpCol = 0
				sHelpDescCol = 1
				
				sHelpQuery = "select acctcode,acctdesc from glaccts" & sYearTag & " "
				' The glaccts lookups share one filter and differ only in the accttype list:
				' HELPDESK TEAM here, then EMPLOYEES, CUSTOMERS and VENDORS, CUSTOMERS, VENDORS,
				' SALES PERSONS, or no type restriction for ACCTCODE.
				sHelpCond1 = "(iscancel is null or iscancel<=0) and brancode=" & Val(oCol) & " and (inactive is null or inactive<=0) and ctrldetl=2 and accttype in('HELPDESK TEAM') "
				sHelpCond2 = ""
				sHelpOrder = "acctdesc"
				sHelpColName = "acctdesc"

                sHelpRSet = sHelpQuery & "where " & sHelpCond1 & " " & sHelpCond2 & " order by " & sHelpOrder
				
			Case "EMPCODE"
				
                sHelpCapt = "Find : Employees "
                sHelpExst = True
                sHelpColWidth = "20,60,"
				sHelpCol = 0
				sHelpDescCol = 1
				
				sHelpQuery = "select acctcode,acctdesc from glaccts" & sYearTag & " "
				sHelpCond1 = "(iscancel is null or iscancel<=0) and brancode=" & Val(oCol) & " and (inactive is null or inactive<=0) and ctrldetl=2 and accttype in('EMPLOYEES') "
				sHelpCond2 = ""
				sHelpOrder = "acctdesc"
				sHelpColName = "acctdesc"

                sHelpRSet = sHelpQuery & "where " & sHelpCond1 & " " & sHelpCond2 & " order by " & sHelpOrder
				
			Case "CTRLCODE"
				
                sHelpCapt = "Find : G/L Controls "
                sHelpExst = True
                sHelpColWidth = "20,60,"
				sHelpCol = 0
				sHelpDescCol = 1
				
				sHelpQuery = "select ctrlcode,ctrldesc from glcontrols" & sYearTag & " "
				sHelpCond1 = "(iscancel is null or iscancel<=0) and (inactive is null or inactive<=0) "
				sHelpCond2 = ""
				sHelpOrder = "ctrldesc"
				sHelpColName = "ctrldesc"

                sHelpRSet = sHelpQuery & "where " & sHelpCond1 & " " & sHelpCond2 & " order by " & sHelpOrder
				
			Case "CLASSCODE"
				
                sHelpCapt = "Find : Assets Classes "
                sHelpExst = True
                sHelpColWidth = "20,60,"
				sHelpCol = 0
				sHelpDescCol = 1
				
				sHelpQuery = "select classcode,classdesc from amclasses "
				sHelpCond1 = "(iscancel is null or iscancel<=0) "
				sHelpCond2 = ""
				sHelpOrder = "classdesc"
				sHelpColName = "classdesc"

                sHelpRSet = sHelpQuery & "where " & sHelpCond1 & " " & sHelpCond2 & " order by " & sHelpOrder
				
			Case "PRTYCODE"
				
                sHelpCapt = "Find : Parties"
                sHelpExst = True
                sHelpColWidth = "20,60,"
				sHelpCol = 0
				sHelpDescCol = 1
				
				sHelpQuery = "select acctcode,acctdesc from glaccts" & sYearTag & " "
				sHelpCond1 = "(iscancel is null or iscancel<=0) and brancode=" & Val(oCol) & " and (inactive is null or inactive<=0) and ctrldetl=2 and accttype in('CUSTOMERS','VENDORS') "
				sHelpCond2 = ""
				sHelpOrder = "acctdesc"
				sHelpColName = "acctdesc"

                sHelpRSet = sHelpQuery & "where " & sHelpCond1 & " " & sHelpCond2 & " order by " & sHelpOrder
				
			Case "CUSTCODE"
				
                sHelpCapt = "Find : Customers"
                sHelpExst = True
                sHelpColWidth = "20,60,"
				sHelpCol = 0
				sHelpDescCol = 1
				
				sHelpQuery = "select acctcode,acctdesc from glaccts" & sYearTag & " "
				sHelpCond1 = "(iscancel is null or iscancel<=0) and brancode=" & Val(oCol) & " and (inactive is null or inactive<=0) and ctrldetl=2 and accttype in('CUSTOMERS') "
				sHelpCond2 = ""
				sHelpOrder = "acctdesc"
				sHelpColName = "acctdesc"

                sHelpRSet = sHelpQuery & "where " & sHelpCond1 & " " & sHelpCond2 & " order by " & sHelpOrder
				
			Case "VENDCODE"
				
                sHelpCapt = "Find : Vendors"
                sHelpExst = True
                sHelpColWidth = "20,60,"
				sHelpCol = 0
				sHelpDescCol = 1
				
				sHelpQuery = "select acctcode,acctdesc from glaccts" & sYearTag & " "
				sHelpCond1 = "(iscancel is null or iscancel<=0) and brancode=" & Val(oCol) & " and (inactive is null or inactive<=0) and ctrldetl=2 and accttype in('VENDORS') "
				sHelpCond2 = ""
				sHelpOrder = "acctdesc"
				sHelpColName = "acctdesc"

                sHelpRSet = sHelpQuery & "where " & sHelpCond1 & " " & sHelpCond2 & " order by " & sHelpOrder
				
			Case "SPERCODE"
				
                sHelpCapt = "Find : Sales Persons"
                sHelpExst = True
                sHelpColWidth = "20,60,"
				sHelpCol = 0
				sHelpDescCol = 1

				sHelpQuery = "select acctcode,acctdesc from glaccts" & sYearTag & " "
				sHelpCond1 = "(iscancel is null or iscancel<=0) and brancode=" & Val(oCol) & " and (inactive is null or inactive<=0) and ctrldetl=2 and accttype in('SALES PERSONS') "
				sHelpCond2 = ""
				sHelpOrder = "acctdesc"
				sHelpColName = "acctdesc"

                sHelpRSet = sHelpQuery & "where " & sHelpCond1 & " " & sHelpCond2 & " order by " & sHelpOrder
				
			Case "ACCTCODE"
				
                sHelpCapt = "Find : Accounts"
                sHelpExst = True
                sHelpColWidth = "20,60,"
				sHelpCol = 0
				sHelpDescCol = 1
				
				sHelpQuery = "select acctcode,acctdesc from glaccts" & sYearTag & " "
				sHelpCond1 = "(iscancel is null or iscancel<=0) and brancode=" & Val(oCol) & " and (inactive is null or inactive<=0) and ctrldetl=2 "
				sHelpCond2 = ""
				sHelpOrder = "acctdesc"
				sHelpColName = "acctdesc"

                sHelpRSet = sHelpQuery & "where " & sHelpCond1 & " " & sHelpCond2 & " order by " & sHelpOrder
				
			Case "CASHCODE"
				
                sHelpCapt = "Find : Cash Accounts"
                sHelpExst = True
                sHelpColWidth = "20,60,"
				sHelpCol = 0
				sHelpDescCol = 1

				
				sHelpQuery = "select acctcode,acctdesc from glaccts" & sYearTag & " "
				sHelpCond1 = "(iscancel is null or iscancel<=0) and brancode=" & Val(oCol) & " and (inactive is null or inactive<=0) and ctrldetl=2 "
				' The LIKE patterns match any account type containing CASH, BANK or PETTYCASH
				' anywhere in it. This case, BANKCODE and PETTYCASH never assign sHelpCond2, so it
				' stays empty from the reset on entry.
				sHelpCond1 = sHelpCond1 & "and (accttype like '%CASH%' or accttype like '%BANK%' or accttype like '%PETTYCASH%') "
				sHelpOrder = "acctdesc"
				sHelpColName = "acctdesc"

                sHelpRSet = sHelpQuery & "where " & sHelpCond1 & " " & sHelpCond2 & " order by " & sHelpOrder
				
			Case "BANKCODE"
				
                sHelpCapt = "Find : Bank Accounts"
                sHelpExst = True
                sHelpColWidth = "20,60,"
				sHelpCol = 0
				sHelpDescCol = 1

				
				sHelpQuery = "select acctcode,acctdesc from glaccts" & sYearTag & " "
				sHelpCond1 = "(iscancel is null or iscancel<=0) and brancode=" & Val(oCol) & " and (inactive is null or inactive<=0) and ctrldetl=2 "
				sHelpCond1 = sHelpCond1 & "and (accttype like '%BANK%') "
				sHelpOrder = "acctdesc"
				sHelpColName = "acctdesc"

                sHelpRSet = sHelpQuery & "where " & sHelpCond1 & " " & sHelpCond2 & " order by " & sHelpOrder
				
			Case "PETTYCASH"
				
                sHelpCapt = "Find : PETTYCASH Accounts"
                sHelpExst = True
                sHelpColWidth = "20,60,"
				sHelpCol = 0
				sHelpDescCol = 1
				
				sHelpQuery = "select acctcode,acctdesc from glaccts" & sYearTag & " "
				sHelpCond1 = "(iscancel is null or iscancel<=0) and brancode=" & Val(oCol) & " and (inactive is null or inactive<=0) and ctrldetl=2 "
				sHelpCond1 = sHelpCond1 & "and (accttype like '%PETTYCASH%') "
				sHelpOrder = "acctdesc"
				sHelpColName = "acctdesc"

                sHelpRSet = sHelpQuery & "where " & sHelpCond1 & " " & sHelpCond2 & " order by " & sHelpOrder
				
			Case "DEPTCODE"
				
                sHelpCapt = "Find : Departments"
                sHelpExst = True
                sHelpColWidth = "20,60,"
				sHelpCol = 0
				sHelpDescCol = 1
				
				sHelpQuery = "select deptcode,deptdesc from icdept" & sYearTag & " "
				sHelpCond1 = "(iscancel is null or iscancel<=0) and brancode=" & Val(oCol) & " "
				sHelpCond2 = ""
				sHelpOrder = "deptdesc"
				sHelpColName = "deptdesc"

                sHelpRSet = sHelpQuery & "where " & sHelpCond1 & " " & sHelpCond2 & " order by " & sHelpOrder
			Case "LOCACODE"
				
                sHelpCapt = "Find : Material Locations"
                sHelpExst = True
                sHelpColWidth = "20,60,"
				sHelpCol = 0
				sHelpDescCol = 1
				
				sHelpQuery = "select locacode,locadesc from icloca" & sYearTag & " "
				sHelpCond1 = "(iscancel is null or iscancel<=0) and brancode=" & Val(oCol) & " "
				sHelpCond2 = ""
				sHelpOrder = "locadesc"
				sHelpColName = "locadesc"

                sHelpRSet = sHelpQuery & "where " & sHelpCond1 & " " & sHelpCond2 & " order by " & sHelpOrder
            Case "ITEMCODE"
                sHelpCapt = "Find : Items"
                ' Items use FindItems rather than FindWind, yet the query is still built into the
                ' shared fields first, so they describe this lookup while FindItems is open.
                ' currValu is not cleared, so closing without a pick returns the code passed in.
                sHelpExst = False
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1

                sHelpQuery = "select itemcode,itemdesc from icitems" & sYearTag & " "
                sHelpCond1 = "(iscancel is null or iscancel<=0) and brancode=" & Val(oCol) & " "
                sHelpCond2 = ""
                sHelpOrder = "itemdesc"
                sHelpColName = "itemdesc"
                sHelpRSet = sHelpQuery & "where " & sHelpCond1 & " " & sHelpCond2 & " order by " & sHelpOrder

                ' FindItems is preloaded with the current item code as search text and with the
                ' branch.
                With New FindItems
                    .finditemcode.Text = sHelpCurrValu
                    .brancode.Text = oCol
                    .ShowDialog()
                End With
            Case "PRODCODE"
				
                sHelpCapt = "Find : Products"
                sHelpExst = True
                sHelpColWidth = "20,60,"
				sHelpCol = 0
				sHelpDescCol = 1
				sHelpQuery = "select prodcode,proddesc from icproducts "
				sHelpCond1 = "(iscancel is null or iscancel<=0) "
				sHelpCond2 = ""
				sHelpOrder = "proddesc"
				sHelpColName = "proddesc"

                sHelpRSet = sHelpQuery & "where " & sHelpCond1 & " " & sHelpCond2 & " order by " & sHelpOrder
				
			Case "ITEMBRAND"
				
                sHelpCapt = "Find : Item Brands"
                sHelpExst = True
                sHelpColWidth = "20,60,"
				sHelpCol = 0
				sHelpDescCol = 1
				sHelpQuery = "select brandcode,branddesc from icitembrands "
				sHelpCond1 = "(iscancel is null or iscancel<=0) "
				sHelpCond2 = ""
				sHelpOrder = "branddesc"
				sHelpColName = "branddesc"

                sHelpRSet = sHelpQuery & "where " & sHelpCond1 & " " & sHelpCond2 & " order by " & sHelpOrder

            Case "SQUOTENO"

                sHelpCapt = "Find : Quotations"
                sHelpExst = True
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1
                ' The grouped document lookups list one row per voucher with its summed line
                ' amounts and the account name. The parenthesised first join nests
                ' glmast-to-ictran before the glaccts join is applied.
                sHelpQuery = "select a.vochno as RefNo,a.vochdate as RefDate,"
                ' With a left join, a voucher that has no ictran rows still appears, and its
                ' summed amount is null.
                sHelpQuery = sHelpQuery & "sum(b.netamnt) as InvAmount,c.acctdesc as Customer "
                sHelpQuery = sHelpQuery & "from (glmast" & sYearTag & " a "
                sHelpQuery = sHelpQuery & "left join ictran" & sYearTag & " b " & _
                    "on b.brancode=a.brancode and b.vochtype=a.vochtype and b.vochno=a.vochno) "
                sHelpQuery = sHelpQuery & "left join glaccts" & sYearTag & " c " & _
                    "on c.acctcode=a.corrcode and c.brancode=a.brancode "
                ' Every non-aggregated select column must appear here, which is why the group by
                ' repeats vochno, vochdate and acctdesc.
                sHelpQuery2 = "group by a.vochno,a.vochdate,c.acctdesc "
                sHelpCond1 = "(a.iscancel is null or a.iscancel<=0) and a.brancode=" & Val(oCol) & " "
                sHelpCond1 = sHelpCond1 & "and a.vochtype in('SQT') "
                sHelpCond2 = ""
                sHelpOrder = "a.vochno"
                sHelpColName = "a.vochno"

                sHelpRSet = sHelpQuery
                ' sHelpCond1 is always set just above, so the where clause is always added; the
                ' test would only skip it if both filters were blank.
                If Len(Trim(sHelpCond1)) <> 0 Or Len(Trim(sHelpCond2)) <> 0 Then
                    sHelpRSet = sHelpRSet & " where " & sHelpCond1 & " " & sHelpCond2
                End If
                ' Grouping goes after the filter and before ordering, e.g. "... and a.vochtype
                ' in('SQT')   group by a.vochno,a.vochdate,c.acctdesc  order by a.vochno".
                sHelpRSet = sHelpRSet & " " & sHelpQuery2 & " order by " & sHelpOrder
                ' Clearing currValu makes a cancelled search return "" instead of the field's
                ' prior text.
                currValu = ""

            Case "SORDERNO"

                sHelpCapt = "Find : S/Orders"
                sHelpExst = True
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1
                sHelpQuery = "select a.vochno as RefNo,a.vochdate as RefDate,"
                sHelpQuery = sHelpQuery & "sum(b.netamnt) as InvAmount,c.acctdesc as Customer "
                sHelpQuery = sHelpQuery & "from (glmast" & sYearTag & " a "
                sHelpQuery = sHelpQuery & "left join ictran" & sYearTag & " b " & _
                    "on b.brancode=a.brancode and b.vochtype=a.vochtype and b.vochno=a.vochno) "
                sHelpQuery = sHelpQuery & "left join glaccts" & sYearTag & " c " & _
                    "on c.acctcode=a.corrcode and c.brancode=a.brancode "
                sHelpQuery2 = "group by a.vochno,a.vochdate,c.acctdesc "
                sHelpCond1 = "(a.iscancel is null or a.iscancel<=0) and a.brancode=" & Val(oCol) & " "
                sHelpCond1 = sHelpCond1 & "and a.vochtype in('SOR') "
                sHelpCond2 = ""
                sHelpOrder = "a.vochno"
                sHelpColName = "a.vochno"

                sHelpRSet = sHelpQuery
                If Len(Trim(sHelpCond1)) <> 0 Or Len(Trim(sHelpCond2)) <> 0 Then
                    sHelpRSet = sHelpRSet & " where " & sHelpCond1 & " " & sHelpCond2
                End If
                sHelpRSet = sHelpRSet & " " & sHelpQuery2 & " order by " & sHelpOrder
                currValu = ""

            Case "SLS_SINVNO"

                sHelpCapt = "Find : Invoices"
                sHelpExst = True
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1
                sHelpQuery = "select a.vochno as RefNo,a.vochdate as RefDate,"
                sHelpQuery = sHelpQuery & "sum(b.netamnt) as InvAmount,c.acctdesc as Customer "
                sHelpQuery = sHelpQuery & "from (glmast" & sYearTag & " a "
                sHelpQuery = sHelpQuery & "left join ictran" & sYearTag & " b " & _
                    "on b.brancode=a.brancode and b.vochtype=a.vochtype and b.vochno=a.vochno) "
                sHelpQuery = sHelpQuery & "left join glaccts" & sYearTag & " c " & _
                    "on c.brancode=a.brancode and c.acctcode=a.corrcode "
                sHelpQuery2 = "group by a.vochno,a.vochdate,c.acctdesc "
                sHelpCond1 = "(a.iscancel is null or a.iscancel<=0) and a.brancode=" & Val(oCol) & " "
                sHelpCond1 = sHelpCond1 & "and a.vochtype in('SLS') "
                sHelpCond2 = ""
                sHelpOrder = "a.vochno"
                sHelpColName = "a.vochno"

                sHelpRSet = sHelpQuery
                If Len(Trim(sHelpCond1)) <> 0 Or Len(Trim(sHelpCond2)) <> 0 Then
                    sHelpRSet = sHelpRSet & " where " & sHelpCond1 & " " & sHelpCond2
                End If
                sHelpRSet = sHelpRSet & " " & sHelpQuery2 & " order by " & sHelpOrder
                currValu = ""
            Case "CSL_SINVNO"

                sHelpCapt = "Find : Invoices"
                sHelpExst = True
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1
                sHelpQuery = "select a.vochno as RefNo,a.vochdate as RefDate,"
                sHelpQuery = sHelpQuery & "sum(b.netamnt) as InvAmount,c.acctdesc as Customer "
                sHelpQuery = sHelpQuery & "from (glmast" & sYearTag & " a "
                sHelpQuery = sHelpQuery & "left join ictran" & sYearTag & " b " & _
                    "on b.brancode=a.brancode and b.vochtype=a.vochtype and b.vochno=a.vochno) "
                sHelpQuery = sHelpQuery & "left join glaccts" & sYearTag & " c " & _
                    "on c.brancode=a.brancode and c.acctcode=a.corrcode "
                sHelpQuery2 = "group by a.vochno,a.vochdate,c.acctdesc "
                sHelpCond1 = "(a.iscancel is null or a.iscancel<=0) and a.brancode=" & Val(oCol) & " "
                sHelpCond1 = sHelpCond1 & "and a.vochtype in('CSL') "
                sHelpCond2 = ""
                sHelpOrder = "a.vochno"
                sHelpColName = "a.vochno"

                sHelpRSet = sHelpQuery
                If Len(Trim(sHelpCond1)) <> 0 Or Len(Trim(sHelpCond2)) <> 0 Then
                    sHelpRSet = sHelpRSet & " where " & sHelpCond1 & " " & sHelpCond2
                End If
                sHelpRSet = sHelpRSet & " " & sHelpQuery2 & " order by " & sHelpOrder
                currValu = ""

            Case "SALES_REFNO"

                sHelpCapt = "Find : Sales Invoices"
                sHelpExst = True
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1
                ' RefNo joins type and number with a hyphen, e.g. type CSL and number 0012 give
                ' "CSL-0012", so invoices of both types stay distinct in one list. vochtype is
                ' added to the group by for the same reason.
                sHelpQuery = "select a.vochtype+'-'+a.vochno as RefNo,a.vochdate as RefDate,sum(b.netamnt) as InvAmount,c.acctdesc as Customer "
                sHelpQuery = sHelpQuery & "from (glmast" & sYearTag & " a left join ictran" & sYearTag & " b " & _
                    "on b.brancode=a.brancode and b.vochtype=a.vochtype and b.vochno=a.vochno) "
                sHelpQuery = sHelpQuery & "left join glaccts" & sYearTag & " c " & _
                    "on c.brancode=a.brancode and c.acctcode=a.corrcode "
                sHelpQuery2 = "group by a.vochtype,a.vochno,a.vochdate,c.acctdesc "
                sHelpCond1 = "(a.iscancel is null or a.iscancel<=0) and a.vochtype in('CSL','SLS') and a.brancode=" & Val(oCol) & " "
                ' A non-blank currValu is read as an account code and narrows the list to
                ' documents whose corrcode equals it. A blank value lists every matching document
                ' for the branch.
                If Len(Trim(currValu)) <> 0 Then
                    sHelpCond1 = sHelpCond1 & "and a.corrcode='" & SqlText(currValu) & "' "
                End If
                sHelpCond2 = ""
                sHelpOrder = "a.vochno"
                sHelpColName = "a.vochno"

                sHelpRSet = sHelpQuery
                If Len(Trim(sHelpCond1)) <> 0 Or Len(Trim(sHelpCond2)) <> 0 Then
                    sHelpRSet = sHelpRSet & " where " & sHelpCond1 & " " & sHelpCond2
                End If
                sHelpRSet = sHelpRSet & " " & sHelpQuery2 & " order by " & sHelpOrder
                currValu = ""

            Case "PURCHASE_REFNO"

                sHelpCapt = "Find : Purchase Invoices"
                sHelpExst = True
                sHelpColWidth = "20,60,"
                sHelpCol = 0
                sHelpDescCol = 1
                sHelpQuery = "select a.vochtype+'-'+a.vochno as RefNo,a.vochdate as RefDate,sum(b.netamnt) as InvAmount,c.acctdesc as Customer "
                sHelpQuery = sHelpQuery & "from (glmast" & sYearTag & " a left join ictran" & sYearTag & " b " & _
                    "on b.brancode=a.brancode and b.vochtype=a.vochtype and b.vochno=a.vochno) "
                sHelpQuery = sHelpQuery & "left join glaccts" & sYearTag & " c " & _
                    "on c.brancode=a.brancode and c.acctcode=a.corrcode "
                sHelpQuery2 = "group by a.vochtype,a.vochno,a.vochdate,c.acctdesc "
                ' Same shape as SALES_REFNO but limited to PUR documents. currValu again acts as
                ' an optional account filter and is cleared afterwards.
                sHelpCond1 = "(a.iscancel is null or a.iscancel<=0) and a.vochtype='PUR' and a.brancode=" & Val(oCol) & " "
                If Len(Trim(currValu)) <> 0 Then
                    sHelpCond1 = sHelpCond1 & "and a.corrcode='" & SqlText(currValu) & "' "
                End If
                sHelpCond2 = ""
                sHelpOrder = "a.vochno"
                sHelpColName = "a.vochno"

                sHelpRSet = sHelpQuery
                If Len(Trim(sHelpCond1)) <> 0 Or Len(Trim(sHelpCond2)) <> 0 Then
                    sHelpRSet = sHelpRSet & " where " & sHelpCond1 & " " & sHelpCond2
                End If
                sHelpRSet = sHelpRSet & " " & sHelpQuery2 & " order by " & sHelpOrder
                currValu = ""

        End Select
		
		' Only cases that set sHelpExst reach FindWind. It is created without arguments, so it is
		' given nothing beyond the shared fields set above.
		If sHelpExst Then
			
			Dim findForm As New FindWind
			findForm.ShowDialog()
			
		End If

		' A pick from any dialog wins. Otherwise the function returns currValu, which is the
		' caller's text, or "" for the cases that cleared it.
		If sHelpSele = True Then
			HelpShow = sHelpText
		Else
			HelpShow = currValu
		End If
		
	End Function
	
End Module
