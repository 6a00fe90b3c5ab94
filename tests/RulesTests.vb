Imports Newtonsoft.Json.Linq

''' <summary>
''' The rules the sync rests on: financial years, text escaping, message collecting, the
''' CryptoHelper round trip and the grouping of the reports.
''' </summary>
Public Class RulesTests

    ''' <summary>
    ''' The changed cipher must make Decrypt throw CryptographicException or a type derived from it,
    ''' because ThrowsAny accepts derived types. So the test requires a changed cipher to be
    ''' rejected, not decrypted into other text.
    ''' </summary>
    <Fact>
    Public Sub EncryptThenDecryptGivesTheTextBackAndAChangedCipherFails()
        Dim cipher = CryptoHelper.Encrypt("select * from MST_AC_MAST")
        Assert.NotEqual("select * from MST_AC_MAST", cipher)
        Assert.Equal("select * from MST_AC_MAST", CryptoHelper.Decrypt(cipher))
        ' The same text encrypts differently each time.
        Assert.NotEqual(cipher, CryptoHelper.Encrypt("select * from MST_AC_MAST"))
        ' One character of the last block changed.
        Dim changed = cipher.Substring(0, 50) & If(cipher(50) = "A"c, "B", "A") & cipher.Substring(51)
        Assert.ThrowsAny(Of Security.Cryptography.CryptographicException)(Function() CryptoHelper.Decrypt(changed))
    End Sub

    <Fact>
    Public Sub FinancialYearOfADateFromAprilToDecember()
        ' A June date comes after April, so the year runs from 1 April of the same year to 31
        ' March of the next. GetFinancialDatesLocal writes dd/MM/yyyy, GetFinancialDates writes
        ' MM/dd/yyyy and accepts a trailing time, and GetFinancialYear joins both years as
        ' "20232024".
        Assert.Equal(Tuple.Create("01/04/2023", "31/03/2024"), GetFinancialDatesLocal("15/06/2023"))
        Assert.Equal(Tuple.Create("04/01/2023", "03/31/2024"), GetFinancialDates("15/06/2023 10:00"))
        Assert.Equal("20232024", GetFinancialYear("15/06/2023"))
    End Sub

    <Fact>
    Public Sub FinancialYearOfADateFromJanuaryToMarch()
        ' A February date comes before April, so its financial year began the April before.
        ' 10/02/2024 therefore gives the same 2023–2024 results as 15/06/2023.
        Assert.Equal(Tuple.Create("01/04/2023", "31/03/2024"), GetFinancialDatesLocal("10/02/2024"))
        Assert.Equal(Tuple.Create("04/01/2023", "03/31/2024"), GetFinancialDates("10/02/2024"))
        Assert.Equal("20232024", GetFinancialYear("10/02/2024"))
    End Sub

    <Fact>
    Public Sub REscDropsEscapesBackslashesAndNull()
        ' The expected text requires the pair "\'" to vanish whole, so A and B join. The lone
        ' backslash and the word null also go, and the outer spaces are trimmed. The plain
        ' apostrophe in "B's" stays.
        Assert.Equal("AB's cloth", rEsc(" A\'B's \cloth null "))
    End Sub

    <Fact>
    Public Sub WriteErrorCollectsEveryMessage()
        ' allError is shared state that the sync tests also read, so it is emptied before this
        ' test and again at the end.
        allError = ""
        writeError("Textile - BLS - first")
        writeError("Textile - DET - second")
        ' Each writeError call appends a space, a line feed and the message. Starting from "", the
        ' two calls give " ␊first ␊second", with ␊ standing for the line feed.
        Assert.Equal(" " & vbLf & "Textile - BLS - first " & vbLf & "Textile - DET - second", allError)
        allError = ""
    End Sub

    <Fact>
    Public Sub BlsGroupsTheBillsOfEachParty()
        Dim table As New DataTable()
        ' The BLS columns the converter reads. DT and LRD are dates, ENT is an integer, and the
        ' rest are text.
        For Each name In {"R1", "HST", "ACD", "PARTY", "ENT", "YR", "COP", "FRM", "DT", "BILL", "TPS", "TQ", "TAA", "SGA", "CGA", "IGA", "TA", "NA", "BCD", "DLV", "FLDA", "DCR", "DCA", "LSR", "LSA", "TAD", "TXA", "IGSR", "IGSA", "CGSR", "CGSA", "SGSR", "SGSA", "LRN", "LRD", "TRNS", "TRC", "MON"}
            table.Columns.Add(name, If(name = "DT" OrElse name = "LRD", GetType(Date), If(name = "ENT", GetType(Integer), GetType(String))))
        Next
        AddBill(table, "ANAND TEXTILES", 1, "S1")
        AddBill(table, "ANAND TEXTILES", 2, "S2")
        AddBill(table, "BHARAT FABRICS", 3, "S3")
        Using sync As New FormSync(False, "")
            ' Rows that share a PARTY end up in one object with a billDetails array. Three rows
            ' for two parties therefore give two objects, in row order.
            Dim parties = JArray.Parse(sync.BLS_DataTableToJSONWithStringBuilder(table))
            Assert.Equal(2, parties.Count)
            Assert.Equal("ANAND TEXTILES", parties(0)("PARTY").ToString())
            ' The BILL column comes out under the key BLL. The DT date comes out as yyyy-MM-dd,
            ' and ENT stays a number.
            Assert.Equal({"S1", "S2"}, parties(0)("billDetails").Select(Function(b) b("BLL").ToString()).ToArray())
            Assert.Equal("2023-06-15", parties(0)("billDetails")(0)("DT").ToString())
            Assert.Equal("BHARAT FABRICS", parties(1)("PARTY").ToString())
            Assert.Equal(3, CInt(parties(1)("billDetails")(0)("ENT")))
        End Using
    End Sub

    <Fact>
    Public Sub PdetAndSlodGiveEachBillAndOrderItsOwnHeader()
        ' The two PDET rows share ENT 1 but differ in BLL, and each becomes its own bill holding
        ' only its own row. So the second bill's single detail carries AMT 2250.
        Dim pdet = Table("ENT:Int32 COP BLL YR SR:Int32 DES IT RET MTS CUT PCS FLD HSN NMT AMT TRC",
                         {1, "A01", "P-1", "2026", 1, "", "RAYON", "45", "100", "", "", "", "", "", "4500", "150"},
                         {1, "A01", "R-1", "2026", 1, "", "RAYON", "45", "50", "", "", "", "", "", "2250", "151"})
        ' The second order has a DBNull date. The test expects DT as dd/MM/yyyy for a date and an
        ' empty string for DBNull.
        Dim slod = Table("ENT:Int32 PRTY BRK SR:Int32 IT COP DT:DateTime BLL ITD1 ITD2 PCS QTY RATE ITAMT STCP BPCS BQTY",
                         {1, "KRISHNA TRADERS", "", 1, "RAYON", "A01", New Date(2025, 6, 2), "O-1", "", "", "", "", "", "", "", "", ""},
                         {2, "KRISHNA TRADERS", "", 1, "DIESEL", "A01", DBNull.Value, "O-2", "", "", "", "", "", "", "", "", ""})
        Using sync As New FormSync(False, "")
            Dim bills = JArray.Parse(sync.PDET_DataTableToJSONWithStringBuilder(pdet))
            Assert.Equal({"P-1", "R-1"}, bills.Select(Function(b) b("BLL").ToString()).ToArray())
            Assert.Equal("2250", bills(1)("billDetails").Single()("AMT").ToString())
            Dim orders = JArray.Parse(sync.SLOD_DataTableToJSONWithStringBuilder(slod))
            Assert.Equal({"O-1", "O-2"}, orders.Select(Function(o) o("BLL").ToString()).ToArray())
            Assert.Equal({"02/06/2025", ""}, orders.Select(Function(o) o("DT").ToString()).ToArray())
            Assert.Equal("DIESEL", orders(1)("billDetails").Single()("IT").ToString())
        End Using
    End Sub

    <Fact>
    Public Sub PurchaseOutstandingTakesAPaddedPartyOnceAndAnAgencyBillANullAmount()
        ' Both rows carry the same party name padded with trailing spaces. The result must be one
        ' party object holding both bills, not two.
        Dim outstanding = Table("TN TDC TRC PARTY IDE:Int32 DT:DateTime BCD BILL FRM BAMT TADJ GRA DISC TBL PND BK YR OC COP UA",
                                {"PU", "", "150", "MAHALAXMI SAREES  ", 1, New Date(2025, 6, 2), "", "P-1", "", "", "", "", "", "", "", "", "", "", "A01", ""},
                                {"PU", "", "150", "MAHALAXMI SAREES  ", 2, New Date(2025, 6, 3), "", "P-2", "", "", "", "", "", "", "", "", "", "", "A01", ""})
        ' DIS is DBNull, and AGCYBLS_GetBilllists must turn it into the text "0".
        Dim agencyBills = Table("COP ENT YR SRAL_NO SUP FRM BLL BA BB TRNS DT TRC LRN DIS:Decimal TXB:Decimal TCS:Decimal GST:Decimal LT",
                                {"A01", "50", "2026", "1", "", "", "A-1", "", "", "", "", "", "", DBNull.Value, 20000D, 0D, 1000D, ""})
        Using sync As New FormSync(False, "")
            Dim parties = JArray.Parse(sync.PU_OUTSTANDING_DataTableToJSONWithStringBuilder(outstanding))
            Assert.Equal(2, parties.Single()("billDetails").Count())
            Assert.Equal("0", sync.AGCYBLS_GetBilllists(0, agencyBills).Single().DIS)
        End Using
    End Sub

    ''' <summary>A table of the named columns, text unless a name has ":" and a System type, with the rows given.</summary>
    Private Shared Function Table(columns As String, ParamArray rows As Object()()) As DataTable
        Dim result As New DataTable()
        ' Each space-separated name may carry ":Type". That type is resolved as System.<Type>, so
        ' "Int32" gives System.Int32. Names without a colon become String columns.
        For Each column In columns.Split(" "c)
            Dim parts = column.Split(":"c)
            result.Columns.Add(parts(0), If(parts.Length > 1, System.Type.GetType("System." & parts(1)), GetType(String)))
        Next
        For Each row In rows
            ' Each object array fills the columns in declared order, so a row's values must follow
            ' the header string.
            result.Rows.Add(row)
        Next
        Return result
    End Function

    Private Shared Sub AddBill(table As DataTable, party As String, ent As Integer, bill As String)
        Dim row = table.NewRow()
        For Each column As DataColumn In table.Columns
            ' Every text column is set to "" first, so no text cell stays DBNull. Only the named
            ' fields and the two dates then differ between bills.
            If column.DataType Is GetType(String) Then row(column) = ""
        Next
        row("PARTY") = party
        row("ENT") = ent
        row("BILL") = bill
        row("DT") = New Date(2023, 6, 15)
        row("LRD") = New Date(2023, 6, 16)
        table.Rows.Add(row)
    End Sub
End Class
