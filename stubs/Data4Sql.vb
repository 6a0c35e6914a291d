' Stand-in for the host's data classes Fennoren.Shopaid.Data4Sql: each record loads the first row
' of its table that the caller's filter (given SQL, the WHERE clause) picks.
Namespace Fennoren.Shopaid.Data4Sql
    Public Class OptionGroup
        Private ReadOnly Con As DbConnection
        Private ReadOnly Row As XElement

        Public Sub New(ByVal Filter As String, ByVal Con As DbConnection)
            Me.Con = Con
            Row = FirstRow(Con, "OptionGroup", Filter, New ApplicationException("Option group not found."))
        End Sub

        ''' <summary>The group's parameters as &lt;{Description}Options&gt;&lt;Parameter …/&gt;…, a store's own value over the general one.</summary>
        Public Function GetOptionParametersXML(ByVal StoreCode As Integer) As String
            Return RowsXml(Con, "SELECT p.ParameterID, p.ParameterKey, COALESCE(s.StoreSpecificValue, p.ParameterValue) AS ParameterValue FROM OptionParameter p LEFT JOIN Option4Store s ON s.OptionGroupID = p.OptionGroupID AND s.ParameterID = p.ParameterID AND s.StoreCode = @StoreCode WHERE p.OptionGroupID = @OptionGroupID",
                           Row.@OptionGroupDescription & "Options", "Parameter", New Hashtable From {{"StoreCode", StoreCode}, {"OptionGroupID", Row.@OptionGroupID}}).ToString()
        End Function
    End Class

    Public Class OptionParameter
        Public ReadOnly ParameterValue As String

        Public Sub New(ByVal Filter As String, ByVal Con As DbConnection)
            ParameterValue = FirstRow(Con, "OptionParameter", Filter, New ApplicationException("Option parameter not found.")).@ParameterValue
        End Sub
    End Class

    Public Class Option4Store
        Public ReadOnly StoreSpecificValue As String

        Public Sub New(ByVal Filter As String, ByVal Con As DbConnection)
            StoreSpecificValue = FirstRow(Con, "Option4Store", Filter, New Option4StoreNotFoundException()).@StoreSpecificValue
        End Sub
    End Class

    Public Class Option4StoreNotFoundException
        Inherits ApplicationException
    End Class

    Public Class NumberSeries
        Public Sub New(ByVal Filter As String, ByVal Con As DbConnection)
            FirstRow(Con, "NumberSeries", Filter, New ApplicationException("Number series not found."))
        End Sub
    End Class

    Public Class OrderHeader
        Public ReadOnly CustomerName, BillingAddress1, BillingAddress2, BillingAddress3, BillingCity, ContactNumber As String
        Public ReadOnly AdvanceAmount As Double

        Public Sub New(ByVal Filter As String, ByVal Con As DbConnection)
            Dim Row = FirstRow(Con, "OrderHeader", Filter, New OrderHeaderNotFoundException())
            CustomerName = Row.@CustomerName
            BillingAddress1 = Row.@BillingAddress1
            BillingAddress2 = Row.@BillingAddress2
            BillingAddress3 = Row.@BillingAddress3
            BillingCity = Row.@BillingCity
            ContactNumber = Row.@ContactNumber
            AdvanceAmount = Val(Row.@AdvanceAmount)
        End Sub
    End Class

    Public Class OrderHeaderNotFoundException
        Inherits ApplicationException
    End Class

    Public Class Setup
        Public Shared Function GetClientName(ByVal Con As DbConnection) As String
            Return Scalar(Con, "SELECT ClientName FROM Setup", New Hashtable)
        End Function
    End Class
End Namespace
