' Stand-in for the host's library Fennoren.Web.Util4BillPrint: a stored bill and the store's
' footer lines, read from the host's database.
Namespace Fennoren.Web.Util4BillPrint
    Public Class BillPrintHelper
        Private Const BillFilter As String = " WHERE StoreCode = @SCode AND BillDate = @bDate AND BillSeries = @bSeries AND BillNumber = @bNumber"

        ''' <summary>The bill that Keys (bDate, bSeries, bNumber, SCode) picks, its money in Decimals decimals.</summary>
        Public Shared Function GetBillCopyHeader4Print(ByVal Con As DbConnection, ByVal Keys As Hashtable, ByVal Decimals As Integer) As String
            Dim Bill = RowsXml(Con, "SELECT h.CustomerCode, c.CustomerName, BillTime, TotalItems, printf('%.*f', @Decimals, ROD) AS ROD, OrderDate, OrderNumber, OrderSeries FROM BillHeader h LEFT JOIN Customer c ON c.CustomerCode = h.CustomerCode" & BillFilter, "BillInfo", "BillHeader", WithDecimals(Keys, Decimals))
            If Not Bill.HasElements Then Throw New ApplicationException("Bill not found.")
            ' As in the host's XML, a bill not made from an order has no order attributes.
            Bill.Elements().Attributes().Where(Function(A) A.Value = "" AndAlso A.Name.LocalName.StartsWith("Order")).Remove()
            Return Bill.ToString()
        End Function

        ''' <summary>That bill's lines, in their order.</summary>
        Public Shared Function GetBillCopyDetail4Print(ByVal Con As DbConnection, ByVal Keys As Hashtable, ByVal Decimals As Integer) As String
            Return RowsXml(Con, "SELECT ProductName, Quantity, printf('%.*f', @Decimals, MRP) AS MRP, printf('%.*f', @Decimals, Amount) AS Amount, printf('%.*f', @Decimals, Discount) AS Discount FROM BillDetail" & BillFilter & " ORDER BY LineNumber", "BillInfo", "Product", WithDecimals(Keys, Decimals)).ToString()
        End Function

        Public Shared Function GetBillFooterMessage1(ByVal StoreCode As Integer, ByVal Con As DbConnection) As String
            Return Scalar(Con, "SELECT BillFooterMessage1 FROM Store WHERE StoreCode = @StoreCode", New Hashtable From {{"StoreCode", StoreCode}})
        End Function

        Public Shared Function GetBillFooterMessage2(ByVal StoreCode As Integer, ByVal Con As DbConnection) As String
            Return Scalar(Con, "SELECT BillFooterMessage2 FROM Store WHERE StoreCode = @StoreCode", New Hashtable From {{"StoreCode", StoreCode}})
        End Function

        Private Shared Function WithDecimals(ByVal Keys As Hashtable, ByVal Decimals As Integer) As Hashtable
            Dim Values = CType(Keys.Clone(), Hashtable)
            Values("Decimals") = Decimals
            Return Values
        End Function
    End Class
End Namespace
