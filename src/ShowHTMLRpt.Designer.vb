<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ShowHTMLRpt
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser
        Me.PanelAcct = New System.Windows.Forms.Panel
        Me.doctype = New System.Windows.Forms.TextBox
        Me.docno = New System.Windows.Forms.TextBox
        Me.brancode = New System.Windows.Forms.TextBox
        Me.PanelAcct.SuspendLayout()
        Me.SuspendLayout()
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser1.Name = "WebBrowser1"
        '
        'PanelAcct
        '
        Me.PanelAcct.Controls.Add(Me.brancode)
        Me.PanelAcct.Controls.Add(Me.doctype)
        Me.PanelAcct.Controls.Add(Me.docno)
        Me.PanelAcct.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelAcct.Name = "PanelAcct"
        Me.PanelAcct.Size = New System.Drawing.Size(800, 34)
        '
        'brancode
        '
        Me.brancode.Location = New System.Drawing.Point(7, 7)
        Me.brancode.Name = "brancode"
        Me.brancode.ReadOnly = True
        Me.brancode.Size = New System.Drawing.Size(35, 20)
        '
        'doctype
        '
        Me.doctype.Location = New System.Drawing.Point(46, 7)
        Me.doctype.Name = "doctype"
        Me.doctype.ReadOnly = True
        Me.doctype.Size = New System.Drawing.Size(35, 20)
        '
        'docno
        '
        Me.docno.Location = New System.Drawing.Point(85, 7)
        Me.docno.Name = "docno"
        Me.docno.ReadOnly = True
        Me.docno.Size = New System.Drawing.Size(100, 20)
        '
        'ShowHTMLRpt
        '
        Me.ClientSize = New System.Drawing.Size(800, 600)
        Me.Controls.Add(Me.WebBrowser1)
        Me.Controls.Add(Me.PanelAcct)
        Me.Name = "ShowHTMLRpt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Report"
        Me.PanelAcct.ResumeLayout(False)
        Me.PanelAcct.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents PanelAcct As System.Windows.Forms.Panel
    Friend WithEvents brancode As System.Windows.Forms.TextBox
    Friend WithEvents doctype As System.Windows.Forms.TextBox
    Friend WithEvents docno As System.Windows.Forms.TextBox
End Class
