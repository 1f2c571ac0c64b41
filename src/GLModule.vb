Module GLModule
    ''' <summary>
    ''' The next order number for the branch, type and two-digit year: the year followed by six
    ''' digits, e.g. the first of 2026 is 26000001 and 26000041 is followed by 26000042.
    ''' </summary>
    Public Function ChckGLVno(ByVal mbrancode, ByVal mvochtype, ByVal myear) As String
        Dim mQuery As String
        mQuery = "select max(vochno) as MaxVochno from glmast" & sYearTag & " "
        mQuery = mQuery & "where vochtype=? and brancode=? and left(vochno,2)=? "
        Dim dt As DataTable = getdata(dsnCompType, dsnCompStr, mQuery, CStr(mvochtype), Val(mbrancode), CStr(myear))
        If dt.Rows.Count < 1 Then
            ChckGLVno = myear & "000001"
        ElseIf IsDBNull(dt.Rows(0)("MaxVochno")) Then
            ChckGLVno = myear & "000001"
        Else
            ChckGLVno = Format(Val(dt.Rows(0)("MaxVochno")) + 1, "00000000")
        End If
    End Function

    ''' <summary>
    ''' Removes the document's ledger rows that its cancellation has marked iscancel=1.
    ''' </summary>
    Public Sub RemoveGLLink(ByVal mbrancode, ByVal mvochtype, ByVal mvochno)
        exec_sql(dsnCompType, dsnCompStr, "delete from gltran" & sYearTag & " where iscancel=1 and brancode=? and vochtype=? and vochno=?", Val(mbrancode), CStr(mvochtype), CStr(mvochno))
    End Sub
End Module
