''' <summary>
''' The list that HelpShow selects in sHelpRSet, titled sHelpCapt; text in FindText narrows it on
''' sHelpColName. A double-click or Enter picks the row's sHelpRetuCol (else column sHelpCol).
''' </summary>
Public Class FindWind
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Enter picks only while the grid has focus and a current row; returning True stops the key
    ''' from being processed further.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If keyData = Keys.Enter And Me.ActiveControl Is FindGrid And FindGrid.CurrentRow IsNot Nothing Then
            Pick(FindGrid.CurrentRow.Index)
            Return True
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
    Private Sub FindWind_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = sHelpCapt
        Find_Now()
    End Sub
    ''' <summary>
    ''' Blank text runs sHelpRSet unchanged; otherwise the query is joined from parts with plain
    ''' spaces, so sHelpCond2 must be empty or begin with its own connector such as "and" for the
    ''' SQL to be valid.
    ''' </summary>
    Private Sub Find_Now()
        If Len(Trim(FindText.Text)) = 0 Then
            FindGrid.DataSource = getdata(dsnCompType, dsnCompStr, sHelpRSet)
        Else
            FindGrid.DataSource = getdata(dsnCompType, dsnCompStr, sHelpQuery & " where " & sHelpCond1 & " " & sHelpCond2 & " and " & sHelpColName & " like ? " & sHelpQuery2 & " order by " & sHelpOrder, "%" & Trim(FindText.Text) & "%")
        End If
        ' sHelpColWidth holds each column's share of the grid's width in percent, e.g. "20,60,".
        Dim mWidths() As String = Split(sHelpColWidth & "", ",")
        ' With a client width of 600 and "20,60,", column 0 gets 120 and column 1 gets 360; the
        ' trailing empty entry gives Val 0 and is skipped, and widths beyond the column count are
        ' ignored.
        For i As Integer = 0 To Math.Min(mWidths.Length, FindGrid.Columns.Count) - 1
            If Val(mWidths(i)) > 0 Then FindGrid.Columns(i).Width = Me.ClientSize.Width * Val(mWidths(i)) / 100
        Next
    End Sub
    Private Sub FindText_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FindText.TextChanged
        Find_Now()
    End Sub
    Private Sub FindGrid_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles FindGrid.CellDoubleClick
        If e.RowIndex >= 0 Then Pick(e.RowIndex)
    End Sub
    ''' <summary>
    ''' sHelpSele is set before sHelpText, and the row's sHelpRetuCol value is used when the grid
    ''' has that column, otherwise its sHelpCol cell.
    ''' </summary>
    Private Sub Pick(ByVal mRowIndx As Integer)
        sHelpSele = True
        If FindGrid.Columns.Contains(sHelpRetuCol) Then
            sHelpText = CStr(FindGrid.Rows(mRowIndx).Cells(sHelpRetuCol).Value)
        Else
            sHelpText = CStr(FindGrid.Rows(mRowIndx).Cells(sHelpCol).Value)
        End If
        Me.Close()
    End Sub
End Class
