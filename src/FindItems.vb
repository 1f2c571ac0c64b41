''' <summary>
''' The item list of a branch (HelpShow "ITEMCODE"), narrowed by code or description; a
''' double-click picks the item code.
''' </summary>
Public Class FindItems
    Inherits System.Windows.Forms.Form
    Private Sub FindItems_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = sHelpCapt
        Find_Now()
    End Sub
    ''' <summary>
    ''' Rows with iscancel or inactive null or not above 0 are kept; the same search text is matched
    ''' against the code cast to text and the description, so "12" finds code 1203 as well as any
    ''' description containing 12.
    ''' </summary>
    Private Sub Find_Now()
        Dim mFindQuery As String
        mFindQuery = "select itemcode,itemdesc,packsize,pkngunit,measunit,purcprice from icitems" & sYearTag & " "
        mFindQuery += "where (iscancel is null or iscancel<=0) and (inactive is null or inactive<=0) and brancode=? "
        mFindQuery += "and (cast(itemcode as varchar(20)) like ? or itemdesc like ?) "
        mFindQuery += "order by itemdesc "
        FindGrid.DataSource = getdata(dsnCompType, dsnCompStr, mFindQuery, Val(brancode.Text), "%" & Trim(finditemcode.Text) & "%", "%" & Trim(finditemcode.Text) & "%")
    End Sub
    Private Sub finditemcode_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles finditemcode.TextChanged
        Find_Now()
    End Sub
    ''' <summary>
    ''' The code is read by column name, so it does not depend on the column order of the select.
    ''' </summary>
    Private Sub FindGrid_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles FindGrid.CellDoubleClick
        If e.RowIndex < 0 Then Exit Sub
        sHelpSele = True
        sHelpText = CStr(FindGrid.Rows(e.RowIndex).Cells("itemcode").Value)
        Me.Close()
    End Sub
End Class
