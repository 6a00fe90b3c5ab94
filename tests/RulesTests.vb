Imports Newtonsoft.Json.Linq

''' <summary>
''' The rules the sync rests on: financial years, text escaping, message collecting, the
''' CryptoHelper round trip and the grouping of one report.
''' </summary>
Public Class RulesTests

    <Fact>
    Public Sub EncryptThenDecryptGivesTheTextBackAndAChangedCipherFails()
        Dim cipher = CryptoHelper.Encrypt("select * from MST_AC_MAST")
        Assert.NotEqual("select * from MST_AC_MAST", cipher)
        Assert.Equal("select * from MST_AC_MAST", CryptoHelper.Decrypt(cipher))
        ' One character of the last block changed.
        Dim changed = cipher.Substring(0, 40) & If(cipher(40) = "A"c, "B", "A") & cipher.Substring(41)
        Assert.ThrowsAny(Of Security.Cryptography.CryptographicException)(Function() CryptoHelper.Decrypt(changed))
    End Sub

    <Fact>
    Public Sub FinancialYearOfADateFromAprilToDecember()
        Assert.Equal(Tuple.Create("01/04/2023", "31/03/2024"), GetFinancialDatesLocal("15/06/2023"))
        Assert.Equal(Tuple.Create("04/01/2023", "03/31/2024"), GetFinancialDates("15/06/2023 10:00"))
        Assert.Equal("20232024", GetFinancialYear("15/06/2023"))
    End Sub

    <Fact>
    Public Sub FinancialYearOfADateFromJanuaryToMarch()
        Assert.Equal(Tuple.Create("01/04/2023", "31/03/2024"), GetFinancialDatesLocal("10/02/2024"))
        Assert.Equal(Tuple.Create("04/01/2023", "03/31/2024"), GetFinancialDates("10/02/2024"))
        Assert.Equal("20232024", GetFinancialYear("10/02/2024"))
    End Sub

    <Fact>
    Public Sub REscDropsEscapesBackslashesAndNull()
        Assert.Equal("AB's cloth", rEsc(" A\'B's \cloth null "))
    End Sub

    <Fact>
    Public Sub WriteErrorCollectsEveryMessage()
        allError = ""
        writeError("Textile - BLS - first")
        writeError("Textile - DET - second")
        Assert.Equal(" " & vbLf & "Textile - BLS - first " & vbLf & "Textile - DET - second", allError)
        allError = ""
    End Sub

    <Fact>
    Public Sub BlsGroupsTheBillsOfEachParty()
        Dim table As New DataTable()
        For Each name In {"R1", "HST", "ACD", "PARTY", "ENT", "YR", "COP", "FRM", "DT", "BILL", "TPS", "TQ", "TAA", "SGA", "CGA", "IGA", "TA", "NA", "BCD", "DLV", "FLDA", "DCR", "DCA", "LSR", "LSA", "TAD", "TXA", "IGSR", "IGSA", "CGSR", "CGSA", "SGSR", "SGSA", "LRN", "LRD", "TRNS", "TRC", "MON"}
            table.Columns.Add(name, If(name = "DT" OrElse name = "LRD", GetType(Date), If(name = "ENT", GetType(Integer), GetType(String))))
        Next
        AddBill(table, "ANAND TEXTILES", 1, "S1")
        AddBill(table, "ANAND TEXTILES", 2, "S2")
        AddBill(table, "BHARAT FABRICS", 3, "S3")
        Using sync As New FormSync(False, "")
            Dim parties = JArray.Parse(sync.BLS_DataTableToJSONWithStringBuilder(table))
            Assert.Equal(2, parties.Count)
            Assert.Equal("ANAND TEXTILES", parties(0)("PARTY").ToString())
            Assert.Equal({"S1", "S2"}, parties(0)("billDetails").Select(Function(b) b("BLL").ToString()).ToArray())
            Assert.Equal("2023-06-15", parties(0)("billDetails")(0)("DT").ToString())
            Assert.Equal("BHARAT FABRICS", parties(1)("PARTY").ToString())
            Assert.Equal(3, CInt(parties(1)("billDetails")(0)("ENT")))
        End Using
    End Sub

    Private Shared Sub AddBill(table As DataTable, party As String, ent As Integer, bill As String)
        Dim row = table.NewRow()
        For Each column As DataColumn In table.Columns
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
