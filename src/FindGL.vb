''' <summary>
''' The document list for the ledger types: the same list as FindIC's.
''' </summary>
Public Class FindGL
    Inherits FindIC
End Class
