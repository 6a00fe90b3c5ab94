''' <summary>
''' The sync job through FormSync itself, as the tray's "Start Sync Current Year" runs it.
''' </summary>
Public Class SyncTests

    ''' <summary>
    ''' Runs one sync as the tray's "Start Sync Current Year" (or, with year 1, "Start Sync Last Year")
    ''' does, with Settings' views marker, and gives the year's folder.
    ''' </summary>
    Private Shared Function Sync(userType As String, Optional withViews As Boolean = True, Optional year As String = "") As String
        SignIn(userType, SqlTests.SqlStandIn)
        Dim marker = Path.Combine(Application.StartupPath, "LoadViewsFromEvraro.set")
        If withViews Then File.WriteAllText(marker, "")
        Try
            Using form As New FormSync(True, year)
                form.ShowDialog()
            End Using
        Finally
            File.Delete(marker)
        End Try
        Return Path.Combine(Application.StartupPath, "ApplicationData", If(year = "", ccc_from_year, ccc_last_year), "Json")
    End Function

    Private Shared Function Report(folder As String, name As String) As Newtonsoft.Json.Linq.JArray
        Return Newtonsoft.Json.Linq.JArray.Parse(File.ReadAllText(Path.Combine(folder, name & ".json")))
    End Function

    <Fact>
    Public Sub TextileSyncWritesTheReportsAndUploadsThem()
        Dim before = Directory.GetDirectories(Uploads).Length
        Dim folder = Sync("Textile")
        Assert.Equal({"ANAND SYNTHETICS", "ANAND FABRICS"}, Report(folder, "COMPMST").Select(Function(c) c("NAME").ToString()).ToArray())
        Assert.Equal({"DIESEL", "RAYON 60 GSM"}, Report(folder, "QUL").Select(Function(q) q("label").ToString()).Distinct().ToArray())
        ' Sample bill 1 of KRISHNA TRADERS, in the sales register and outstanding in full.
        Dim bill = Function(name As String) Report(folder, name).Single(Function(p) p("PARTY").ToString() = "KRISHNA TRADERS")("billDetails").Single(Function(b) b("BLL").ToString() = "1")
        Assert.Equal("9450.000", bill("BLS")("NA").ToString())
        Assert.Equal("9450.000", bill("OUTSTANDING")("TBL").ToString())
        Assert.Contains("DIESEL", Report(folder, "SLIP").ToString())
        For Each name In {"DET", "MST", "ITLEDGER", "SERIES", "TIME", "SLOD", "CHLTRN", "PBLS", "PDET", "MILL", "JOBWORK", "STFN", "PYEN", "LEDGER",
                          "PURCHASEOUTSTANDING", "PROFITLOSS", "BALANCESHEET", "DASHBOARDDATA", "TRNS"}
            Assert.True(Report(folder, name).Count > 0, name)
        Next
        Assert.StartsWith("RewriteEngine On" & vbLf, File.ReadAllText(Path.Combine(folder, ".htaccess")))
        Dim time = Report(folder, "TIME").Single()
        Dim shown = Date.ParseExact(time("id").ToString(), "dd-MM-yyyy hh:mm:ss tt", Nothing)
        Assert.InRange((Date.ParseExact(time("timeForUpdate").ToString(), "yyyy-MM-dd HH:mm:ss", Nothing) - shown).TotalSeconds, 0, 2)
        ' The job issue's 5 pieces leave the stock, and the mill's receipt of this year counts against its issue.
        Assert.Equal(5D, CDec(Report(folder, "ITLEDGER").SelectMany(Function(i) i("billDetails")).Single(Function(b) b("BT").ToString() = "ISSJB")("LP")))
        Assert.Equal(0D, CDec(QueryToDataTable("SELECT TOT_BAL_QTY FROM APP_VW_PROCESS_STOCK_DTL WHERE CO_PATH = 'A01' AND ENT_NO = 1").Rows(0)(0)))
        Dim received = WaitForUpload(before)
        Assert.Equal(File.ReadAllBytes(Path.Combine(Application.StartupPath, "ApplicationData", "Latest.zip")), File.ReadAllBytes(Path.Combine(received, "blob.zip")))
        Dim fields = Newtonsoft.Json.Linq.JObject.Parse(File.ReadAllText(Path.Combine(received, "fields.json")))
        Assert.Equal(ccc_from_year.Substring(2) & (CInt(ccc_from_year.Substring(2)) + 1), fields("year").ToString())
        Assert.Equal("CURRENT_YEAR", fields("FILE_NAME").ToString())
    End Sub

    <Fact>
    Public Sub LastYearSyncReadsTheLastYearsSaleAndUploadsItAsTheLastYear()
        Dim before = Directory.GetDirectories(Uploads).Length
        Dim folder = Sync("Textile", year:="1")
        Dim bills = Report(folder, "BLS").SelectMany(Function(p) p("billDetails")).Select(Function(b) b("BLL").ToString()).ToArray()
        Assert.Equal({"7"}, bills)
        Dim fields = Newtonsoft.Json.Linq.JObject.Parse(File.ReadAllText(Path.Combine(WaitForUpload(before), "fields.json")))
        Assert.Equal(ccc_last_year.Substring(2) & ccc_from_year.Substring(2), fields("year").ToString())
        Assert.Equal("LAST_YEAR", fields("FILE_NAME").ToString())
        ' An export after the sync finds the current year's company.
        Assert.Equal(GetFinancialYear(Format(Now, "dd/MM/yyyy")).Substring(0, 4), ccc_from_year)
    End Sub

    <Fact>
    Public Sub AReportWhoseSqlFailsGoesToAllErrorAndWritesNoFile()
        ' Without the views marker the sync does not create the ledger view it reads.
        SignIn("Textile", SqlTests.SqlStandIn)
        QueryToDataTable("DROP VIEW APP_VW_LEDGER_ACCOUNT")
        Dim appData = Path.Combine(Application.StartupPath, "ApplicationData")
        If Directory.Exists(appData) Then Directory.Delete(appData, True)
        Dim folder = Sync("Textile", withViews:=False)
        Assert.Contains("Problem To Upload In Type:- LEDGER", allError)
        Assert.False(File.Exists(Path.Combine(folder, "LEDGER.json")))
        Assert.Contains("BLS -> Json File Created Sucessfully.", allSucess)
    End Sub

    <Fact>
    Public Sub AgencySyncWritesTheAgencyReports()
        Dim folder = Sync("Agency")
        For Each name In {"AGCYBLS", "AGCYDET", "AGCYMST", "AGCYPCORDER", "AGCYOUTSTANDING", "AGCYCOMM", "AGCYLEDGER", "AGCYBILLREC", "COMPMST", "SERIES", "TIME"}
            Assert.True(Report(folder, name).Count > 0, name)
        Next
        Assert.DoesNotContain(vbLf & "BLS -> Json File Created Sucessfully.", allSucess)
        Assert.Equal(ccc_from_year, Report(folder, "AGCYPCORDER")(0)("YR").ToString())
        ' Bill A-1 of 21000 is paid 10000 with a discount of 500.
        Assert.Equal(10500D, CDec(Report(folder, "AGCYOUTSTANDING").SelectMany(Function(p) p("billDetails")).Single(Function(b) b("BLL").ToString() = "A-1")("BA")))
        ' The outstanding of a company with a GST number also holds the agency's advance voucher V-1.
        Assert.Equal(500D, CDec(QueryToDataTable("SELECT BAL_AMT FROM APP_EVRARO_VW_OS_AGENCYNEW_ALL WHERE NCBILL_NO = 'V-1'").Rows(0)(0)))
    End Sub

    ''' <summary>Sets what FrmAssist.Load reads from the two json files.</summary>
    Friend Shared Sub SignIn(userType As String, sqlServer As String)
        allError = ""
        allSucess = ""
        [Type] = userType
        CompName = "ANAND SYNTHETICS"
        Gstin = "24AAACT1234F1Z5"
        EvraroId = "101"
        server = sqlServer
        dbname = "EVRARO"
        user = "sa"
        pass = "secret"
        deserializedAssistDetails = New AssistHelp With {.mono = "9825000001"}
        mono = "9825000001"
    End Sub

    ''' <summary>Waits for the web stand-in to save one more upload, and gives its folder.</summary>
    Friend Shared Function WaitForUpload(before As Integer) As String
        For i = 1 To 100
            If Directory.GetDirectories(Uploads).Length > before AndAlso
               Directory.GetFiles(Directory.GetDirectories(Uploads).OrderBy(Function(d) d).Last(), "fields.json").Length > 0 Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.Equal(before + 1, Directory.GetDirectories(Uploads).Length)
        Return Directory.GetDirectories(Uploads).OrderBy(Function(d) d).Last()
    End Function

    ''' <summary>The folder where tests/run has the web stand-in save the uploads.</summary>
    Friend Shared ReadOnly Property Uploads As String
        Get
            Return Environment.GetEnvironmentVariable("WEB_UPLOADS")
        End Get
    End Property
End Class
