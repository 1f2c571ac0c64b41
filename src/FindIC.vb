''' <summary>
''' The documents of one type and branch (HelpShow "VOCHNO"); a double-click picks the number.
''' </summary>
Public Class FindIC
    Inherits System.Windows.Forms.Form
    Private Sub FindIC_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = sHelpCapt
        Find_Now()
    End Sub
    ''' <summary>
    ''' Find_Now runs on every call with the current sYearTag table suffix; Val turns non-numeric
    ''' branch text into 0, and a blank search becomes "%%", which lists every number of the type,
    ''' newest first.
    ''' </summary>
    Private Sub Find_Now()
        Dim mFindQuery As String
        mFindQuery = "select a.vochno as DocNo,a.vochdate as DocDate,a.corrcode as VendorId,c.acctdesc as VendorName "
        mFindQuery += "from glmast" & sYearTag & " a "
        mFindQuery += "left join glaccts" & sYearTag & " c on c.acctcode=a.corrcode and c.brancode=a.brancode "
        mFindQuery += "where a.brancode=? and a.vochtype=? and a.vochno like ? "
        mFindQuery += "order by a.vochno desc "
        FindGrid.DataSource = getdata(dsnCompType, dsnCompStr, mFindQuery, Val(brancode.Text), vochtype.Text, "%" & Trim(findvoch.Text) & "%")
    End Sub
    Private Sub findvoch_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles findvoch.TextChanged
        Find_Now()
    End Sub
    ''' <summary>
    ''' A row index below 0 is the header, so it picks nothing; cell 0 is DocNo because it comes
    ''' first in the select list, so reordering that list changes what is returned.
    ''' </summary>
    Private Sub FindGrid_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles FindGrid.CellDoubleClick
        If e.RowIndex < 0 Then Exit Sub
        sHelpSele = True
        sHelpText = CStr(FindGrid.Rows(e.RowIndex).Cells(0).Value)
        Me.Close()
    End Sub
End Class
