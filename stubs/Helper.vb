' Stand-in for the host's helper library Fennoren.Web.Help: connections to the host's database
' (SQLite here, in place of SQL Server) and its stored procedures, answered with the same XML.
Namespace Fennoren.Web.Help
    Public Class Helper
        ''' <summary>A new, closed connection to the database that the host's config file names.</summary>
        Public Shared Function GetConnection() As DbConnection
            Return New SqliteConnection(ConfigurationManager.ConnectionStrings("Shopaid").ConnectionString)
        End Function

        Public Shared Function GetCommand() As DbCommand
            Return New SqliteCommand()
        End Function

        ''' <summary>Runs the named procedure for Value on a connection of its own; its rows as XML.</summary>
        Public Shared Function GetResult4StoredProcedure(ByVal Name As String, ByVal Value As Object) As String
            Dim Sql, Root, Row As String
            Select Case Name
                Case "ssp_GetStoreDetails4PrintOut"
                    Sql = "SELECT StoreBrandName, Address1, Address2, Address3, CityName, Pincode, LandLine, TINNumber, CSTNumber FROM Store WHERE StoreCode = @Value"
                    Root = "StoreDetails" : Row = "Store"
                Case "ssp_GetCustomerDetails4PrintOut"
                    Sql = "SELECT BAAddress1, BAAddress2, BAAddress3, BACity, BAPinCode, BAMobile FROM Customer WHERE CustomerCode = @Value"
                    Root = "CustomerDetails" : Row = "Customer"
                Case Else
                    Throw New ArgumentException("No stored procedure " & Name)
            End Select
            Using Con = GetConnection()
                Con.Open()
                Return RowsXml(Con, Sql, Root, Row, New Hashtable From {{"Value", Value}}).ToString()
            End Using
        End Function
    End Class
End Namespace

''' <summary>The SQL that the stand-ins share.</summary>
Friend Module Db
    ''' <summary>The rows of Sql as &lt;Root&gt;&lt;Row Column="text" …/&gt;…&lt;/Root&gt;.</summary>
    Function RowsXml(ByVal Con As DbConnection, ByVal Sql As String, ByVal Root As String, ByVal Row As String, ByVal Values As IDictionary) As XElement
        Dim Result As New XElement(Root)
        Using Cmd = Command(Con, Sql, Values), Reader = Cmd.ExecuteReader()
            While Reader.Read()
                Dim Item As New XElement(Row)
                For i = 0 To Reader.FieldCount - 1
                    Item.SetAttributeValue(Reader.GetName(i), Text(Reader(i)))
                Next
                Result.Add(Item)
            End While
        End Using
        Return Result
    End Function

    ''' <summary>The first row that Filter, given SQL, picks from Table; NotFound where there is none.</summary>
    Function FirstRow(ByVal Con As DbConnection, ByVal Table As String, ByVal Filter As String, ByVal NotFound As Exception) As XElement
        Dim Row = RowsXml(Con, "SELECT * FROM " & Table & " WHERE " & Filter, Table, "Row", New Hashtable).Elements().FirstOrDefault()
        If Row Is Nothing Then Throw NotFound
        Return Row
    End Function

    Function Scalar(ByVal Con As DbConnection, ByVal Sql As String, ByVal Values As IDictionary) As String
        Using Cmd = Command(Con, Sql, Values)
            Return Text(Cmd.ExecuteScalar())
        End Using
    End Function

    ''' <summary>Sql with each of Values as the parameter @Key; dates as text yyyy-MM-dd.</summary>
    Private Function Command(ByVal Con As DbConnection, ByVal Sql As String, ByVal Values As IDictionary) As DbCommand
        Dim Cmd = Con.CreateCommand()
        Cmd.CommandText = Sql
        For Each Key In Values.Keys
            Dim Parameter = Cmd.CreateParameter()
            Parameter.ParameterName = "@" & Key
            Parameter.Value = If(TypeOf Values(Key) Is Date, CDate(Values(Key)).ToString("yyyy-MM-dd"), Values(Key))
            Cmd.Parameters.Add(Parameter)
        Next
        Return Cmd
    End Function

    ''' <summary>A column's value as text: "" for NULL, numbers in the invariant culture.</summary>
    Private Function Text(ByVal Value As Object) As String
        Return If(IsDBNull(Value), "", Convert.ToString(Value, CultureInfo.InvariantCulture))
    End Function
End Module
