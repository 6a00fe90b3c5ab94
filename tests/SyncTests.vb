''' <summary>
''' The sync job through FormSync itself, as the tray's "Start Sync Current Year" runs it.
''' </summary>
Public Class SyncTests

    <Fact>
    Public Sub TextileSyncWritesTheReportsAndUploadsThemAndAFailingReportGoesToAllError()
        SignIn("Textile", SqlTests.SqlStandIn)
        Dim before = Directory.GetDirectories(Uploads).Length
        Using sync As New FormSync(True, "")
            sync.ShowDialog()
        End Using
        Dim folder = Path.Combine(Application.StartupPath, "ApplicationData", ccc_from_year, "Json")
        Dim report = Function(name As String) Newtonsoft.Json.Linq.JArray.Parse(File.ReadAllText(Path.Combine(folder, name & ".json")))
        Assert.Equal({"ANAND SYNTHETICS", "ANAND FABRICS"}, report("COMPMST").Select(Function(c) c("NAME").ToString()).ToArray())
        Assert.Equal({"DIESEL", "RAYON 60 GSM"}, report("QUL").Select(Function(q) q("label").ToString()).Distinct().ToArray())
        Assert.Contains("SUNDRY DEBTORS", report("SERIES").Select(Function(q) q("NM").ToString()))
        Assert.Single(report("TIME"))
        Assert.True(File.Exists(Path.Combine(folder, ".htaccess")))
        ' The sales register view is not in the database until the program's views are loaded.
        Assert.Contains("Problem To Upload In Type:- BLS", allError)
        Assert.False(File.Exists(Path.Combine(folder, "BLS.json")))
        Dim received = WaitForUpload(before)
        Assert.Equal(File.ReadAllBytes(Path.Combine(Application.StartupPath, "ApplicationData", "Latest.zip")), File.ReadAllBytes(Path.Combine(received, "blob.zip")))
        Dim fields = Newtonsoft.Json.Linq.JObject.Parse(File.ReadAllText(Path.Combine(received, "fields.json")))
        Assert.Equal(ccc_from_year.Substring(2) & (CInt(ccc_from_year.Substring(2)) + 1), fields("year").ToString())
        Assert.Equal("CURRENT_YEAR", fields("FILE_NAME").ToString())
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
