' The helpers of cuscom, as the rest of the program calls them.
Public Class CuscomTests
    ''' <summary>
    ''' Record fields are joined with Chr(6), the separator the record helpers split on.
    ''' </summary>
    Private Shared ReadOnly F6 As String = Chr(6)

    <Fact>
    Public Sub DelimitedFieldsAreReadAndFound()
        ' Field indexes start at 1, and index 0 returns the number of fields as a string.
        Assert.Equal("b", getoke("a,b,c", ",", 2))
        Assert.Equal("3", getoke("a,b,c", ",", 0))
        ' Passing True for new1 makes getoke2 split the given text afresh.
        Assert.Equal("c", getoke2("a,b,c", ",", 3, True))
        ' Without new1 the field comes from the previous call's split.
        Assert.Equal("a", getoke2("x,y,z", ",", 1))
        ' Findtoke compares without case, so "b" finds "B" at field 2, and it returns "0" when
        ' nothing matches; Findtoke2 returns the position as an Integer.
        Assert.Equal("2", Findtoke("a,B,c", ",", "b"))
        Assert.Equal("0", Findtoke("a,B,c", ",", "d"))
        Assert.Equal(3, Findtoke2("a,B,c", ",", "c"))
    End Sub

    <Fact>
    Public Sub DelimitedFieldsPastTheEndOrEmptyOrWithoutSeparator()
        ' An index past the end falls back to the field count, empty text gives the Integer 0, and
        ' text with no separator is returned whole for any index from 1 up.
        Assert.Equal("3", getoke("a,b,c", ",", 5))
        Assert.Equal(0, getoke("", ",", 1))
        Assert.Equal("abc", getoke("abc", ",", 2))
        Assert.Equal(1, getoke("abc", ",", 0))
        ' reptoke returns Nothing for empty text and leaves the text unchanged when the index is
        ' past the end; deltoke does the same past the end.
        Assert.Null(reptoke("", ",", 1, "X"))
        Assert.Equal("a,b,c", reptoke("a,b,c", ",", 5, "X"))
        Assert.Equal("a,b,c", deltoke("a,b,c", ",", 4))
        Assert.Equal("", deltoke("a", ",", 1))
    End Sub

    <Fact>
    Public Sub DelimitedFieldsAreReplacedDeletedMovedAndAppended()
        Assert.Equal("a,X,c", reptoke("a,b,c", ",", 2, "X"))
        Assert.Equal("a,b,X", reptoke("a,b,c", ",", 3, "X"))
        Assert.Equal("a,c", deltoke("a,b,c", ",", 2))
        Dim data As String = "a,b,c,d"
        ' Field 4 ("d") is moved to position 2 and the moved list is returned, while the variable
        ' passed in is left as "a,b,c" with field 4 taken out.
        Assert.Equal("a,d,b,c", MoveToke(data, ",", 4, 2))
        Assert.Equal("a,b,c", data)
        Dim held As String = "a"
        ' formatHolder appends the value after the separator, writes the result back into held,
        ' and returns held unchanged for an empty value.
        Assert.Equal("a,b", formatHolder(held, "b", ","))
        Assert.Equal("a,b", held)
        Assert.Equal("a,b", formatHolder(held, "", ","))
    End Sub

    <Fact>
    Public Sub EmptyValuesAreGuarded()
        ' nonull turns Nothing or DBNull into "", and nonull0 turns them into "0"; other values
        ' pass through.
        Assert.Equal("", nonull(Nothing))
        Assert.Equal("", nonull(DBNull.Value))
        Assert.Equal("x", nonull("x"))
        Assert.Equal("0", nonull0(Nothing))
        Assert.Equal("0", nonull0(DBNull.Value))
        Assert.Equal("x", nonull0("x"))
        ' Array_Check is True for an allocated empty array and False only for Nothing.
        Assert.True(Array_Check(New String() {}))
        Assert.False(Array_Check(Nothing))
    End Sub

    <Fact>
    Public Sub NumberAndPriceKeysAreFiltered()
        Assert.True(ValidateNumInput(13))
        Assert.False(ValidateNumInput(65))
        ' ValidNumber allows at most two decimals and rejects non-numeric text.
        Assert.True(ValidNumber("1.23"))
        Assert.False(ValidNumber("1.234"))
        Assert.False(ValidNumber("abc"))
        ' The filters return the key when they accept it and 12 when they reject it: a third
        ' decimal or a letter is refused, but key 8 still passes after two decimals.
        Assert.Equal(53, checkNumber("1.2", 53))
        Assert.Equal(12, checkNumber("1.23", 53))
        Assert.Equal(12, checkNumber("1", 65))
        Assert.Equal(8, checkNumber("1.23", 8))
        ' CheckPrice refuses a second decimal point and a third decimal.
        Assert.Equal(46, CheckPrice("3", 46))
        Assert.Equal(12, CheckPrice("3.", 46))
        Assert.Equal(53, CheckPrice("3.4", 53))
        Assert.Equal(12, CheckPrice("3.45", 53))
    End Sub

    <Fact>
    Public Sub IPAddressKeysAreFilteredOnATextBox()
        ' Each case sets the box text first, because ValidIP reads the text already typed from the
        ' TextBox it is given.
        Dim box As New TextBox()
        Dim accepts = Function(text As String, key As Short)
                          box.Text = text
                          Return ValidIP(box, key)
                      End Function
        ' The cases cover a digit added to an octet, a digit on empty text, and dots that follow a
        ' digit, follow another dot, or would make a fourth dot.
        Assert.True(accepts("192.16", 56))
        Assert.False(accepts("192.25", 53))
        Assert.False(accepts("", 48))
        Assert.True(accepts("1.", 48))
        Assert.False(accepts("1.2.3.", 48))
        Assert.True(accepts("1.2.3", 46))
        Assert.False(accepts("1.2.3.4", 46))
        Assert.False(accepts("1.", 46))
        Assert.True(accepts("", 46))
        Assert.False(accepts("1", 65))
        Assert.True(accepts("1.", 8))
    End Sub

    <Fact>
    Public Sub TextAmountsAreCalculated()
        ' The amounts are text, so text that is not a number throws InvalidCastException instead
        ' of counting as zero.
        Assert.Equal(Of Decimal)(3.75D, ACalc("1.5", "2.25"))
        Dim empty As String = ""
        ' An empty second amount is counted as zero and written back as "0" into the variable.
        Assert.Equal(Of Decimal)(1.5D, SCalc("1.5", empty))
        Assert.Equal("0", empty)
        Assert.Equal(Of Decimal)(3D, Mcalc("1.5", "2"))
        Assert.Throws(Of InvalidCastException)(Sub() ACalc("abc", "1"))
        ' RoundN drops the third decimal, so 3.456 becomes 3.45.
        Assert.Equal(3.45, RoundN(3.456))
        ' Cnumeric keeps digits, minus signs and the decimal point ("a+1-2.5b" becomes "1-2.5"),
        ' and returns "0" when none of these are left.
        Assert.Equal("1-2.5", Cnumeric("a+1-2.5b"))
        Assert.Equal("0", Cnumeric("abc"))
        Assert.True(IsOdd(3))
        Assert.False(IsOdd(4))
        Assert.Equal("FF", Long2Hex(255))
    End Sub

    <Fact>
    Public Sub ValuesAreFormattedForDisplay()
        Assert.Equal("December", NMonth(12))
        ' Any number outside 1 to 12 gives "Unknowned".
        Assert.Equal("Unknowned", NMonth(13))
        ' Short text is padded with the fill character up to the length; longer text comes back as
        ' the padded five characters, then Chr(5), then the text from its second character.
        Assert.Equal("ab...", FillWith("ab", ".", 5))
        Assert.Equal("ab..." & Chr(5) & "bcdefgh", FillWith("abcdefgh", ".", 5))
        ' FormatPhone formats ten plain digits and strips a formatted number back to its digits.
        Assert.Equal("(123) 456 - 7890", FormatPhone("1234567890"))
        Assert.Equal("1234567890", FormatPhone("(123) 456 - 7890"))
        Assert.Equal("1 2 3 ", FormatPhone2("123"))
        Assert.Equal("a b", FormatSpaces("  a   b  "))
    End Sub

    <Fact>
    Public Sub IdsAndRandomNumbers()
        ' Two hundred draws are enough to reach both ends, which shows that Rand includes 1 and 6.
        Dim draws = Enumerable.Range(1, 200).Select(Function(n) Rand(1, 6)).ToList()
        Assert.All(draws, Sub(draw) Assert.InRange(draw, 1, 6))
        Assert.Contains(1, draws)
        Assert.Contains(6, draws)
        ' The unique number contains today's date digits and has 16 to 20 digits in all.
        Dim unique As String = uniquenumber()
        Assert.Matches("^\d{16,20}$", unique)
        Assert.Contains(Replace(DateString(), "-", ""), unique)
        ' IsGUID only checks for the opening and closing braces.
        Assert.True(IsGUID("{abc}"))
        Assert.False(IsGUID("abc}"))
        Assert.False(IsGUID("{abc"))
    End Sub

    <Fact>
    Public Sub SetupIdIsRedrawnWhenARecordHoldsIt()
        ' Rnd(-1) then Randomize(5) reseeds the generator, so firstDraw is the value CheckSIDSetup
        ' draws first after the same reseed.
        Rnd(-1) : Randomize(5)
        Dim firstDraw As String = Replace(Rnd(1), ".", "")
        ' A local record keeps the setup id in field 9 and a remote one keeps it in field 11; when
        ' the first draw is already there, CheckSIDSetup draws again.
        Dim local As String = String.Join(F6, {"a", "L", "", "", "", "", "", "", firstDraw})
        Dim remote As String = String.Join(F6, {"b", "R", "", "", "", "", "", "", "", "", firstDraw})
        For Each record In {local, remote}
            Rnd(-1) : Randomize(5)
            Dim sid As String = CheckSIDSetup(record)
            Assert.Matches("^\d+$", sid)
            Assert.NotEqual(firstDraw, sid)
        Next
        Rnd(-1) : Randomize(5)
        ' A local record with the id in field 11 does not hold it where local records keep it, so
        ' the first draw is returned.
        Assert.Equal(firstDraw, CheckSIDSetup(String.Join(F6, {"c", "L", "", "", "", "", "", "", "", "", firstDraw})))
    End Sub

    <Fact>
    Public Sub GridAndListHelpersWorkOnTheCallersControls()
        Dim grid As New MSFlexGridLib.MSFlexGrid()
        grid.AddItem("old")
        ' Field 2 of the recordset holds the class names, separated by Chr(6); the grid is rebuilt
        ' as a header row plus one row per name, so the old row is gone.
        retriveClass(grid, New ADODB.Recordset(1, "name", "Tools" & F6 & "Paint"))
        Assert.Equal(3, grid.Rows)
        Assert.Equal({"Product class", "Tools", "Paint"}, Enumerable.Range(0, 3).Select(Function(row) grid.TextMatrix(row, 0)))
        ' An empty name list leaves only the header row.
        retriveClass(grid, New ADODB.Recordset(1, "name", ""))
        Assert.Equal(1, grid.Rows)
        Safeclear0(grid)
        Assert.Equal(0, grid.Rows)

        Dim list As New VB.ListBox()
        For Each item In {"a", "b", "c", "d"}
            list.AddItem(item)
        Next
        list.Selected(0) = True
        list.Selected(2) = True
        ' RemoveMulti removes every selected item, and the indexes stay correct after each
        ' removal.
        RemoveMulti(list)
        Assert.Equal({"b", "d"}, Enumerable.Range(0, list.ListCount).Select(Function(i) list.List(i)))

        Dim box As New TextBox With {.Text = "x"}
        Safeclear(box)
        Assert.Equal("", box.Text)
        ' Safeclear on an object without Text does nothing and throws nothing.
        Safeclear(New Object())
    End Sub

    <Fact>
    Public Sub ConnectionStringsAreBuiltFromSavedRecords()
        ' Record fields are name, L or R, database, kind, user, password, server and port; an
        ' empty MySQL user becomes sa.
        Dim mysql As String = String.Join(F6, {"main", "R", "shop", "MySQL", "", "pw", "localhost", "3306"})
        Dim access As String = String.Join(F6, {"local", "L", "shop.mdb", "MsAccess", "bob", ""})
        Assert.Equal("Driver={MySQL ODBC 3.51 Driver};Server=localhost;Port=3306;DATABASE=shop;UID=sa;PWD=pw", BuildConString(mysql))
        Assert.Equal("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=shop.mdb;Password=;User ID=bob;Mode=Read|Write|Share Deny None;", BuildConString(access))
        ' A database kind other than MySQL or MsAccess gives Nothing.
        Assert.Null(BuildConString(String.Join(F6, {"other", "R", "shop", "Oracle"})))
        ' checkDname matches only the first field of each record, which are separated by
        ' vbVerticalTab, so the database name "shop" is not found.
        Assert.True(checkDname("local", mysql & vbVerticalTab & access))
        Assert.False(checkDname("shop", mysql & vbVerticalTab & access))
    End Sub

    <Fact>
    Public Sub DatesAreWrittenForTheProvidersSql()
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        ' The invariant culture fixes the date text that Cmbook parses and writes.
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
        Try
            ' Mode 0 writes the date only, with no leading zero on the day; a DSN connection gets
            ' the text back unchanged.
            Assert.Equal("2026-12-5", Cmbook("2026-12-05 15:45:00", 0, "MYSQL"))
            Assert.Equal("2026-12-25 15:45:00", Cmbook("2026-12-25 15:45:00", 1, "Provider=MSDASQL.1;DSN=shop"))
            ' For Jet, today's date stands in for the given date, and mode 1 adds the given time
            ' to it.
            Assert.Equal(Today(), Cmbook("2026-12-25 15:45:00", 0, "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=x"))
            Assert.Equal(Today() & " 15:45:00", Cmbook("2026-12-25 15:45:00", 1, "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=x"))
            ' An unparseable date gives "", and an unknown provider gives Nothing.
            Assert.Equal("", Cmbook("notadate", 0, "MYSQL"))
            Assert.Null(Cmbook("2026-12-25 15:45:00", 1, "ORACLE"))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub TwelveHourTimesAreTurnedInto24HourForMySql()
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        ' en-US writes times with AM and PM, which makes Cmbook convert 12 AM to 00 and keep 12 PM
        ' as 12.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
        Try
            Assert.Equal("2026-12-25 15:45:00", Trim(Cmbook("2026-12-25 15:45:00", 1, "MYSQL")))
            Assert.Equal("2026-12-25 00:05:00", Trim(Cmbook("2026-12-25 00:05:00", 1, "MYSQL")))
            Assert.Equal("2026-12-25 12:05:00", Trim(Cmbook("2026-12-25 12:05:00", 1, "MYSQL")))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub SalesGraphAddsToTheHourAndTheTotal()
        ' Hour 0 is counted as hour 24.
        Dim hourNow As Integer = IIf(Hour(TimeOfDay()) = 0, 24, Hour(TimeOfDay()))
        ' Each section has 24 hour fields and then the total, separated by vbVerticalTab, and
        ' Agraph returns three such sections separated by vbTab.
        Dim section = Function(count As String, total As String) String.Join(vbVerticalTab, Enumerable.Range(1, 24).Select(Function(field) If(field = hourNow, count, "0"))) & vbVerticalTab & total
        Dim first As String = Agraph("", "12.50", 2)
        Assert.Equal(String.Join(vbTab, Enumerable.Repeat(section("2", "12.50"), 3)), first)
        ' A second sale of 2 at 12.50 doubles both the hour count and the total in every section.
        Assert.Equal(String.Join(vbTab, Enumerable.Repeat(section("4", "25.00"), 3)), Agraph(first, "12.50", 2))
    End Sub

    <Fact>
    Public Sub TextIsSaltedAndUnsalted()
        ' unSalt with the same number reverses Saltshake.
        Assert.Equal("077110", Saltshake("Hi", 5))
        Assert.Equal("Hi", unSalt("077110", 5))
    End Sub

    <Fact>
    Public Sub InstalledBitnessIsX32WithoutProgramFilesX86()
        Assert.Equal(Bitversion.x32, checkBitInstalled())
    End Sub
End Class
