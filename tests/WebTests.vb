''' <summary>
''' The program's calls to the company's web server, answered by the web stand-in (stubs/Web).
''' </summary>
Public Class WebTests

    <Fact>
    Public Sub RegisteredUserIsReadAsUserDetails()
        Dim answer = SendRequestToServer("24AAACT1234F1Z5", "9825000001", "textile123")
        Assert.DoesNotContain("error", answer)
        Dim details = serializer.Deserialize(Of UserDetails)(answer)
        Assert.Equal(101, details.user.jsmid)
        Assert.Equal("Textile", details.user.type)
    End Sub

    <Fact>
    Public Sub WrongPasswordGivesTheErrorText()
        Assert.Contains("error", SendRequestToServer("24AAACT1234F1Z5", "9825000001", "wrong"))
    End Sub

    <Fact>
    Public Sub UploadOfTheLastYearArrivesWhole()
        Dim zip = New Byte(4095) {}
        Dim random As New Random(7)
        random.NextBytes(zip)
        CompName = "ANAND SYNTHETICS"
        Gstin = "24AAACT1234F1Z5"
        EvraroId = "101"
        deserializedAssistDetails = New AssistHelp With {.mono = "9825000001"}
        ccc_from_year = "2025"
        ccc_last_year = "2024"
        Dim before = Directory.GetDirectories(SyncTests.Uploads).Length
        Using sync As New FormSync(False, "1")
            sync.cmb_final_year.SelectedItem = "Last"
            Dim upload = GetType(FormSync).GetMethod("Uploadstart", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
            Dim task = CType(upload.Invoke(Nothing, {Api_Url, zip}), Threading.Tasks.Task)
            Do Until task.IsCompleted
                Application.DoEvents()
            Loop
        End Using
        Assert.Equal(before + 1, Directory.GetDirectories(SyncTests.Uploads).Length)
        Dim received = Directory.GetDirectories(SyncTests.Uploads).OrderBy(Function(d) d).Last()
        Assert.Equal(zip, File.ReadAllBytes(Path.Combine(received, "blob.zip")))
        Dim fields = Newtonsoft.Json.Linq.JObject.Parse(File.ReadAllText(Path.Combine(received, "fields.json")))
        Assert.Equal("2425", fields("year").ToString())
        Assert.Equal("LAST_YEAR", fields("FILE_NAME").ToString())
        Assert.Equal("101", fields("file").ToString())
    End Sub
End Class
