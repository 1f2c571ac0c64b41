' Windows form that opens a voucher of the type given in sFormpara for the current branch and
' fills its header from the glmast table for the year tag in sYearTag. Load sets the caption and
' the add, edit, delete and print rights, and takes a linked voucher number if one is passed in.
' It then calls InitReco, which checks whether that voucher exists and marks CurRec. RefrForm
' clears or loads the header from CurRec and AddMode, looks up the party name and phone in glaccts
' by corrcode, and then refreshes the grid and totals. Pressing Enter in most input controls moves
' focus as Tab does.
Imports MySql.Data.MySqlClient
Imports System.IO
Partial Public Class POUpdtPOR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' RefrForm sets this to 0 and then fills it from the glmast column of the same name only when
    ''' that column is not null, so a null keeps the 0; invdisca below works the same way.
    ''' </summary>
    Friend WithEvents invdiscp As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdViewUnInvoiced As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents brancode As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Gets today's date for a new voucher and the saved vochdate for an existing one.
    ''' </summary>
    Friend WithEvents vochdate As System.Windows.Forms.DateTimePicker
    Friend WithEvents vochtype As System.Windows.Forms.TextBox
    Friend WithEvents vochno As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents remarks As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents tqty As System.Windows.Forms.TextBox
    Friend WithEvents tstaxamnt As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents invdisca As System.Windows.Forms.TextBox
    Friend WithEvents gnetamnt As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents remarksheading As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents shipmethod As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents shipterms As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents deliverydate As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents payterms As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents deliveryplace As System.Windows.Forms.TextBox
    Friend WithEvents cmdPrnt As System.Windows.Forms.ToolStripButton

    ''' <summary>
    ''' Turns Enter into Tab for the listed control types by matching the upper-cased type name of
    ''' the focused control; every other key and control type goes to the base handler.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean

        ' The key is read from the message's WParam, which carries the virtual key code without
        ' modifier flags, so Shift+Enter or Ctrl+Enter also lands in the Return case.
        Select Case CType(msg.WParam.ToInt32, Keys)

            Case Keys.Return

                ' Matching is on the exact runtime type name, so a control derived from TextBox or
                ' another listed type has a different name and falls to Case Else.
                Select Case ActiveControl.GetType.Name.ToUpper

                    Case "NumericUpDown".ToUpper
                        ' Returning True marks the key as handled, so the control never receives
                        ' the Enter itself.
                        Call SendKeys.Send("{tab}")
                        Return True

                    Case "TextBox".ToUpper
                        Call SendKeys.Send("{tab}")
                        Return True

                    Case "RadioButton".ToUpper
                        Call SendKeys.Send("{tab}")
                        Return True

                    Case "DateTimePicker".ToUpper
                        Call SendKeys.Send("{tab}")
                        Return True

                    Case "ComboBox".ToUpper
                        Call SendKeys.Send("{tab}")
                        Return True

                    Case "Checkbox".ToUpper
                        Call SendKeys.Send("{tab}")
                        Return True

                    Case "TabControl".ToUpper
                        Call SendKeys.Send("{tab}")
                        Return True

                    ' A focused SplitContainer matches this empty case, so no Tab is sent and the
                    ' base handler is not called; the function reaches its end and returns the
                    ' default False.
                    Case "Splitcontainer".ToUpper

                    Case Else
                        Return MyBase.ProcessCmdKey(msg, keyData)

                End Select

            Case Else
                Return MyBase.ProcessCmdKey(msg, keyData)

        End Select

    End Function
    Private Sub POUpdtPOR_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim vMn As String = ""
        Dim vMnFileName As String
        Dim vMnVersion As Object
        '------------------------------Form Caption Assignment
        vMnFileName = Me.GetType.Assembly.GetName.Name
        ' The version is read from a file named after this assembly plus .dll in sComponentPath;
        ' if no such file exists, vMn stays empty and the caption ends in Rel. with no number.
        vMnFileName = vMnFileName & ".dll"
        If File.Exists(sComponentPath & "\" & vMnFileName) = True Then
            vMnVersion = FileVersionInfo.GetVersionInfo(sComponentPath & "\" & vMnFileName)
            vMn = vMnVersion.FileVersion.ToString
        End If
        Me.Text = sMenudesc & " @ " & sCompName & " (" & sUserId & ")" & " Rel. " & vMn
        '---------------------User Access Rights
        AlowAdd = (Mid(sAccess, 1, 1) = "1")
        AlowEdt = (Mid(sAccess, 2, 1) = "1")
        AlowDel = (Mid(sAccess, 3, 1) = "1")
        AlowPrnt = (Mid(sAccess, 4, 1) = "1")
        ' Resetting these three before InitReco makes it take its AddMode = Nothing branch and
        ' start with no current record.
        ActiInit = Nothing
        CurRec = Nothing
        AddMode = Nothing
        vochtype.Text = sFormpara
        ' Today's date, passed through the default format so that the time of day is dropped,
        ' becomes the date of a new voucher in RefrForm.
        mCurrDate = Format(Date.Now, sDTDefaultFMT)
        Me.KeyPreview = True
        ' The branch switch button is shown only when more than one branch exists.
        cmdSwBranch.Visible = (snoofbranches > 1)
        brancode.Text = sBranCode
        ' A non-blank sLinkDoc opens straight on that voucher number; otherwise RefrRows blanks
        ' the number, so InitReco looks nothing up and RefrForm shows an empty header.
        If Len(Trim(sLinkDoc)) <> 0 Then
            TabControl1.SelectedTab = TabPage1
            vochno.Text = sLinkDoc
        Else
            Call RefrRows()
        End If
        Call InitReco()
    End Sub
    ''' <summary>
    ''' Only blanks the voucher number, which leaves InitReco with no voucher to look up.
    ''' </summary>
    Private Sub RefrRows()
        vochno.Text = ""

    End Sub
    ''' <summary>
    ''' Decides whether the voucher in vochno exists. CurRec stays Nothing when no glmast row
    ''' matches branch, type and number, and becomes vbNull, whose value is 1, when at least one row
    ''' matches. RefrForm reads any CurRec above 0 as an existing record. While AddMode is set, no
    ''' lookup is done and CurRec keeps its value.
    ''' </summary>
    Private Sub InitReco()
        Dim MDTTemp As DataTable
        If AddMode = Nothing Then
            CurRec = Nothing
            AddMode = Nothing
            If Len(Trim(vochno.Text)) <> 0 Then
                ' Text values pass through EscapeString and the branch through Val, so a
                ' non-numeric branch code becomes 0 in the query.
                MQuery = "Select vochtype,vochno,vochdate From glmast" & sYearTag & _
                      " where brancode=" & Val(brancode.Text) & _
                      " and vochtype='" & MySqlHelper.EscapeString(vochtype.Text) & "' and vochno='" & MySqlHelper.EscapeString(vochno.Text) & "' "
                MDTTemp = getdata(dsnCompType, dsnCompStr, MQuery)
                If MDTTemp.Rows.Count >= 1 Then
                    CurRec = vbNull
                End If
            End If
        End If
        ' RefrForm and ActiForm run on every call, whether or not a lookup happened.
        Call RefrForm()
        Call ActiForm()
    End Sub
    ''' <summary>
    ''' Redraws the header from CurRec and AddMode, then always refreshes the party details, the
    ''' grid and the totals.
    ''' </summary>
    Private Sub RefrForm()
        Dim MDTTemp As DataTable
        ' And binds tighter than Or, so this reads AddMode = Nothing Or (AddMode = vbNull And
        ' CurRec = Nothing): the header is reset when not adding, or when adding with no current
        ' record.
        If AddMode = Nothing Or AddMode = vbNull And CurRec = Nothing Then
            isCancel.Visible = False
            txtMessage.Text = ""
            corrcode.Text = ""
            prtyname.Text = ""
            telno.Text = ""
            remarks.Text = ""
            remarksheading.Text = ""
            tamount.Text = 0
            tdiscamnt.Text = 0
            invdiscp.Text = 0
            invdisca.Text = 0
            cartamnt.Text = 0
            tstaxamnt.Text = 0
            shipmethod.Text = ""
            shipterms.Text = ""
            payterms.Text = ""
            deliverydate.Text = ""
            deliveryplace.Text = ""
            ' CInt of Nothing is 0, so a voucher that InitReco did not find takes this branch.
            ' Only in add mode does it show **NEW** with today's date; otherwise vochno is left as
            ' typed.
            If CInt(CurRec) <= 0 Then
                If AddMode = vbNull Then
                    vochno.Text = "**NEW**"
                    vochdate.Value = Format(mCurrDate, sDTDefaultFMT)
                End If
            Else
                If Len(Trim(vochno.Text)) <> 0 Then
                    MQuery = "Select * from glmast" & sYearTag & _
                            " where brancode=" & Val(brancode.Text) & " and "
                    MQuery = MQuery & "vochtype='" & MySqlHelper.EscapeString(vochtype.Text) & _
                        "' and vochno='" & MySqlHelper.EscapeString(vochno.Text) & "' "
                    MDTTemp = getdata(dsnCompType, dsnCompStr, MQuery)
                    If MDTTemp.Rows.Count >= 1 Then
                        If IsDBNull(MDTTemp.Rows(0)("isCancel")) = True Then
                            isCancel.Visible = False
                        Else
                            ' isCancel is shown only for a stored value above 0; Val turns
                            ' non-numeric text into 0, which hides it.
                            isCancel.Visible = IIf(Val(MDTTemp.Rows(0)("iscancel")) <= 0, False, True)
                        End If
                        ' A null vochdate keeps the date the picker already showed, because the
                        ' reset above does not touch vochdate.
                        If IsDBNull(MDTTemp.Rows(0)("vochdate")) = True Then
                        Else
                            vochdate.Value = Format(MDTTemp.Rows(0)("vochdate"), sDTDefaultFMT)
                        End If
                        If IsDBNull(MDTTemp.Rows(0)("corrcode")) = True Then
                            corrcode.Text = ""
                        Else
                            corrcode.Text = MDTTemp.Rows(0)("corrcode")
                        End If
                        If IsDBNull(MDTTemp.Rows(0)("remarks")) = True Then
                            remarks.Text = ""
                        Else
                            remarks.Text = MDTTemp.Rows(0)("remarks")
                        End If
                        If IsDBNull(MDTTemp.Rows(0)("remarksheading")) = True Then
                            remarksheading.Text = ""
                        Else
                            remarksheading.Text = MDTTemp.Rows(0)("remarksheading")
                        End If
                        If IsDBNull(MDTTemp.Rows(0)("cartamnt")) = True Then
                            cartamnt.Text = 0
                        Else
                            cartamnt.Text = Val(MDTTemp.Rows(0)("cartamnt"))
                        End If
                        ' A null invdisca or invdiscp keeps the 0 written during the reset above.
                        If IsDBNull(MDTTemp.Rows(0)("invdisca")) = True Then
                        Else
                            invdisca.Text = Val(MDTTemp.Rows(0)("invdisca"))
                        End If
                        If IsDBNull(MDTTemp.Rows(0)("invdiscp")) = True Then
                        Else
                            invdiscp.Text = Val(MDTTemp.Rows(0)("invdiscp"))
                        End If
                        If IsDBNull(MDTTemp.Rows(0)("shipmethod")) = True Then
                            shipmethod.Text = ""
                        Else
                            shipmethod.Text = MDTTemp.Rows(0)("shipmethod")
                        End If
                        If IsDBNull(MDTTemp.Rows(0)("shipterms")) = True Then
                            shipterms.Text = ""
                        Else
                            shipterms.Text = MDTTemp.Rows(0)("shipterms")
                        End If
                        If IsDBNull(MDTTemp.Rows(0)("payterms")) = True Then
                            payterms.Text = ""
                        Else
                            payterms.Text = MDTTemp.Rows(0)("payterms")
                        End If
                        If IsDBNull(MDTTemp.Rows(0)("deliveryplace")) = True Then
                            deliveryplace.Text = ""
                        Else
                            deliveryplace.Text = MDTTemp.Rows(0)("deliveryplace")
                        End If
                        If IsDBNull(MDTTemp.Rows(0)("deliverydate")) = True Then
                            deliverydate.Text = ""
                        Else
                            deliverydate.Text = MDTTemp.Rows(0)("deliverydate")
                        End If
                    End If

                End If
            End If
        End If
        ' This account lookup runs on every call, even when the header block above was skipped,
        ' and uses whatever corrcode holds at that point. A null acctdesc or telno, or no matching
        ' account, leaves those boxes with their current text.
        MQuery = "Select * from glaccts" & sYearTag & _
                " where brancode=" & Val(brancode.Text) & " and acctcode='" & MySqlHelper.EscapeString(corrcode.Text) & "' "
        MDTTemp = getdata(dsnCompType, dsnCompStr, MQuery)
        If MDTTemp.Rows.Count >= 1 Then
            If IsDBNull(MDTTemp.Rows(0)("acctdesc")) = True Then
            Else
                prtyname.Text = MDTTemp.Rows(0)("acctdesc")
            End If
            If IsDBNull(MDTTemp.Rows(0)("telno")) = True Then
            Else
                telno.Text = MDTTemp.Rows(0)("telno")
            End If
        End If
        ' The grid and then the totals are refreshed on every call, whichever header branch ran.
        Call PopDataGridView1()
        Call RefrTotal()
    End Sub

End Class
