' Stand-in for the host's plug-in contract: the host sets these properties on a bill-print
' plug-in and calls CreatePrint.
Namespace Fennoren.Shopaid.Interfaces
    Public Interface IBillPrint
        Function CreatePrint() As Object
        Property FilePath As String
        Property Mode As String
        Property StoreCode As Integer
        Property TerminalNumber As Integer
        Property TransactionDate As Date
        Property TransactionNumber As Integer
        Property TransactionSeries As String
        Property Type As String
    End Interface
End Namespace
