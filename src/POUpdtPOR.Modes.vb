' Lets a user add, edit, cancel or close a document on this form, switching the controls and
' buttons between a viewing state and an editing state. AddMode carries that state: New and Edit
' set it, ActiForm and ButtRefr read it to decide what is usable, and a successful cancel or close
' resets it. Cancel and close update the database directly by voucher type, number and branch.
' After either succeeds, InitReco is called to reload the form.
Imports MySql.Data.MySqlClient

Partial Public Class POUpdtPOR
    Inherits System.Windows.Forms.Form

    Dim CurRec As VariantType
    ''' <summary>
    ''' VariantType is used as a plain flag here. Empty (0) means viewing, and New and Edit set Null
    ''' (1), so every "AddMode &gt;= 1" test below means adding or editing.
    ''' </summary>
    Dim AddMode As VariantType
    ''' <summary>
    ''' Counts failed cancel or close attempts. While it is above zero, cmdDel and cmdStatus return
    ''' before asking anything.
    ''' </summary>
    Dim misErrors As VariantType
    Dim ActiInit As VariantType
    ' Today's date, or the last saved order's date; RefrForm gives it to a new order.
    Dim mCurrDate As Date

    Dim MQuery As String
    Dim mErrMessage As String

    ''' <summary>
    ''' Permission flags that ButtRefr combines with the mode and the current record.
    ''' </summary>
    Private AlowAdd As Boolean
    Private AlowEdt As Boolean
    Private AlowDel As Boolean
    Private AlowPrnt As Boolean

    ''' <summary>
    ''' Applies the current mode to the controls. In view mode, fields are read-only and the
    ''' item-entry and stock controls are hidden. Then it refreshes the buttons.
    ''' </summary>
    Private Sub ActiForm()
        Dim mColIndx As Integer

        TabControl1.SelectedTab = TabPage1

        If AddMode >= 1 Then
            vochdate.Enabled = True
        Else
            vochdate.Enabled = False
        End If

        corrcode.ReadOnly = AddMode < 1
        h_corrcode.Enabled = AddMode >= 1

        itemdesc.Visible = AddMode >= 1
        itemcode.Visible = AddMode >= 1

        GridStock.Visible = AddMode >= 1

        remarks.ReadOnly = AddMode < 1

        txtpkngunit.Visible = AddMode >= 1
        txtpacksize.Visible = AddMode >= 1
        txtwtpunit.Visible = AddMode >= 1


        pkngunit.Visible = AddMode >= 1
        packsize.Visible = AddMode >= 1
        measunit.Visible = AddMode >= 1

        cartamnt.ReadOnly = AddMode < 1

        invdisca.ReadOnly = AddMode < 1
        invdiscp.ReadOnly = AddMode < 1
        remarksheading.ReadOnly = AddMode < 1

        shipmethod.ReadOnly = AddMode < 1
        shipterms.ReadOnly = AddMode < 1
        payterms.ReadOnly = AddMode < 1
        deliverydate.ReadOnly = AddMode < 1
        deliveryplace.ReadOnly = AddMode < 1

        DataGridView1.ReadOnly = AddMode < 1

        BAdd1.Enabled = AddMode >= 1
        BDel1.Enabled = AddMode >= 1
        ' If the grid has no current row, reading its cells fails. Errors here are skipped rather
        ' than stopping the method, so ButtRefr still runs.
        On Error Resume Next
        If AddMode >= 1 Then

            If IsDBNull(DataGridView1.CurrentRow.Cells("itemcode").Value) Then
                ' The number 0 is converted implicitly, so the box shows "0" for a row with no
                ' item code.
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

        End If
        On Error GoTo 0

        ButtRefr()
        ' Focus goes to the date only in add or edit mode. That is also the only time the date is
        ' enabled.
        If AddMode <> VariantType.Empty And vochdate.Enabled = True Then
            vochdate.Focus()
        End If

    End Sub
    ''' <summary>
    ''' Disables every button except Exit, then enables the ones the mode allows.
    ''' </summary>
    Private Sub ButtRefr()
        cmdNew.Enabled = False
        cmdEdt.Enabled = False
        cmdDel.Enabled = False
        cmdSav.Enabled = False
        cmdRev.Enabled = False
        cmdExt.Enabled = True
        cmdPrnt.Enabled = False
        cmdPrev.Enabled = False
        cmdNext.Enabled = False


        If AddMode = VariantType.Empty Then
            cmdNew.Enabled = AlowAdd
            ' Edit, Delete and Print need the permission, a loaded record (CurRec > 0) and a
            ' hidden isCancel. So a cancelled document cannot be edited, cancelled again or
            ' printed.
            cmdEdt.Enabled = AlowEdt And CurRec > 0 And isCancel.Visible = False
            cmdDel.Enabled = AlowDel And CurRec > 0 And isCancel.Visible = False
            cmdPrnt.Enabled = AlowPrnt And (CurRec > 0 And isCancel.Visible = False)
            cmdSav.Enabled = False
            cmdRev.Enabled = False
            cmdExt.Enabled = True
            ' Browsing to other records is possible only while viewing.
            cmdPrev.Enabled = True
            cmdNext.Enabled = True
        Else
            ' While adding or editing, only Save, Revert and Exit are usable.
            cmdSav.Enabled = True
            cmdRev.Enabled = True
        End If

    End Sub
    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNew.Click
        TabControl1.SelectedTab = TabPage1

        ' A second click while already adding or editing does nothing.
        If AddMode = VariantType.Empty Then
            AddMode = VariantType.Null
            CurRec = VariantType.Empty
            InitReco()
        End If

    End Sub

    Private Sub cmdEdt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdt.Click
        TabControl1.SelectedTab = TabPage1

        ' Edit keeps the current record. ActiForm runs either way so the controls match the mode.
        If AddMode = VariantType.Empty Then
            AddMode = VariantType.Null
        End If
        ActiForm()

    End Sub
    ''' <summary>
    ''' Sets the header's docstatus to CLOSED, together with the user and time. It works only while
    ''' viewing.
    ''' </summary>
    Private Sub cmdStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        TabControl1.SelectedTab = TabPage1

        If AddMode <> VariantType.Empty Then Exit Sub

        Dim x

        If misErrors > 0 Then Exit Sub

        x = MsgBox("Are You Sure, Mark { CLOSED } this Document ?", vbYesNo, "Question")
        If x <> vbYes Then
            Exit Sub
        End If

        misErrors = VariantType.Empty
        mErrMessage = ""

        ' sYearTag is appended to the table name, so the update targets the glmast table with that
        ' suffix.
        MQuery = "Update glmast" & sYearTag & " set docstatus='" & "CLOSED" & "',"
        MQuery = MQuery & "updtuser='" & MySqlHelper.EscapeString(sUserId) & "',"
        ' The timestamp is written as text in "yyyy/MM/dd HH:mm" form.
        MQuery = MQuery & "updtdate='" & Format(Now, "yyyy/MM/dd HH:mm") & "' where "
        ' Val turns non-numeric branch text into 0, so the filter then matches branch 0.
        MQuery = MQuery & "brancode=" & Val(brancode.Text) & " and "
        MQuery = MQuery & "vochtype='" & MySqlHelper.EscapeString(vochtype.Text) & "' and "
        MQuery = MQuery & "vochno='" & MySqlHelper.EscapeString(vochno.Text) & "' "

        ' exec_sql returns a message. Trimmed, a blank message counts as success and anything else
        ' as failure.
        mErrMessage = exec_sql(dsnCompType, dsnCompStr, MQuery)

        ' On failure, the mode and fields stay as they are, and the message is kept in txtMessage.
        If Len(Trim(mErrMessage)) > 0 Then
            misErrors = misErrors + 1
            txtMessage.Text = mErrMessage
            MsgBox("Saving Failed ...... " & Trim(mErrMessage))
            Exit Sub
        End If

        MsgBox("Document has been marked as CLOSED -- Seccessfully!")

        ' The number is cleared before InitReco so the closed document is not shown as the current
        ' one.
        vochno.Text = ""


        AddMode = VariantType.Empty
        CurRec = VariantType.Empty

        InitReco()
    End Sub

    ''' <summary>
    ''' Cancels rather than deletes. Rows stay in ictran, gltran and glmast with iscancel set to 1.
    ''' </summary>
    Private Sub cmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDel.Click
        TabControl1.SelectedTab = TabPage1

        If AddMode = VariantType.Empty Then
            Dim x

            If misErrors > 0 Then Exit Sub

            x = MsgBox("Are You Sure, Cancel this document ?", vbYesNo, "Question")
            If x <> vbYes Then
                Exit Sub
            End If

            ' Reset only after the user confirms, so the error count is cleared solely for this
            ' attempt.
            misErrors = VariantType.Empty
            mErrMessage = ""

            ' Cancellation marks stock lines, then ledger lines, then the document header, in one
            ' transaction. Each step runs only if the one before it returned no error message, so
            ' the first error is the one kept and reported, and all three are rolled back.
            BeginTran(dsnCompType, dsnCompStr)
            MQuery = "Update ictran" & sYearTag & " set "
            MQuery = MQuery & "iscancel=1 "
            MQuery = MQuery & "Where vochtype='" & MySqlHelper.EscapeString(vochtype.Text) & "' and vochno='" & MySqlHelper.EscapeString(vochno.Text) & "' and brancode=" & Val(brancode.Text) & " "
            mErrMessage = exec_sql(dsnCompType, dsnCompStr, MQuery)

            If Len(Trim(mErrMessage)) <= 0 Then
                MQuery = "Update gltran" & sYearTag & " set "
                MQuery = MQuery & "iscancel=1 "
                MQuery = MQuery & "Where vochtype='" & MySqlHelper.EscapeString(vochtype.Text) & "' and vochno='" & MySqlHelper.EscapeString(vochno.Text) & "' and brancode=" & Val(brancode.Text) & " "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, MQuery)
            End If

            If Len(Trim(mErrMessage)) <= 0 Then
                MQuery = "Update glmast" & sYearTag & " set "
                MQuery = MQuery & "iscancel=1,"
                MQuery = MQuery & "cancuser='" & MySqlHelper.EscapeString(sUserId) & "',"
                MQuery = MQuery & "cancdate='" & Format(Now, "yyyy/MM/dd HH:mm") & "' "
                MQuery = MQuery & "Where vochtype='" & MySqlHelper.EscapeString(vochtype.Text) & "' and vochno='" & MySqlHelper.EscapeString(vochno.Text) & "' and brancode=" & Val(brancode.Text) & " "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, MQuery)
            End If

            ' EndTran receives the message from the steps and returns the final message. The
            ' checks below use that returned value.
            mErrMessage = EndTran(mErrMessage)
            ' RemoveGLLink runs only when EndTran returned no message. It runs after the
            ' transaction, so it is not part of it.
            If Len(Trim(mErrMessage)) <= 0 Then RemoveGLLink(brancode.Text, vochtype.Text, vochno.Text)

            ' A failed cancellation leaves the form on the same document and increases misErrors,
            ' which blocks further cancel attempts.
            If Len(Trim(mErrMessage)) > 0 Then
                misErrors = misErrors + 1
                txtMessage.Text = mErrMessage
                MsgBox("Cancellation Failed ...... " & Trim(mErrMessage))
                Exit Sub
            End If

            MsgBox("Document Cancelled Seccessfully!")

            ' On success, the form goes back to viewing with no current record, and InitReco
            ' reloads it.
            vochno.Text = ""
            AddMode = VariantType.Empty
            CurRec = VariantType.Empty
            InitReco()
        End If

    End Sub

End Class
