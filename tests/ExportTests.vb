''' <summary>
''' Entry Data On Server And Export: the online entries listed from MariaDB and exported into the
''' Evraro database through the SQL Server stand-in, with their status set through the web stand-in.
''' </summary>
Public Class ExportTests
    Public Sub New()
        SyncTests.SignIn("Textile", SqlTests.SqlStandIn)
        ccc_from_year = GetFinancialYear(Format(Now, "dd/MM/yyyy")).Substring(0, 4)
    End Sub

    ''' <summary>Lists the type, checks the entries of the given numbers and exports them.</summary>
    Private Shared Function Export(type As String, numberColumn As String, ParamArray numbers As String()) As List(Of String)
        ' The combos are set before the grid is read, so the rows checked below are those listed
        ' once type, unit and book are chosen; the Using disposes the form after the click
        ' returns.
        Using form As New Online_Data_Import_Export
            form.Show()
            form.ComboType.SelectedItem = type
            form.combounit.SelectedItem = "Pcs"
            form.combobook.SelectedIndex = form.combobook.FindStringExact("SALES BOOK")
            For Each row As DataGridViewRow In form.DataGridView1.Rows
                ' Every listed row is set: checked when its number cell, as text, is one of the
                ' given numbers, unchecked otherwise, so a listed row that is not named stays out
                ' of the export.
                row.Cells("Select").Value = numbers.Contains(CStr(row.Cells(numberColumn).Value))
            Next
            ' Callers read the returned list by its count and by its texts, such as the error line
            ' for bill 603.
            Return Answered(Sub() form.Btn_Generate.PerformClick())
        End Using
    End Function

    ''' <summary>
    ''' The rows come back as an array so tests can call Single, which fails on zero or several
    ''' rows, and Assert.Empty.
    ''' </summary>
    Private Shared Function Evraro(query As String) As DataRow()
        Return QueryToDataTable(query).Rows.Cast(Of DataRow).ToArray()
    End Function

    Private Shared Function ImportStatus(table As String, number As String) As String
        Using con = MySqlConnFactory.Create("127.0.0.1", 3306, "onlineassist_test", "assist", "assist")
            con.Open()
            Using command As New MySql.Data.MySqlClient.MySqlCommand("SELECT ImportStatus FROM " & table & " WHERE `Ord No` = @number", con)
                command.Parameters.AddWithValue("@number", number)
                Return CStr(command.ExecuteScalar())
            End Using
        End Using
    End Function

    ''' <summary>Adds a sales entry to the online database, as the company's apps do.</summary>
    Private Shared Sub EnterOnline(number As String, company As String, total As Decimal)
        ' Each added entry has the same party, broker and user, no tax or discount, and the total
        ' as both SubTotal and TotAmount.
        Using con = MySqlConnFactory.Create("127.0.0.1", 3306, "onlineassist_test", "assist", "assist")
            con.Open()
            Using command As New MySql.Data.MySqlClient.MySqlCommand("INSERT INTO sales (`Ord No`, `Bill Date`, Company, Party, Broker, SubTotal, GstPer, GstAmt, " &
                    "TotDiscount, TotAmount, Remark, Products, `User Id`, `User Mo`, `Created Time`) VALUES (@number, NOW(), @company, 'KRISHNA TRADERS', " &
                    "'RAMESH BROKER', @total, 0, 0, 0, @total, '', @products, 'U7', '9825000001', NOW())", con)
                command.Parameters.AddWithValue("@number", number)
                command.Parameters.AddWithValue("@company", company)
                command.Parameters.AddWithValue("@total", total)
                ' One product line of 10 pieces priced at a tenth of the total: 4500 gives a price
                ' of 450, and 0 gives 0.
                command.Parameters.AddWithValue("@products", "[{""product"":""RAYON 60 GSM"",""productdesc"":"""",""productid"":""12"",""price"":" & total / 10 & ",""lossProfit"":" & total & ",""quantities"":10}]")
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub TheOnlineConnectionIsEncryptedAndTakesAPasswordWithASemicolon()
        ' The password holds ';' and '=', which a connection string would otherwise read as
        ' separators; a non-empty Ssl_cipher means the session uses TLS.
        Using con = MySqlConnFactory.Create("127.0.0.1", 3306, "onlineassist_test", "assist_semicolon", "as;si=st")
            con.Open()
            Using command As New MySql.Data.MySqlClient.MySqlCommand("SHOW SESSION STATUS LIKE 'Ssl_cipher'", con)
                Using reader = command.ExecuteReader()
                    reader.Read()
                    Assert.NotEqual("", reader.GetString(1))
                End Using
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub SlipEntryIsExportedAsAChallanWithTheNextEntryNumberAndAnUncheckedOneIsNot()
        ' Read before the export, so the new challan's number can be checked as exactly one more.
        Dim last = CInt(Evraro("SELECT MAX(ENT_NO) AS ENT_NO FROM I_SL_CHALLAN WHERE CO_PATH = 'A01'").Single()("ENT_NO"))
        ' Only slip 501 is named, so the export answers with two lines for it.
        Assert.Equal(2, Export("Slip Entry", "Slip No", "501").Count)
        Dim challan = Evraro("SELECT ENT_NO, AC_CODE, TRNS_CODE, NET_TOT FROM I_SL_CHALLAN WHERE NCCHLN_NO = '501'").Single()
        Assert.Equal(last + 1, challan("ENT_NO"))
        Assert.Equal(101, challan("AC_CODE"))
        Assert.Equal(1, challan("TRNS_CODE"))
        Assert.Equal(9050D, CDec(challan("NET_TOT")))
        Assert.Equal(11, Evraro("SELECT ITEM_CODE FROM I_SL_CH_IT WHERE CO_PATH = 'A01' AND ENT_NO = " & challan("ENT_NO")).Single()("ITEM_CODE"))
        ' Slip 502 is left unchecked, so no challan is written for it.
        Assert.Empty(Evraro("SELECT ENT_NO FROM I_SL_CHALLAN WHERE NCCHLN_NO = '502'"))
    End Sub

    <Fact>
    Public Sub SalesAreExportedWithStateTaxesAndMarkedOnline()
        ' 603's company is not in Evraro; 604 is a free sample with a zero total.
        EnterOnline("603", "ANAND MILLS", 4500)
        EnterOnline("604", "ANAND SYNTHETICS", 0)
        ' The failure of 603 does not stop the others: 603 is missing afterwards while 604, with
        ' its zero total, is still written.
        Assert.Contains("SomeThing Went Wrong In Bill No.603", Export("Sales", "Ord No", "601", "602", "603", "604"))
        Assert.Empty(Evraro("SELECT ENT_NO FROM T_SALES WHERE NCBILL_NO = '603'"))
        Assert.Single(Evraro("SELECT ENT_NO FROM T_SALES WHERE NCBILL_NO = '604'"))
        Dim same = Evraro("SELECT ENT_NO, SGST_AMT, CGST_AMT, IGST_AMT FROM T_SALES WHERE NCBILL_NO = '601'").Single()
        Dim other = Evraro("SELECT ENT_NO, SGST_AMT, CGST_AMT, IGST_AMT FROM T_SALES WHERE NCBILL_NO = '602'").Single()
        ' 5% of 9000 in the company's state: 225 SGST and 225 CGST on the bill, 112.50 each on its two lines.
        Assert.Equal({225D, 225D}, {CDec(same("SGST_AMT")), CDec(same("CGST_AMT"))})
        Assert.Equal({112.5D, 112.5D}, Evraro("SELECT SGST_A FROM T_SL_ITEM WHERE CO_PATH = 'A01' AND ENT_NO = " & same("ENT_NO")).Select(Function(r) CDec(r("SGST_A"))).ToArray())
        ' The ledger takes SGST (71) and CGST (74) within the company's state, IGST (77) outside it.
        Dim taxAccounts = Function(sale As DataRow) Evraro("SELECT AC_CODE FROM T_TRANDATA WHERE TR_TYPE = 'SL' AND CR_AMOUNT > 0 AND AC_CODE > 1 AND ENT_NO = " & sale("ENT_NO")).Select(Function(r) CInt(r("AC_CODE"))).ToArray()
        Assert.Equal({71, 74}, taxAccounts(same))
        Assert.Equal({77}, taxAccounts(other))
        Assert.True(CDec(same("SGST_AMT")) > 0 AndAlso CDec(same("SGST_AMT")) = CDec(same("CGST_AMT")) AndAlso CDec(same("IGST_AMT")) = 0)
        Assert.True(CDec(other("IGST_AMT")) > 0 AndAlso CDec(other("SGST_AMT")) = 0)
        ' The status is checked for 601 and 602, the two bills exported with taxes.
        Assert.Equal("Exported", ImportStatus("sales", "601"))
        Assert.Equal("Exported", ImportStatus("sales", "602"))
    End Sub

    <Fact>
    Public Sub SalesOrderIsExportedAndMarkedOnline()
        ' Only 701 is checked, so only it is exported and marked.
        Export("Sales Order", "Ord No", "701")
        Dim order = Evraro("SELECT ENT_NO, AC_CODE, NET_TOT FROM I_SL_ORDER WHERE NCBILL_NO = '701'").Single()
        Assert.Equal(101, order("AC_CODE"))
        Dim items = Evraro("SELECT SR_NO, SGST_A, IGST_A FROM I_SL_ORD_IT WHERE CO_PATH = 'A01' AND ENT_NO = " & order("ENT_NO"))
        Assert.Equal(1, items.Single()("SR_NO"))
        Assert.Equal(112.5D, CDec(items.Single()("SGST_A")))
        Assert.Equal("Exported", ImportStatus("sales_order", "701"))
        ' 702 is listed but not checked, so its online status stays Pending.
        Assert.Equal("Pending", ImportStatus("sales_order", "702"))
    End Sub
End Class
