<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FindIC
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.FindGrid = New System.Windows.Forms.DataGridView
        Me.PanelAcct = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.findvoch = New System.Windows.Forms.TextBox
        Me.vochtype = New System.Windows.Forms.TextBox
        Me.brancode = New System.Windows.Forms.TextBox
        CType(Me.FindGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelAcct.SuspendLayout()
        Me.SuspendLayout()
        '
        'FindGrid
        '
        Me.FindGrid.AllowUserToAddRows = False
        Me.FindGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.FindGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FindGrid.Name = "FindGrid"
        Me.FindGrid.ReadOnly = True
        Me.FindGrid.RowHeadersVisible = False
        Me.FindGrid.TabIndex = 2
        '
        'PanelAcct
        '
        Me.PanelAcct.Controls.Add(Me.Label2)
        Me.PanelAcct.Controls.Add(Me.findvoch)
        Me.PanelAcct.Controls.Add(Me.vochtype)
        Me.PanelAcct.Controls.Add(Me.brancode)
        Me.PanelAcct.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelAcct.Name = "PanelAcct"
        Me.PanelAcct.Size = New System.Drawing.Size(600, 34)
        Me.PanelAcct.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(90, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "Document #"
        '
        'findvoch
        '
        Me.findvoch.Location = New System.Drawing.Point(170, 7)
        Me.findvoch.Name = "findvoch"
        Me.findvoch.Size = New System.Drawing.Size(120, 20)
        Me.findvoch.TabIndex = 0
        '
        'vochtype
        '
        Me.vochtype.Location = New System.Drawing.Point(7, 7)
        Me.vochtype.Name = "vochtype"
        Me.vochtype.ReadOnly = True
        Me.vochtype.Size = New System.Drawing.Size(35, 20)
        Me.vochtype.TabStop = False
        '
        'brancode
        '
        Me.brancode.Location = New System.Drawing.Point(46, 7)
        Me.brancode.Name = "brancode"
        Me.brancode.ReadOnly = True
        Me.brancode.Size = New System.Drawing.Size(35, 20)
        Me.brancode.TabStop = False
        '
        'FindIC
        '
        Me.ClientSize = New System.Drawing.Size(600, 360)
        Me.Controls.Add(Me.FindGrid)
        Me.Controls.Add(Me.PanelAcct)
        Me.Name = "FindIC"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.FindGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelAcct.ResumeLayout(False)
        Me.PanelAcct.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FindGrid As System.Windows.Forms.DataGridView
    Friend WithEvents PanelAcct As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents findvoch As System.Windows.Forms.TextBox
    Friend WithEvents vochtype As System.Windows.Forms.TextBox
    Friend WithEvents brancode As System.Windows.Forms.TextBox
End Class
