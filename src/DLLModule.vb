''' <summary>
''' Holds session-wide settings as public module fields that forms and reports share, and fills them
''' from the database. Para2Var runs first. It unpacks the caller's parameter string into connection
''' details, company, branch, user, year and menu values. InitSetup then sets fixed date formats and
''' a machine-based temp tag. After that it calls InitComp, loads the branch list, and calls
''' InitUser and then InitStup, in that order, because InitUser replaces sBranCode and InitStup
''' reads the branch's setup row with it. Most loaders reset their fields first, so a missing row or
''' a null column leaves those reset values in place.
''' </summary>
Module DLLModule
    ''' <summary>
    ''' Written by both InitUser and InitStup; because InitStup runs later in InitSetup and resets
    ''' it to 0 before reading adsetup, the value left after InitSetup is the one from the setup
    ''' row.
    ''' </summary>
    Public sReportLimitDays As Integer = 0
    Public sAccess, sLinkDoc As String
    Public sBDateEntry As Integer = 0
    Public sisDemo, sisValidity As Boolean
    Public sValidDate As Date
    Public sSalesPers As Integer = 0
    Public sInfno As String = ""
    Public sisROChanged As Boolean = False
    Public sLoginOk As Boolean = False
    Public sisCallObj As Boolean = False
    Public snoofbranches As Integer = 0
    Public sbranlist As String = ""
    Public sFindAutoRefr As Boolean = False
    Public stopfindnumbers As Integer = 100
    Public isItemOPChanged As Boolean = False
    Public sReportDays As Integer = 0
    Public sshowdb As Integer = 0

    Public sMenuid, sMenudesc, sModuleId, sFormname, sFormpara, sMenuTag As String
    Public sDLLName As String

    '//setup info
    Public sCompSetup As Integer '//setup flag for company(1-setup available 0-setup not available)
    Public sCompCode, sCompId, sCompName, sCompaddr As String
    Public sCompcity, sCompntnno, sCompgstno As String
    Public sCompemailid, sComptelno, sCompfaxno As String
    Public sCompContPerson, sCompUrl, sCompCountry As String
    Public sCompLocked As Integer
    Public sCompLogo, sCompBg As String

    '//setup info
    Public sBranId, sAddress, sCity, sNtnno, sGstno As String
    Public sEmailid, sTelno, sFaxno, sContPerson, sCountry As String
    Public sBranSetup As Integer
    Public sBranCode, sBranDesc As String
    Public sTranCurr, sBaseCurr As String
    Public sDefaExrate As Double
    Public sMobileNo As String
    Public sPrntLogo, sDispBg As Integer

    '//user info
    Public sUserId, sUserpwd, sUserName, sUserTag, sUserType, sDefaultModule As String
    Public sSuperUserid, sSuperUserpwd As String
    Public sModSales, sModAccounts, sModFinancials, sModInventory As Integer
    Public sModAdmin As Integer
    Public sEditInvRO, sEditPubRO As Integer
    Public sGLPosting As Integer
    Public sActReminder As Double
    Public sBranCons As Double
    Public sUserSetup, sEditPeriod, sEditVochdate As Integer
    Public sUserstup As Integer '//define the availability of user info
    Public sUserDesg, sUserDept, sUserDeptDesc, mUserTag As String


    '//define the the default modules
    Public sDefaModuleId, sDefaModuleDesc As String
    '//salesperson info
    Public sSperCode, sSperName As String
    '//define the the default year
    Public sYearId As String
    Public sYearFrom, sYearTo As Date
    Public sYearTag As String
    Public sYearToExist As Integer
    Public sYearAudit, sYearPosted, sYearLocked As Integer
    Public sYearSetup As Integer
    Public sYearStup As Integer
    Public sYearPerdExists As Integer '//0=not exists, 1=perd15+

    '//financial setups
    Public sCashCode, sBankCode, sPetyCash As String
    Public sServChgs As String
    Public sServIncm As String
    Public sOpenDate, sLastRelDate As Date
    Public sAgePerd1, sAgePerd2, sAgePerd3, sAgePerd4 As Integer
    Public sPnlCode As String
    Public sCommPct As Double
    Public sCommCode As String
    Public sStaxPct As Double
    Public sStaxAmnt As Double
    Public sMediaManager, sCustCtrl, sIncmCode, sNewspCtrl, sVendCtrl, sMediaCost As String
    Public siTaxPct As Double
    Public siTaxcode As String
    Public sAdlecode As String
    Public sPrntHeadA, sPrntHeadB As Integer
    Public sFindInvno As String
    Public sPcshCode As String
    Public sEnaPnlExc As String

    Public sVextDays As Double
    Public sVisaDays As Double
    Public sTicktIncm As String
    Public sFundCode As String
    Public sIsFundActive As Integer '//(0-not active 1-active)
    Public sFundRate As Double
    Public sPrntSign As Integer
    Public sPostDate, sAcctPwd As String


    Public sProjectId, sProjectName As String
    Public sProjVersion As String
    Public sRepoName, sRepoPara, sRepoTitle As String
    Public sVochType, sVochDesc As String
    Public slastupDt As Date

    Public sErrMessage As String

    Public sCommParameters As String
    Public sTodayDate As Date
    Public mdatefm, mdateto, mcalcdate As Date
    Public sLoginDate As Date
    Public sSystChck As String
    Public mlinkvochno As String
    Public sDtFormat, sDtFormatMMM As String
    Public sDtFmtSaveTm, sDtFmtSave As String
    Public sTimeFmt As String
    Public sDtMask, sDtEmpty, sDtBlank As String
    Public sDtString, sDtQuery As String
    Public sAuthPwd As Boolean
    Public sIsErrors As Double
    Public sErrMsg As String

    Public sStartupPath As String

    Public mstrPass As String
    ''' <summary>
    ''' Holds every adbranches row ordered by brandesc; snoofbranches records its row count at the
    ''' time InitSetup ran.
    ''' </summary>
    Public dtbranches As DataTable
    Public sDTDefaultFMT As String
    Public sdtqueryiso As String
    Public sPickDate As String
    ''' <summary>
    ''' Precondition: dsnCompType, dsnCompStr, sCompCode and sUserId must already be set, normally
    ''' by Para2Var, because every query below uses them.
    ''' </summary>
    Public Sub InitSetup()
        ' The machine name has spaces, hyphens, dots and commas removed, so a computer named
        ' "PC-01.LAB" gives the tag "tmprepPC01LAB".
        sUserTag = "tmprep" + My.Computer.Name
        sUserTag = Replace(sUserTag, " ", "")
        sUserTag = Replace(sUserTag, "-", "")
        sUserTag = Replace(sUserTag, ".", "")
        sUserTag = Replace(sUserTag, ",", "")
        sUserTag = Trim(sUserTag)
        ' Display formats are day-first, while the save and query formats are year-first; the
        ' mask, empty and blank strings share the same 10-character dd/MM/yyyy layout, filled with
        ' digits, underscores or spaces.
        sDtFormat = "dd/MM/yyyy"
        sDtFormatMMM = "dd/MMM/yyyy"
        sDtFmtSaveTm = "yyyy/MM/dd HH:mm"
        sTimeFmt = "hh:mm"
        sDtFmtSave = "yyyy/MM/dd"
        sDtMask = "##/##/####"
        sDtEmpty = "__/__/____"
        sDtBlank = "  /  /    "
        sDtQuery = "yyyy/MM/dd"
        sDtString = "YYYYMMDD"
        sDTDefaultFMT = "dd/MMM/yyyy"
        sdtqueryiso = "yyyyMMdd"
        sSuperUserid = "SUPERADMIN"
        sSuperUserpwd = "<SUPERUSER_PASSWORD>"
        ' Date range defaults, the calculation date and today's date all start at the current
        ' moment.
        mdatefm = Now()
        mdateto = Now()
        mcalcdate = Now()
        sTodayDate = Now()
        sStartupPath = Trim(My.Computer.FileSystem.CurrentDirectory)
        ' Must run before scompnameprint is copied below, so the print name is the company name
        ' just loaded.
        InitComp()

        ' getdata returns a DataTable here, so Rows.Count is read directly with no null check.
        dtbranches = getdata(dsnCompType, dsnCompStr, "select * from adbranches order by brandesc")
        snoofbranches = dtbranches.Rows.Count
        scompnameprint = sCompName
        InitUser()
        InitStup()
        sYearTag = ""
        ' The isnull in the SQL turns a null column into an empty string; this query has no where
        ' clause, so it reads whatever the first adsetup row returns.
        sComponentPath = getitem(dsnCompType, dsnCompStr, "select isnull(componentpath,'') as componentpath from adsetup")
        ' A blank or whitespace-only path falls back to a components folder under the startup
        ' directory.
        If Not Len(Trim(sComponentPath)) > 0 Then
            sComponentPath = sStartupPath + "\components"
        End If
    End Sub


    ''' <summary>
    ''' Resets the user fields to defaults, then reads the adusers row for sUserId; defaults are
    ''' sBDateEntry 1 and zero or empty for the rest.
    ''' </summary>
    Public Sub InitUser()
        Dim da As DataTable
        sUserName = ""
        sDefaModuleId = ""
        sReportDays = 0
        sshowdb = 0
        sReportLimitDays = 0
        sBDateEntry = 1
        sSalesPers = 0
        sSperCode = ""
        sSperName = ""
        ' Single quotes are doubled so the id stays one SQL literal, for example O'Neil becomes
        ' O''Neil.
        da = getdata(dsnCompType, dsnCompStr, "Select * from adusers where userid='" + Replace(sUserId, "'", "''") + "' ")
        ' With no matching row, sUserSetup and sUserType keep whatever values they held before,
        ' and the other fields keep the defaults set above.
        If da.Rows.Count > 0 Then
            sUserSetup = 1
            sUserName = IIf(IsDBNull(da.Rows(0)("username")), "", da.Rows(0)("username"))
            ' Takes the row's usertype, or "O" when it is null, unless the current type is already
            ' "S".
            sUserType = IIf(sUserType <> "S", IIf(IsDBNull(da.Rows(0)("usertype")), "O", da.Rows(0)("usertype")), sUserType)
            sDefaModuleId = IIf(IsDBNull(da.Rows(0)("DefaultModule")), "", da.Rows(0)("DefaultModule"))
            ' Val keeps only the leading number, so "007" becomes 7 and is stored as "7"; a null
            ' column becomes Val("") = 0, giving "0".
            sBranCode = Val(IIf(IsDBNull(da.Rows(0)("brancode")), "", da.Rows(0)("brancode")))

            ' Empty Then branches leave the default set above when the column is null.
            If IsDBNull(da.Rows(0)("ReportDays")) Then
            Else
                sReportDays = IIf(IsDBNull(da.Rows(0)("ReportDays")), 0, Val(da.Rows(0)("ReportDays")))
            End If

            If IsDBNull(da.Rows(0)("showdb")) Then
            Else
                sshowdb = IIf(IsDBNull(da.Rows(0)("showdb")), 0, Val(da.Rows(0)("showdb")))
            End If

            If IsDBNull(da.Rows(0)("BDateEntry")) Then
            Else
                ' Normalises the column to a 0/1 flag: zero or negative gives 0, any positive
                ' value gives 1.
                If Val(da.Rows(0)("BDateEntry")) <= 0 Then
                    sBDateEntry = 0
                Else
                    sBDateEntry = 1
                End If
            End If
            If IsDBNull(da.Rows(0)("salespers")) Then
            Else
                ' Same 0/1 normalisation as BDateEntry, but with a default of 0 when the column is
                ' null.
                If Val(da.Rows(0)("salespers")) <= 0 Then
                    sSalesPers = 0
                Else
                    sSalesPers = 1
                End If
            End If
            If IsDBNull(da.Rows(0)("spercode")) Then
            Else
                sSperCode = IIf(IsDBNull(da.Rows(0)("spercode")), "", da.Rows(0)("spercode"))
            End If
            If IsDBNull(da.Rows(0)("sperdesc")) Then
            Else
                sSperName = IIf(IsDBNull(da.Rows(0)("sperdesc")), "", da.Rows(0)("sperdesc"))
            End If
            If IsDBNull(da.Rows(0)("reportLimitDays")) Then
            Else
                sReportLimitDays = IIf(IsDBNull(da.Rows(0)("reportLimitDays")), 0, Val(da.Rows(0)("reportLimitDays")))
            End If


        End If
        ' Runs even when no user row was found; an empty module id then looks up moduleid='' and
        ' the result depends on getitem.
        sDefaModuleDesc = getitem(dsnCompType, dsnCompStr, "select menudesc from admenu where formtype='M' and moduleid='" + Replace(sDefaModuleId, "'", "''") + "'")
    End Sub

    ''' <summary>
    ''' Clears the company fields, then loads the adcompany row for sCompCode; sCompSetup becomes 1
    ''' only when a row exists.
    ''' </summary>
    Public Sub InitComp()
        sCompId = "" : sCompName = "" : sCompSetup = 0
        sCompaddr = "" : sCompntnno = "" : sCompgstno = ""
        sCompemailid = "" : sComptelno = "" : sCompfaxno = ""
        sCompcity = ""
        '//get company setup for <sCompCode>
        mQuery = "Select * from adcompany where compcode='" + Replace(sCompCode, "'", "''") + "' "
        Dim da As DataTable
        da = getdata(dsnCompType, dsnCompStr, mQuery)
        If da.Rows.Count > 0 Then
            sCompSetup = 1
            sCompId = IIf(IsDBNull(da.Rows(0)("compid")), "", da.Rows(0)("compid"))
            ' Replaces the passed-in code with the value stored in the row.
            sCompCode = IIf(IsDBNull(da.Rows(0)("compcode")), "", da.Rows(0)("compcode"))
            sCompName = Trim(IIf(IsDBNull(da.Rows(0)("compname")), "", da.Rows(0)("compname")))


        End If

    End Sub
    ''' <summary>
    ''' Loads one adbranches row for sBranCode into the branch fields; sBranSetup is 1 only when a
    ''' row matches.
    ''' </summary>
    Public Sub InitBranch()
        sBranId = "" : sBranDesc = ""
        sAddress = "" : sCity = "" : sNtnno = ""
        sGstno = ""
        sEmailid = "" : sTelno = "" : sFaxno = "" : sCountry = ""
        sBranSetup = 0
        '//get Company Setup for <sBranCode>
        mQuery = "Select * from adbranches where brancode='" + Replace(sBranCode, "'", "''") + "' "
        Dim da As DataTable
        da = getdata(dsnCompType, dsnCompStr, mQuery)
        If da.Rows.Count > 0 Then
            sBranSetup = 1
            ' The stored code is trimmed and written back over sBranCode.
            sBranCode = Trim(IIf(IsDBNull(da.Rows(0)("BranCode")), "", da.Rows(0)("BranCode")))
            sBranDesc = Trim(IIf(IsDBNull(da.Rows(0)("brandesc")), "", da.Rows(0)("brandesc")))

        End If
    End Sub
    ''' <summary>
    ''' These settings are filled by InitStup from the branch's adsetup row.
    ''' </summary>
    Public sSMSOption, seMailOption As Decimal
    Public sMsgInvoices As String = "", sMsgComplaint As String = ""
    Public sSwBrGlobal_Entry As Decimal
    Public sPORNumbers As String = ""
    Public sRetailDiscLimit, sSMSInvAmnt, sSMSOutsAmnt As Double
    Public sChckStock As Integer = 0
    Public sPortNumber, sEnableSSL As Integer
    Public FTP_HostName As String = "", FTP_UserName As String = "", FTP_Password As String = ""
    Public FTP_HostName_items As String = "", FTP_UserName_items As String = "", FTP_Password_items As String = ""
    Public Web_PictUrl As String = ""
    ''' <summary>
    ''' Resets most mail, SMS, ageing and limit settings, then reads the adsetup row for the current
    ''' branch.
    ''' </summary>
    Public Sub InitStup()
        sCashCode = "" : sBankCode = ""
        sAgePerd1 = 0 : sAgePerd2 = 0 : sAgePerd3 = 0 : sAgePerd4 = 0
        sStaxPct = 0 : sSmtpAddress = "" : sPortNumber = 0 : semailfrom = "" : spassword = ""
        sEnableSSL = 0


        ' Stays at the current time unless the row has a non-null lastupdt.
        slastupDt = Now()
        sMsgInvoices = ""
        sMsgComplaint = ""
        sSMSOption = 0
        seMailOption = 0
        sSwBrGlobal_Entry = 0
        sRetailDiscLimit = 0
        sSMSOutsAmnt = 0
        sSMSInvAmnt = 0
        sCommCode = ""
        sReportLimitDays = 0

        Dim da As DataTable
        ' The branch code is compared as a number without quotes: "7" gives brancode=7, and an
        ' empty or non-numeric code gives brancode=0.
        da = getdata(dsnCompType, dsnCompStr, "Select * from adsetup where brancode=" + CStr(Val(sBranCode)) + "")
        If da.Rows.Count > 0 Then
            sCashCode = Trim(IIf(IsDBNull(da.Rows(0)("cashcode")), "", da.Rows(0)("cashcode")))
            sBankCode = Trim(IIf(IsDBNull(da.Rows(0)("bankcode")), "", da.Rows(0)("bankcode")))
            ' No Val here; the column value is converted to Double by assignment.
            sStaxPct = IIf(IsDBNull(da.Rows(0)("StaxPct")), 0, da.Rows(0)("StaxPct"))

            If IsDBNull(da.Rows(0)("CommCode")) Then
            Else
                sCommCode = Trim(da.Rows(0)("CommCode"))
            End If

            If IsDBNull(da.Rows(0)("AgePerd1")) Then
            Else
                sAgePerd1 = Val(da.Rows(0)("AgePerd1"))
            End If
            If IsDBNull(da.Rows(0)("AgePerd2")) Then

            Else
                sAgePerd2 = Val(da.Rows(0)("AgePerd2"))
            End If
            If IsDBNull(da.Rows(0)("AgePerd3")) Then
            Else
                sAgePerd3 = Val(da.Rows(0)("AgePerd3"))
            End If
            If IsDBNull(da.Rows(0)("AgePerd4")) Then
            Else
                sAgePerd4 = Val(da.Rows(0)("AgePerd4"))
            End If

            If IsDBNull(da.Rows(0)("MsgInvoices")) Then
                sMsgInvoices = ""
            Else
                sMsgInvoices = Trim(da.Rows(0)("MsgInvoices"))
            End If

            If IsDBNull(da.Rows(0)("MsgComplaint")) Then
                sMsgComplaint = ""
            Else
                sMsgComplaint = Trim(da.Rows(0)("MsgComplaint"))
            End If

            If IsDBNull(da.Rows(0)("SMSOption")) Then
            Else
                sSMSOption = Val(da.Rows(0)("SMSOption"))
            End If
            If IsDBNull(da.Rows(0)("eMailOption")) Then
            Else
                seMailOption = Val(da.Rows(0)("eMailOption"))
            End If
            ' Maps the column to 1 or 2: values of 1 or less (including 0 or negatives) give 1,
            ' anything above 1 gives 2; a null column leaves the reset value 0.
            If IsDBNull(da.Rows(0)("SwBrGlobal_Entry")) Then
            Else
                If Val(da.Rows(0)("SwBrGlobal_Entry")) <= 1 Then
                    sSwBrGlobal_Entry = 1
                Else
                    sSwBrGlobal_Entry = 2
                End If

            End If
            If IsDBNull(da.Rows(0)("retaildisclimit")) Then
            Else
                sRetailDiscLimit = Val(da.Rows(0)("retaildisclimit"))
            End If
            If IsDBNull(da.Rows(0)("SMSInvAmnt")) Then
            Else
                sSMSInvAmnt = Val(da.Rows(0)("SMSInvAmnt"))
            End If
            If IsDBNull(da.Rows(0)("SMSOutsAmnt")) Then
            Else
                sSMSOutsAmnt = Val(da.Rows(0)("SMSOutsAmnt"))
            End If
            If IsDBNull(da.Rows(0)("CommCode")) Then
            Else
                sCommCode = Trim(da.Rows(0)("CommCode"))
            End If

            ' Resets the value InitUser set; the adsetup column then decides it, and a null column
            ' leaves 0.
            sReportLimitDays = 0
            If IsDBNull(da.Rows(0)("ReportLimitDays")) Then
            Else
                sReportLimitDays = Val(da.Rows(0)("ReportLimitDays"))
            End If

            sSmtpAddress = IIf(IsDBNull(da.Rows(0)("smtpaddress")), "", da.Rows(0)("smtpaddress"))
            ' Uses the short-circuit If operator, so Val only runs when the port column is not
            ' null.
            sPortNumber = If(IsDBNull(da.Rows(0)("PORTNUMBER")), 0, Val(da.Rows(0)("PORTNUMBER")))
            semailfrom = IIf(IsDBNull(da.Rows(0)("emailfrom")), "", da.Rows(0)("emailfrom"))
            spassword = IIf(IsDBNull(da.Rows(0)("password")), "", da.Rows(0)("password"))
            If IsDBNull(da.Rows(0)("EnableSSL")) Then
                sEnableSSL = 0
            Else
                ' Any value of 1 or more turns SSL on (1); null, zero or negative values give 0.
                If Val(da.Rows(0)("EnableSSL")) >= 1 Then
                    sEnableSSL = 1
                Else
                    sEnableSSL = 0
                End If
            End If


            ' The FTP and Web_PictUrl fields are not reset at the start of this method, so a null
            ' column or a missing row keeps their earlier values.
            If IsDBNull(da.Rows(0)("FTP_HostName")) Then
            Else
                FTP_HostName = Trim(da.Rows(0)("FTP_HostName"))
            End If
            If IsDBNull(da.Rows(0)("FTP_UserName")) Then
            Else
                FTP_UserName = Trim(da.Rows(0)("FTP_UserName"))
            End If
            If IsDBNull(da.Rows(0)("FTP_Password")) Then
            Else
                FTP_Password = Trim(da.Rows(0)("FTP_Password"))
            End If

            If IsDBNull(da.Rows(0)("FTP_HostName_items")) Then
            Else
                FTP_HostName_items = Trim(da.Rows(0)("FTP_HostName_items"))
            End If
            If IsDBNull(da.Rows(0)("FTP_UserName_items")) Then
            Else
                FTP_UserName_items = Trim(da.Rows(0)("FTP_UserName_items"))
            End If
            If IsDBNull(da.Rows(0)("FTP_Password_items")) Then
            Else
                FTP_Password_items = Trim(da.Rows(0)("FTP_Password_items"))
            End If
            If IsDBNull(da.Rows(0)("Web_PictUrl")) Then
            Else
                Web_PictUrl = Trim(da.Rows(0)("Web_PictUrl"))
            End If
            If IsDBNull(da.Rows(0)("lastupdt")) Then
            Else
                ' The date is formatted to a yyyy/MM/dd string and converted back to Date on
                ' assignment, which drops the time of day.
                slastupDt = Format(IIf(IsDBNull(da.Rows(0)("lastupdt")), "now", da.Rows(0)("lastupdt")), "yyyy/MM/dd")
            End If

        End If


    End Sub
    ''' <summary>
    ''' Clears the posting date only.
    ''' </summary>
    Public Sub InitPosting()
        sPostDate = "" 'Posting Date
    End Sub
    ''' <summary>
    ''' Private to this module; the loaders share mQuery as scratch space for their SQL.
    ''' </summary>
    Private mQuery As String = "", mErr As String = ""
    ''' <summary>
    ''' Unpacks the caller's parameter string: all target fields are blanked first, then each is
    ''' filled by GetElement using its own opening and closing marker pair.
    ''' </summary>
    Public Sub Para2Var(ByVal s_formtag)
        dsnCompType = "" : dsnCompStr = ""
        sCompCode = "" : sBranCode = "" : sUserId = ""
        sMenudesc = "" : sFormname = "" : sFormpara = "" : sYearId = ""
        ' "11111" is set as a starting access value, but the GetElement call below always
        ' overwrites it.
        sAccess = "11111" : sLinkDoc = "" : sUserpwd = ""
        sRelDTTM = ""

        dsnCompType = GetElement(s_formtag, "<CTYPE>", "</CTYPE>")
        dsnCompStr = GetElement(s_formtag, "<CSTR>", "</CSTR>")
        sCompCode = GetElement(s_formtag, "<CID>", "</CID>")
        sBranCode = GetElement(s_formtag, "<BID>", "</BID>")
        sUserId = GetElement(s_formtag, "<UID>", "</UID>")
        sMenudesc = GetElement(s_formtag, "<MDES>", "</MDES>")
        sFormname = GetElement(s_formtag, "<FNAM>", "</FNAM>")
        sFormpara = GetElement(s_formtag, "<FPAR>", "</FPAR>")
        sYearId = GetElement(s_formtag, "<YID>", "</YID>")
        sAccess = GetElement(s_formtag, "<ACCESS>", "</ACCESS>")
        sLinkDoc = GetElement(s_formtag, "<LINKDOC>", "</LINKDOC>")
        sUserpwd = GetElement(s_formtag, "<PASSWORD>", "</PASSWORD>")
        ' The password arrives encoded and is stored only after DecText processes it.
        sUserpwd = DecText(sUserpwd)
        sRelDTTM = GetElement(s_formtag, "<RELDTTM>", "</RELDTTM>")
        ' Cleared before the read so a previous session's tag does not survive if GetElement
        ' yields nothing.
        sYearTag = ""
        sYearTag = GetElement(s_formtag, "<YTAG>", "</YTAG>")
    End Sub

    Public mstrMode As String
    Public sSmtpAddress, semailfrom, spassword As String
    Public sFindVochType, sFindVochNo As String
    Public sUpdatePath As String = ""
    Public mSlryMon As Integer = 0
    Public mSlryYear As Integer = 0
    Public scompnameprint As String
    ''' <summary>
    ''' Set by InitSetup from adsetup.componentpath, or to the startup folder's components subfolder
    ''' when that is blank.
    ''' </summary>
    Public sComponentPath As String
End Module
