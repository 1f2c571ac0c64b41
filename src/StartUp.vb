''' <summary>
''' The class the ERP's menu program calls with the launch tag: it reads the tag, loads the
''' setup and shows the purchase-order form.
''' </summary>
Public Class StartUp
    Public Function ShowForm(ByVal s_formtag As String) As System.Windows.Forms.Form
        Para2Var(s_formtag)
        InitSetup()
        ShowForm = New POUpdtPOR
        ShowForm.Show()
    End Function
End Class
