' The host's part, and no more: creates the bill-print plug-in, sets the bill to print and writes
' what CreatePrint returns ("1", or the error message and the step reached).
' Usage: Example.exe StoreCode yyyy-MM-dd Series Number Type Folder
Module Program
    Sub Main(ByVal Args As String())
        Dim Print As Fennoren.Shopaid.Interfaces.IBillPrint = New Fennoren.Bill.Transaction.AlvaLor()
        Print.StoreCode = CInt(Args(0))
        Print.TransactionDate = Date.ParseExact(Args(1), "yyyy-MM-dd", Nothing)
        Print.TransactionSeries = Args(2)
        Print.TransactionNumber = CInt(Args(3))
        Print.Type = Args(4)
        Print.FilePath = Args(5)
        Console.WriteLine(Print.CreatePrint())
    End Sub
End Module
