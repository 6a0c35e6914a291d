' Writes a 40-column plain-text cash bill for one transaction to a file for a receipt printer.
' CreatePrint reads the bill header and product rows through the bill-print helper. It then reads
' the store details and, when the bill has a customer, the customer details from stored
' procedures. From these it writes the store heading, the customer or order contact, the bill
' number and date, the item table, the totals and the footer messages. The caller must set the
' transaction properties first, because the queries and the file name are built from them;
' PrintFeedLines supplies the trailing feed length from store settings.
Imports System
Imports System.Collections
Imports System.Data.SqlClient
Imports System.Text
Imports System.Xml
Imports Fennoren.Shopaid
Imports Fennoren.Shopaid.Data4Sql
Imports System.IO
Imports Fennoren.Web.Help
Imports Fennoren.Web.Util4BillPrint
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.Common

''' <summary>
''' Callers set the properties below and then call CreatePrint. The properties write straight into
''' the Print_ fields, and CreatePrint reads those fields.
''' </summary>
Public Class AlvaLor
    Implements Fennoren.Shopaid.Interfaces.IBillPrint
    Private Print_StoreCode As Integer
    Private Print_TerminalNumber As Integer
    Private Print_TransactionDate As Date
    Private Print_TransactionNumber As Integer
    Private Print_TransactionSeries As String
    Private Print_Type As String
    Private Print_FilePath As String
    Private Print_Mode As String

    ''' <summary>
    ''' Fields from StoreOption down to GeneralOption are filled by PrintFeedLines. CreatePrint
    ''' reads only ForwardFeedLen of them, for the blank lines after the footer.
    ''' </summary>
    Private StoreOption As Option4Store
    Private ForwardFeedLen As Integer
    Private ReverseFeedLen As Integer
    Private BottomLines As Integer
    Private TopLines As Integer
    Private NoofLines As Integer
    Private GeneralOption As OptionParameter

    ''' <summary>
    ''' Returns "1" on success. On any exception it returns the exception message with the current
    ''' step number appended. For example, a failure while reading customer details returns the
    ''' message followed by "5".
    ''' </summary>
    Function CreatePrint() As Object Implements Interfaces.IBillPrint.CreatePrint
        Dim Balance As Double
        Dim StoreName As String = ""
        Dim cmd As DbCommand
        Dim Con As DbConnection
        Dim StoreNode As XmlNode
        Dim DocHeader, DocDetails, DocStore, DocCustomer As XmlDocument
        Dim xmlStoreStream, xmlCustomerstream As String
        Dim BillHeaderNode As XmlNode
        Dim Item As XmlNode
        Dim ProductList As XmlNodeList
        Dim CustomerNode As XmlNode
        Dim BillHeaderXml As String
        Dim NumberSeriesRecord As NumberSeries
        Dim OrderHeaderRecord As OrderHeader
        Dim OpGroup As OptionGroup
        Dim BillDetailXml As String
        Dim PrintPatientParameter As XmlNode
        Dim BillOptionsDoc As New XmlDocument
        ' Every centring, padding and truncation below is measured against this width of 40
        ' characters.
        Dim LineLen As Integer = 40
        Dim Message1 As String
        Dim TotalQuantity As Integer = 0
        Dim ADVANCEAMOUNT As Double
        Dim sw As StreamWriter
        Dim fs As FileStream
        Message1 = ""

        Dim ActionCount As Short

        Try
            '1. Get all the data required for Bill Print 
            If Type = "Bill" Then Type = "Cash Bill" Else Type = "Cash Bill Copy"
            ' ActionCount is a Short, so each quoted step number is converted implicitly. It only
            ' marks how far the print got, for the error text returned by the Catch block.
            ActionCount = "1"
 
            Dim HashSql As Hashtable = New Hashtable
            Dim TotalDiscountAmount As Double = 0.0

            Con = Helper.GetConnection
            If Con.State <> ConnectionState.Open Then Con.Open()
            ActionCount = "2"
            cmd = Helper.GetCommand
            HashSql.Add("bDate", Print_TransactionDate)
            HashSql.Add("bSeries", Print_TransactionSeries)
            HashSql.Add("bNumber", Print_TransactionNumber)
            HashSql.Add("SCode", Print_StoreCode)
            ' Series and number joined without a separator, for example "A" and 125 give "A125".
            ' This text is both the bill number printed on the bill and the file name.
            Message1 = Trim(Print_TransactionSeries) & Trim(Print_TransactionNumber)


            BillHeaderXml = Fennoren.Web.Util4BillPrint.BillPrintHelper.GetBillCopyHeader4Print(Con, HashSql, 2)
            ActionCount = "3"
            BillDetailXml = Fennoren.Web.Util4BillPrint.BillPrintHelper.GetBillCopyDetail4Print(Con, HashSql, 2)
            DocHeader = New XmlDocument
            DocHeader.LoadXml(BillHeaderXml)
            DocDetails = New XmlDocument
            DocDetails.LoadXml(BillDetailXml)
            ActionCount = "4"
          
            ' An Integer compared with Nothing is compared with 0, so store details are fetched
            ' only for a nonzero store code.
            If Not Print_StoreCode = Nothing Then
                xmlStoreStream = Helper.GetResult4StoredProcedure("ssp_GetStoreDetails4PrintOut", Print_StoreCode)
                ' Reply text without a StoreDetails element is treated as a failure. The exception
                ' text carries the bill header XML and the procedure name.
                If xmlStoreStream.Contains("<StoreDetails>") Then
                    DocStore = New XmlDocument
                    DocStore.LoadXml(xmlStoreStream)
                Else
                    Throw New ApplicationException(BillHeaderXml & " - ssp_GetStoreDetails4PrintOut")
                End If
            End If

            StoreNode = DocStore.DocumentElement.SelectSingleNode("//StoreDetails/Store")

            ActionCount = "5"
            ' The header node is read again at step 6, giving the same node from the same
            ' document.
            BillHeaderNode = DocHeader.DocumentElement.SelectSingleNode("//BillInfo/BillHeader")
            Dim CustomerCode As String = BillHeaderNode.Attributes("CustomerCode").Value
            ' When the customer code is empty, missing or numerically zero, no customer record is
            ' read and CustomerNode stays unset. The customer block further down relies on the same
            ' test.
            If Not CustomerCode = "" And Not CustomerCode Is Nothing And Not Val(CustomerCode) = 0 Then
                xmlCustomerstream = Helper.GetResult4StoredProcedure("ssp_GetCustomerDetails4PrintOut", CustomerCode)
                If xmlCustomerstream.Contains("<CustomerDetails>") Then
                    DocCustomer = New XmlDocument
                    DocCustomer.LoadXml(xmlCustomerstream)
                    CustomerNode = DocCustomer.DocumentElement.SelectSingleNode("//CustomerDetails/Customer")
                Else
                    Throw New ApplicationException(BillHeaderXml & " - ssp_GetCustomerDetails4PrintOut")
                End If
            End If

            ActionCount = "6"
            BillHeaderNode = DocHeader.DocumentElement.SelectSingleNode("//BillInfo/BillHeader")
            ProductList = DocDetails.DocumentElement.SelectNodes("//BillInfo/Product")

            OpGroup = New OptionGroup("OptionGroupDescription = 'Bill'", Con)
            NumberSeriesRecord = New Fennoren.Shopaid.Data4Sql.NumberSeries("SeriesName = '" & SqlText(Print_TransactionSeries) & "'", Con)
            BillOptionsDoc.LoadXml(OpGroup.GetOptionParametersXML(Print_StoreCode))
            PrintPatientParameter = BillOptionsDoc.SelectSingleNode("//BillOptions/Parameter[@ParameterKey = 'PrintPatient']")
            ActionCount = "7"




            ' A series whose combined name holds a character not allowed in file names raises an
            ' ArgumentException. The Catch block returns it with step "7", and no file is created.
            If Message1.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 Then
                Throw New ArgumentException("Invalid transaction series.")
            End If
            ' FileMode.Create replaces any earlier file of the same name. For example, FilePath
            ' "Bills", series "A" and number 125 give Bills\A125.txt.
            Dim NewFile As String = Print_FilePath & "\" & Message1 & ".txt"
            fs = New FileStream(NewFile, FileMode.Create, FileAccess.Write)
            


            sw = New StreamWriter(fs)

            ' The store brand name is used when present. Otherwise the client name from setup
            ' becomes the heading.
            If StoreNode.Attributes("StoreBrandName").Value <> "" Then
                StoreName = StoreNode.Attributes("StoreBrandName").Value
            Else
                StoreName = Fennoren.Shopaid.Data4Sql.Setup.GetClientName(Con)

            End If


            ActionCount = "8"

            ' Must run before the trailing feed loop, which reads ForwardFeedLen. A missing
            ' general parameter makes it throw, and the print then ends with step "8".
            PrintFeedLines(Con)


            ' Chr(27) is the escape character, written before "M" and the centred name. Centring
            ' pads to half the text length plus 20. Double-to-Integer conversion rounds to even,
            ' so "ABC" pads to 22 (21.5 rounds up) and a 5-letter name also pads to 22 (22.5
            ' rounds down).
            sw.WriteLine(Chr(27) + "M" + StoreName.PadLeft((StoreName.Length / 2) + (LineLen / 2)))
            Dim Address As New StringBuilder


            ' Each nonempty address line is centred with the same half-length-plus-20 rule. Empty
            ' ones are skipped entirely.
            If Not StoreNode.Attributes("Address1").Value = "" Then sw.WriteLine(StoreNode.Attributes("Address1").Value.PadLeft((StoreNode.Attributes("Address1").Value.Length / 2) + (LineLen / 2)))
            If Not StoreNode.Attributes("Address2").Value = "" Then sw.WriteLine(StoreNode.Attributes("Address2").Value.PadLeft((StoreNode.Attributes("Address2").Value.Length / 2) + (LineLen / 2)))
            If Not StoreNode.Attributes("Address3").Value = "" Then sw.WriteLine(StoreNode.Attributes("Address3").Value.PadLeft((StoreNode.Attributes("Address3").Value.Length / 2) + (LineLen / 2)))

            ActionCount = "9"
            If Not StoreNode.Attributes("CityName").Value = "" Then Address.Append(StoreNode.Attributes("CityName").Value)
            If Not StoreNode.Attributes("Pincode").Value = "" Then Address.Append(" " & StoreNode.Attributes("Pincode").Value)
            ' Written even when both city and pincode are empty, giving a line of 20 spaces.
            sw.WriteLine(Address.ToString.PadLeft((Address.Length / 2) + (LineLen / 2)))
            Address.Remove(0, Address.Length)
            If Not StoreNode.Attributes("LandLine").Value = "" Then Address.Append("PH: " & StoreNode.Attributes("LandLine").Value)
            ' Left clips the centred text to 40 characters, so a long phone number cannot wrap
            ' onto the next printed line.
            sw.WriteLine(Left(Address.ToString.PadLeft((LineLen / 2) + (Address.ToString.Length / 2)), LineLen))
            Address.Remove(0, Address.Length)
            ' Only the part of the TIN before the first comma is printed.
            If Not StoreNode.Attributes("TINNumber").Value = "" Then Address.Append("TIN No:" & StoreNode.Attributes("TINNumber").Value.Split(","c)(0))
            If Not StoreNode.Attributes("CSTNumber").Value = "" Then Address.Append(" CST No:" & StoreNode.Attributes("CSTNumber").Value)
            sw.WriteLine(Left(Address.ToString.PadLeft((LineLen / 2) + (Address.ToString.Length / 2)), LineLen))
            Address.Remove(0, Address.Length)

            ActionCount = "10"
            sw.WriteLine()

            If Not BillHeaderNode.Attributes("CustomerCode").Value = "" And Not Val(BillHeaderNode.Attributes("CustomerCode").Value) = 0 Then
                sw.WriteLine(Left("Name:" & BillHeaderNode.Attributes("CustomerName").Value, LineLen))
                ' The first address line prints BAAddress1 when either of the first two address
                ' fields is filled. The next line joins address 2 and 3. Each is cut and padded to
                ' exactly 40 characters.
                If Not CustomerNode.Attributes("BAAddress1").Value = "" Or Not CustomerNode.Attributes("BAAddress2").Value = "" Then sw.WriteLine(Left("Address:" & CustomerNode.Attributes("BAAddress1").Value, LineLen).PadRight(LineLen))
                If Not CustomerNode.Attributes("BAAddress2").Value = "" Or Not CustomerNode.Attributes("BAAddress3").Value = "" Then sw.WriteLine(Left(CustomerNode.Attributes("BAAddress2").Value & " " & CustomerNode.Attributes("BAAddress3").Value, LineLen).PadRight(LineLen))
                If Not CustomerNode.Attributes("BACity").Value = "" Then sw.WriteLine(Left(CustomerNode.Attributes("BACity").Value & " " & CustomerNode.Attributes("BAPinCode").Value, LineLen).PadRight(LineLen))
                If Not CustomerNode.Attributes("BAMobile").Value = "" Then sw.WriteLine(Left("Phone No:" & CustomerNode.Attributes("BAMobile").Value, LineLen).PadRight(LineLen))

                ActionCount = "11"

            Else
                ' For a bill without a customer, contact details come from the linked order's
                ' billing fields. Nothing is printed when the header has no order date.
                If BillHeaderNode.Attributes.GetNamedItem("OrderDate") IsNot Nothing Then
                    If Not BillHeaderNode.Attributes("OrderDate").Value = "" Then
                        OrderHeaderRecord = New Fennoren.Shopaid.Data4Sql.OrderHeader("OrderDate='" & SqlText(BillHeaderNode.Attributes("OrderDate").Value) & "' AND OrderNumber=" & BillHeaderNode.Attributes("OrderNumber").Value & " AND OrderSeries ='" & SqlText(BillHeaderNode.Attributes("OrderSeries").Value) & "'", Con)
                        sw.WriteLine(Left("Name:" & OrderHeaderRecord.CustomerName, LineLen))
                        If Not OrderHeaderRecord.BillingAddress1 = "" Or Not OrderHeaderRecord.BillingAddress2 = "" Then sw.WriteLine(Left("Address:" & OrderHeaderRecord.BillingAddress1, LineLen).PadRight(LineLen))
                        If Not OrderHeaderRecord.BillingAddress2 = "" Or Not OrderHeaderRecord.BillingAddress3 = "" Then sw.WriteLine(Left(OrderHeaderRecord.BillingAddress2 & " " & OrderHeaderRecord.BillingAddress3, LineLen).PadRight(LineLen))
                        If Not OrderHeaderRecord.BillingCity = "" Then sw.WriteLine(Left(OrderHeaderRecord.BillingCity, LineLen).PadRight(LineLen))
                        If Not OrderHeaderRecord.ContactNumber = "" Then sw.WriteLine(Left("Phone No:" & OrderHeaderRecord.ContactNumber, LineLen).PadRight(LineLen))
                    End If
                End If
                ActionCount = "12"

            End If


            ActionCount = "13"
           
            ' For a bill without a customer, the next line reads "Phone No:". For a customer bill
            ' Address is already empty after step 9, so a line of 40 spaces is written instead.
            If BillHeaderNode.Attributes("CustomerCode").Value = "" Or Val(BillHeaderNode.Attributes("CustomerCode").Value) = 0 Then
                Address.Remove(0, Address.Length)
                Address.Append("Phone No:")
            End If
            sw.WriteLine(Left(Address.ToString.PadRight(LineLen), LineLen))
            Address.Remove(0, Address.Length)


            ActionCount = "14"
            sw.WriteLine("")
            sw.WriteLine(Type.PadLeft((LineLen / 2) + (Type.Length / 2)))
            sw.WriteLine("")
            Address.Remove(0, Address.Length)

            ActionCount = "15"
            ' " Date:" plus an 11-character dd-MMM-yyyy date is 17 characters, so PadLeft(15) adds
            ' no spaces. The appended vbCrLf leaves a blank line after it.
            Address.Append("No:" & Message1.PadRight(10) & " Time:" & Format(CDate(BillHeaderNode.Attributes("BillTime").Value), "hh:mmtt") & " " & (" Date:" & Print_TransactionDate.ToString("dd-MMM-yyyy")).PadLeft(15))
            sw.WriteLine(Address.ToString & vbCrLf)
            If BillHeaderNode.Attributes.GetNamedItem("OrderDate") IsNot Nothing Then
                If Not BillHeaderNode.Attributes("OrderDate").Value = "" Then
                    ' Printed only when the header carries a nonempty order date, the same test
                    ' used at step 12 and for the advance.
                    sw.WriteLine("O.No:" & BillHeaderNode.Attributes("OrderNumber").Value.PadRight(10) & " " & (" O.Date:" & Format(CDate(BillHeaderNode.Attributes("OrderDate").Value), "dd/MM/yyyy")).PadLeft(10))
                End If
            End If

            For i As Integer = 1 To LineLen
                sw.Write("-")
            Next
            sw.WriteLine()

            ActionCount = "16"

            ' The column widths 18, 4, 7 and 8 plus three separating spaces total exactly 40.
            Dim TempStr As String = "Particulars".PadRight(18) & " "
            TempStr = TempStr & "Qty".PadLeft(4) & " "
            TempStr = TempStr & "Rate".PadLeft(7) & " "
            TempStr = TempStr & "Amount".PadLeft(8)

            sw.WriteLine(TempStr)

            For i As Integer = 1 To LineLen
                sw.Write("-")
            Next
            sw.WriteLine()

            ActionCount = "17"
            Dim str As New StringBuilder
            Dim Amount As Double = 0.0
            Dim TotalBilledQuantity As Integer = 0
            For Each Item In ProductList
                TotalQuantity += 1
                ' Only rows with a positive quantity add to the amount and the billed quantity.
                ' Every row is still printed. Val turns a non-numeric quantity into 0, but CDbl
                ' throws on a non-numeric amount.
                If Val(Item.Attributes("Quantity").Value) > 0 Then
                    Amount = Amount + CDbl(Item.Attributes("Amount").Value)
                    TotalBilledQuantity = TotalBilledQuantity + CInt(Val(Item.Attributes("Quantity").Value))
                End If


                ' Discounts are summed on any row with a positive discount, whatever its quantity.
                If Val(Item.Attributes("Discount").Value) > 0 Then
                    TotalDiscountAmount = TotalDiscountAmount + Val(Item.Attributes("Discount").Value)
                End If


                str.Remove(0, str.Length)
                ' Only the product name is cut to its 18-character column. Quantity, MRP and
                ' amount are padded but never cut, so longer values push the line past 40.
                str.Append(Left(Item.Attributes("ProductName").Value.PadRight(18), 18) & " ")
                str.Append(Item.Attributes("Quantity").Value.PadLeft(4) & " ")
                str.Append(Item.Attributes("MRP").Value.PadLeft(7) & " ")
                str.Append(Item.Attributes("Amount").Value.PadLeft(8))
                sw.WriteLine(str.ToString)
            Next

            ActionCount = "18"


            For i As Integer = 1 To LineLen
                sw.Write("-")
            Next
            sw.WriteLine()


            ' A bill without an order, or a missing order record, gives an advance of 0 instead of
            ' ending the print. Any other error still ends it.
            If BillHeaderNode.Attributes.GetNamedItem("OrderDate") IsNot Nothing AndAlso Not BillHeaderNode.Attributes("OrderDate").Value = "" Then
                Try
                    ' Matches the order on store code as well as date, series and number. The
                    ' contact lookup above matches on the last three only.
                    OrderHeaderRecord = New Fennoren.Shopaid.Data4Sql.OrderHeader("StoreCode=" & Print_StoreCode & " AND OrderDate='" & SqlText(BillHeaderNode.Attributes("OrderDate").Value) & "' AND OrderSeries='" & SqlText(BillHeaderNode.Attributes("OrderSeries").Value) & "' AND OrderNumber=" & BillHeaderNode.Attributes("OrderNumber").Value, Con)
                    ADVANCEAMOUNT = OrderHeaderRecord.AdvanceAmount
                Catch ex As OrderHeaderNotFoundException
                    ADVANCEAMOUNT = 0
                End Try
            Else
                ADVANCEAMOUNT = 0
            End If

            ActionCount = "19"

            Balance = Amount - ADVANCEAMOUNT
            Balance = Balance - TotalDiscountAmount
            Balance = Amount - TotalDiscountAmount

            ' Items come from the header's TotalItems, while Qty is the billed quantity summed
            ' from positive-quantity rows.
            sw.WriteLine("Items:" & BillHeaderNode.Attributes("TotalItems").Value.PadLeft(5) & " Qty:" & CStr(TotalBilledQuantity).PadLeft(6) & " Amount:" & Format(Amount, "FIXED").PadLeft(10))

            If TotalDiscountAmount <> 0 Then
                ' 29 + 11 = 40, so the label and value end at the right margin. The discount line
                ' appears only when the summed discount is nonzero.
                sw.WriteLine("Discount:".PadLeft(29) & Format(TotalDiscountAmount, "FIXED").PadLeft(11))
            End If
            ' "E.&O.E." (7 characters) + 22 + 11 = 40. The received amount printed is the order's
            ' advance, or 0 when there is none.
            sw.WriteLine("E.&O.E." & "Received Amt:".PadLeft(22) & Format(ADVANCEAMOUNT, "FIXED").PadLeft(11))
            ' Balance holds Amount minus discount at this point. For example, amount 500.00,
            ' discount 20.00 and advance 100.00 print BalancePaid 480.00.
            sw.WriteLine("BalancePaid:".PadLeft(29) & Format(Balance, "FIXED").PadLeft(11))
            ' Val turns an empty ROD attribute into 0, which prints as 0.00.
            sw.WriteLine("ROD:".PadLeft(29) & Format(Val(BillHeaderNode.Attributes("ROD").Value), "FIXED").PadLeft(11))
            ' With amount 500.00, discount 20.00 and ROD 0.40, NetAmount prints 480.40. "FIXED"
            ' always shows two decimals.
            sw.WriteLine("S.O:" & "NetAmount:".PadLeft(25) & Format(Amount - TotalDiscountAmount + Val(BillHeaderNode.Attributes("ROD").Value), "FIXED").PadLeft(11))

            ActionCount = "21"
            For i As Integer = 1 To LineLen
                sw.Write("-")
            Next
            sw.WriteLine()

            ' Message1 is reused here for footer text, after it has served as the bill number and
            ' file name. Empty footer messages are skipped.
            Message1 = Fennoren.Web.Util4BillPrint.BillPrintHelper.GetBillFooterMessage1(Print_StoreCode, Con)
            If Message1 <> "" Then
                sw.WriteLine(Message1.PadLeft((Message1.Length / 2) + (LineLen / 2)))
            End If
            Message1 = Fennoren.Web.Util4BillPrint.BillPrintHelper.GetBillFooterMessage2(Print_StoreCode, Con)
            If Message1 <> "" Then
                sw.WriteLine(Message1.PadLeft((Message1.Length / 2) + (LineLen / 2)))
            End If
            ActionCount = "22"
            ' Adds ForwardFeedLen blank lines, read by PrintFeedLines at step 8. A value of 0 or
            ' less adds none.
            For i As Integer = 1 To ForwardFeedLen
                sw.WriteLine()
            Next

            ActionCount = "23"

            sw.Close()
            fs.Close()

        Catch ex As Exception
            ' The Finally block still runs after this return, closing the connection and both
            ' streams.
            Return ex.Message & CStr(ActionCount)

        Finally
            If Con.State <> ConnectionState.Closed Then Con.Close()

            If Not sw Is Nothing Then
                sw.Close()
                sw.Dispose()
            End If

            If Not fs Is Nothing Then
                fs.Close()
                fs.Dispose()
            End If

        End Try
        ' Reached only when the Try block completed, because the Catch block returns early.
        Return "1"
    End Function

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal, for example
    ''' O'Neil becomes O''Neil. Nothing is returned unchanged.
    ''' </summary>
    Private Shared Function SqlText(ByVal Value As String) As String
        If Value Is Nothing Then Return Value
        Return Value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Reads five layout settings. Each first tries the store-specific option in option group 2 for
    ''' Print_StoreCode, and on Option4StoreNotFoundException falls back to the general parameter
    ''' with the named key. Val turns non-numeric text into 0, and any other failure is thrown on to
    ''' the caller.
    ''' </summary>
    Public Sub PrintFeedLines(ByVal Con As DbConnection)
        Try
            Try
                StoreOption = New Option4Store("OptionGroupID=2 AND ParameterID=62 AND StoreCode=" & Print_StoreCode, Con)
                ReverseFeedLen = Val(StoreOption.StoreSpecificValue)
            Catch ex As Option4StoreNotFoundException
                GeneralOption = New OptionParameter("ParameterKey = 'ReverseFeed'", Con)
                ReverseFeedLen = Val(GeneralOption.ParameterValue)
            End Try
            Try
                StoreOption = New Option4Store("OptionGroupID=2 AND ParameterID=74 AND StoreCode=" & Print_StoreCode, Con)
                TopLines = Val(StoreOption.StoreSpecificValue)
            Catch ex As Option4StoreNotFoundException
                GeneralOption = New OptionParameter("ParameterKey = 'LinesTopSkip'", Con)
                TopLines = Val(GeneralOption.ParameterValue)
            End Try
            Try
                StoreOption = New Option4Store("OptionGroupID=2 AND ParameterID=76 AND StoreCode=" & Print_StoreCode, Con)
                NoofLines = Val(StoreOption.StoreSpecificValue)
            Catch ex As Option4StoreNotFoundException
                GeneralOption = New OptionParameter("ParameterKey = 'LinesPerPage'", Con)
                NoofLines = Val(GeneralOption.ParameterValue)
            End Try
            Try
                StoreOption = New Option4Store("OptionGroupID=2 AND ParameterID=75 AND StoreCode=" & Print_StoreCode, Con)
                BottomLines = Val(StoreOption.StoreSpecificValue)
            Catch ex As Option4StoreNotFoundException
                GeneralOption = New OptionParameter("ParameterKey = 'LinesBottomSkip'", Con)
                BottomLines = Val(GeneralOption.ParameterValue)
            End Try
            Try
                StoreOption = New Option4Store("OptionGroupID=2 AND ParameterID=61 AND StoreCode=" & Print_StoreCode, Con)
                ForwardFeedLen = Val(StoreOption.StoreSpecificValue)
            Catch ex As Option4StoreNotFoundException
                GeneralOption = New OptionParameter("ParameterKey = 'ForwardFeed'", Con)
                ForwardFeedLen = Val(GeneralOption.ParameterValue)

            End Try
        Catch ex As Exception
            Throw ex
        End Try

    End Sub
#Region " Properties "

    ''' <summary>
    ''' Directory in which CreatePrint creates the bill text file. It is joined to the file name
    ''' with a backslash.
    ''' </summary>
    Public Property [FilePath]() As String Implements Interfaces.IBillPrint.FilePath
        Get
            Return Print_FilePath
        End Get

        Set(ByVal Value As String)
            Print_FilePath = Value
        End Set
    End Property

    Public Property [Mode]() As String Implements Interfaces.IBillPrint.Mode
        Get
            Return Print_Mode
        End Get

        Set(ByVal Value As String)
            Print_Mode = Value
        End Set
    End Property
    Public Property StoreCode() As Integer Implements Interfaces.IBillPrint.StoreCode
        Get
            Return Print_StoreCode
        End Get
        Set(ByVal Value As Integer)
            Print_StoreCode = Value
        End Set
    End Property
    Public Property TerminalNumber() As Integer Implements Interfaces.IBillPrint.TerminalNumber
        Get
            Return Print_TerminalNumber
        End Get
        Set(ByVal Value As Integer)
            Print_TerminalNumber = Value
        End Set
    End Property
    Public Property TransactionDate() As Date Implements Interfaces.IBillPrint.TransactionDate
        Get
            Return Print_TransactionDate
        End Get
        Set(ByVal Value As Date)
            Print_TransactionDate = Value
        End Set
    End Property
    Public Property TransactionNumber() As Integer Implements Interfaces.IBillPrint.TransactionNumber
        Get
            Return Print_TransactionNumber
        End Get
        Set(ByVal Value As Integer)
            Print_TransactionNumber = Value
        End Set
    End Property

    Public Property TransactionSeries() As String Implements Interfaces.IBillPrint.TransactionSeries
        Get
            Return Print_TransactionSeries
        End Get
        Set(ByVal Value As String)
            Print_TransactionSeries = Value
        End Set
    End Property
    ''' <summary>
    ''' CreatePrint reads "Bill" as an original and any other value as a copy, then overwrites this
    ''' property with the heading text.
    ''' </summary>
    Public Property [Type]() As String Implements Interfaces.IBillPrint.Type
        Get
            Return Print_Type
        End Get
        Set(ByVal Value As String)
            Print_Type = Value
        End Set
    End Property
#End Region
End Class
