''' <summary>
''' Does the ERP menu program's part: builds the launch tag from App.config (a KEY=VALUE
''' argument overrides a setting) and hands it to the DLL's start class.
''' </summary>
Module Program
    Sub Main(ByVal args() As String)
        Dim mSettings As New Specialized.NameValueCollection(ConfigurationManager.AppSettings)
        For Each mArg As String In args
            mSettings(Split(mArg, "=", 2)(0)) = Split(mArg, "=", 2)(1)
        Next
        Dim s_formtag As String = ""
        For Each mKey As String In mSettings.AllKeys
            s_formtag &= "<" & mKey & ">" & mSettings(mKey) & "</" & mKey & ">"
        Next
        Application.Run(New POUPDTPOR_IXDEFEN.StartUp().ShowForm(s_formtag))
    End Sub
End Module
