''' <summary>
''' The report window: RefrPrnt fills the document boxes and gives WebBrowser1 the HTML.
''' </summary>
Public Class ShowHTMLRpt
    Inherits System.Windows.Forms.Form
End Class
