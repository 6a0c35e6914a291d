''' <summary>
''' Prints through AlvaLor as the host calls it, into a folder of each test's own that also holds
''' the database made from the schema and the sample rows of stubs/.
''' </summary>
Public Class BillPrintTests
    Implements IDisposable

    ''' <summary>
    ''' The folder's name is a fresh GUID, so no two test instances share it. It ends with the
    ''' separator, so Printed can append a file name directly.
    ''' </summary>
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar

    Public Sub New()
        Directory.CreateDirectory(Folder)
        ' This is set before Run opens the first connection, so anything that reads DataDirectory
        ' from then on gets this test's folder.
        AppDomain.CurrentDomain.SetData("DataDirectory", Folder)
        ' The schema is joined ahead of the sample rows because the inserts need the tables to
        ' exist already. Both then run as one command text.
        Run(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "schema.sql")) &
            File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sample.sql")))
    End Sub

    Private Sub Run(ByVal Sql As String)
        ' No transaction is begun here, so the statements take effect before Print. The plug-in's
        ' own connections therefore see them.
        Using Con = Helper.GetConnection(), Cmd = Con.CreateCommand()
            Con.Open()
            Cmd.CommandText = Sql
            Cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>What CreatePrint returns for store 1's bill Series Number of 2026-12-16.</summary>
    Private Function Print(ByVal Series As String, ByVal Number As Integer, ByVal Type As String) As String
        ' The properties are set as the host sets them. Mode and TerminalNumber stay at their
        ' defaults.
        Dim Bill As IBillPrint = New AlvaLor()
        Bill.StoreCode = 1
        Bill.TransactionDate = #12/16/2026#
        Bill.TransactionSeries = Series
        Bill.TransactionNumber = Number
        Bill.Type = Type
        ' FilePath is given without the trailing separator. Printed still expects the file at
        ' Folder plus the series and number, for example CB101.txt.
        Bill.FilePath = Folder.TrimEnd(Path.DirectorySeparatorChar)
        ' CreatePrint returns an Object, which is converted to String here to match the function's
        ' type.
        Return Bill.CreatePrint()
    End Function

    Private Function Printed(ByVal Name As String) As String()
        Return File.ReadAllLines(Folder & Name & ".txt")
    End Function

    Private Shared Function FeedLines(ByVal Lines As String()) As Integer
        ' This counts the empty lines at the end of the file. For example, lines "a", "", "", ""
        ' give 3, because TakeWhile stops at "a" when reading backwards.
        Return Lines.Reverse().TakeWhile(Function(Line) Line = "").Count()
    End Function

    <Fact>
    Public Sub PrintsCashBillOfRegisteredCustomer()
        Assert.Equal("1", Print("CB", 101, "Bill"))
        Dim Lines = Printed("CB101")
        Assert.Equal(Chr(27) & "M             Lakeside Mart", Lines(0))
        For Each Line In {"      TIN No:32AB1234 CST No:C-778", "Name:Asha Menon", "Address:4 Lake View".PadRight(40),
                          "Phone No:9847000001".PadRight(40), "               Cash Bill",
                          "Basmati Rice 5kg      2  450.00   900.00", "Sunflower Oil 1L      1  180.00   180.00",
                          "Items:    3 Qty:     6 Amount:   1365.00", "                    Discount:      20.00",
                          "E.&O.E.         Received Amt:       0.00", "S.O:               NetAmount:    1345.40",
                          "         Thank you, visit again"}
            Assert.Contains(Line, Lines)
        Next
        ' Six trailing lines come from the sample's store-specific feed value.
        ' ForwardFeedFallsBackToGeneralValue gets 4 once that value is deleted.
        Assert.Equal(6, FeedLines(Lines))
    End Sub

    <Fact>
    Public Sub PrintsCopyOfBillMadeFromOrder()
        Assert.Equal("1", Print("CB", 102, "Copy"))
        Dim Lines = Printed("CB102")
        For Each Line In {"             Cash Bill Copy", "Name:Ravi Kumar", "Birthday Cake 1kg     1  750.00   750.00",
                          "E.&O.E.         Received Amt:     300.00"}
            Assert.Contains(Line, Lines)
        Next
        Assert.Contains(Lines, Function(Line) Line.StartsWith("O.No:5 "))
        Assert.DoesNotContain(Lines, Function(Line) Line.Contains("Discount:"))
    End Sub

    <Fact>
    Public Sub SeriesNotAllowedInFileNameReturnsMessageAndStep()
        ' The series is added to NumberSeries and to BillHeader so that the run gets as far as
        ' step 7. The expected text is the message with the step number attached and no separator.
        Run("INSERT INTO NumberSeries VALUES ('C/B'); INSERT INTO BillHeader VALUES (1, '2026-12-16', 'C/B', 101, 7, '14:05:00', 0, 0, NULL, NULL, NULL)")
        Assert.Equal("Invalid transaction series.7", Print("C/B", 101, "Bill"))
        ' The search covers all subdirectories because a file named C/B101.txt would land in a
        ' subfolder C.
        Assert.Empty(Directory.GetFiles(Folder, "*.txt", SearchOption.AllDirectories))
    End Sub

    <Fact>
    Public Sub ForwardFeedFallsBackToGeneralValue()
        Run("DELETE FROM Option4Store")
        Print("CB", 101, "Bill")
        Assert.Equal(4, FeedLines(Printed("CB101")))
    End Sub

    <Fact>
    Public Sub StoreWithoutBrandNamePrintsClientName()
        Run("UPDATE Store SET StoreBrandName = ''")
        Print("CB", 101, "Bill")
        Assert.Equal(Chr(27) & "M           Lakeside Retail Ltd", Printed("CB101")(0))
    End Sub

    <Fact>
    Public Sub LineWithoutPositiveQuantityIsPrintedButNotCounted()
        ' This adds a second line with quantity -1 and amount -750 to bill 102. If that line were
        ' counted, the totals would drop to 0 items, 0 quantity and 0.00 amount. They stay at 1, 1
        ' and 750.00.
        Run("INSERT INTO BillDetail VALUES (1, '2026-12-16', 'CB', 102, 2, 'Cake Returned', -1, 750, -750, 0)")
        Print("CB", 102, "Copy")
        Dim Lines = Printed("CB102")
        Assert.Contains("Cake Returned        -1  750.00  -750.00", Lines)
        Assert.Contains("Items:    1 Qty:     1 Amount:    750.00", Lines)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The folder is deleted recursively, so the database and the printed files go with it.
        Directory.Delete(Folder, True)
    End Sub
End Class
