''' <summary>
''' The Settings window (frmMain), through its buttons' PerformClick, against the SQL Server and web stand-ins.
''' </summary>
Public Class SettingsTests
    ''' <summary>
    ''' The folder where Check Details Online writes UserDetails.Json and Save Data writes
    ''' Assistant.Json.
    ''' </summary>
    Private ReadOnly data As String = Path.Combine(Application.StartupPath, "ApplicationData")

    Private Shared Function Settings() As frmMain
        Dim form As New frmMain
        ' Show raises the form's Load before a test touches its controls. Each test disposes the
        ' form through Using.
        form.Show()
        Return form
    End Function

    <Fact>
    Public Sub ReadDbIniFillsTheConnectionAndAShortFileIsUnsupported()
        Dim ini = Path.Combine(Path.GetTempPath(), "evraro.ini")
        Using form = Settings()
            File.WriteAllLines(ini, {"SERVERNAME=127.0.0.1,1433", "DB=EVRARO", "WS=1", "USER=sa", "PASS=secret"})
            ' AnsweredWithFile types the ini path into the open dialog and clicks Open. The five
            ' lines fill the server, database, user and password boxes.
            AnsweredWithFile(ini, Sub() form.btn_db_ini_file.PerformClick())
            Assert.Equal({"127.0.0.1,1433", "EVRARO", "sa", "secret"}, {form.txt_server_name.Text, form.txt_db_name.Text, form.txt_user_name.Text, form.txt_password.Text})
            File.WriteAllLines(ini, {"SERVERNAME=127.0.0.1,1433", "DB=EVRARO"})
            ' With only two lines the form reports one message starting "File Format Unsupported."
            ' instead of filling the boxes.
            Assert.StartsWith("File Format Unsupported.", AnsweredWithFile(ini, Sub() form.btn_db_ini_file.PerformClick()).Single())
        End Using
    End Sub

    <Fact>
    Public Sub CheckConnReachesTheSqlServerAndAWrongPasswordFails()
        Using form = Settings()
            form.txt_server_name.Text = SqlTests.SqlStandIn
            form.txt_db_name.Text = "EVRARO"
            form.txt_user_name.Text = "sa"
            form.txt_password.Text = "secret"
            ' A reachable server with the right login gives exactly one box, "Connection
            ' successful.". The wrong password below gives a box starting "Connection failed:
            ' Login failed".
            Assert.Equal({"Connection successful."}, Answered(Sub() form.btn_connect_sql.PerformClick()))
            form.txt_password.Text = "wrong"
            Assert.StartsWith("Connection failed: Login failed", Answered(Sub() form.btn_connect_sql.PerformClick()).Single())
        End Using
    End Sub

    ''' <summary>Check Details Online with the user's details; the Evraro server's password stays empty.</summary>
    <Fact>
    Public Sub CheckDetailsOnlineWritesUserDetailsAndAWrongPasswordWritesNone()
        Using form = Settings()
            form.txt_gst.Text = "24AAACT1234F1Z5"
            form.txt_mono.Text = "9825000001"
            form.txtpass.Text = "wrong"
            Assert.StartsWith("Problem In Server Configuration..", Answered(Sub() form.btn_chk_online_server.PerformClick()).Single())
            ' A refused login shows the server-configuration message and must leave no
            ' UserDetails.Json behind.
            Assert.False(File.Exists(Path.Combine(data, "UserDetails.Json")))
            ' A user registered online without a company name gets none either.
            form.txt_gst.Text = "24AAACN9012H1Z8"
            form.txt_mono.Text = "9825000003"
            form.txtpass.Text = "new123"
            Assert.StartsWith("Problem In Server Configuration..", Answered(Sub() form.btn_chk_online_server.PerformClick()).Single())
            Assert.False(File.Exists(Path.Combine(data, "UserDetails.Json")))
            form.txt_gst.Text = "24AAACT1234F1Z5"
            form.txt_mono.Text = "9825000001"
            form.txtpass.Text = "textile123"
            Try
                ' With the right password the file is written and holds user id 101. It is deleted
                ' in Finally so later tests start without it.
                Assert.Contains("File Sucessfully Created.", Answered(Sub() form.btn_chk_online_server.PerformClick()).Single())
                Assert.Equal(101, serializer.Deserialize(Of UserDetails)(File.ReadAllText(Path.Combine(data, "UserDetails.Json"))).user.jsmid)
            Finally
                File.Delete(Path.Combine(data, "UserDetails.Json"))
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub LoadEvraroViewsWritesAndDeletesTheMarker()
        Dim marker = Path.Combine(Application.StartupPath, "LoadViewsFromEvraro.set")
        Using form = Settings()
            form.Checkloadjsmviews.Checked = True
            ' Checking the box creates the marker file beside the executable, and unchecking
            ' deletes it.
            Assert.True(File.Exists(marker))
            form.Checkloadjsmviews.Checked = False
            Assert.False(File.Exists(marker))
        End Using
    End Sub

    ''' <summary>A first run: no ApplicationData and no Evraro login yet; Check Details Online, then Save Data.</summary>
    <Fact>
    Public Sub SaveDataOnAFirstRunSyncsWithTheDetailsJustSaved()
        ' Deleting ApplicationData and clearing the four connection globals make Save Data run as
        ' on a first start.
        If Directory.Exists(data) Then Directory.Delete(data, True)
        server = Nothing : dbname = Nothing : user = Nothing : pass = Nothing
        ' WaitForUpload later expects exactly one more upload folder than this count.
        Dim before = Directory.GetDirectories(SyncTests.Uploads).Length
        Using form = Settings()
            form.txt_gst.Text = "24AAACT1234F1Z5"
            form.txt_mono.Text = "9825000001"
            form.txtpass.Text = "textile123"
            ' Check Details Online runs first so the user details exist when Save Data syncs.
            Answered(Sub() form.btn_chk_online_server.PerformClick())
            form.txt_server_name.Text = SqlTests.SqlStandIn
            form.txt_db_name.Text = "EVRARO"
            form.txt_user_name.Text = "sa"
            form.txt_password.Text = "secret"
            form.Checkloadjsmviews.Checked = True
            Try
                Assert.Equal({"Record Save Sucessfully.."}, Answered(Sub() form.Button2.PerformClick()))
                Dim saved = serializer.Deserialize(Of AssistHelp)(File.ReadAllText(Path.Combine(data, "Assistant.Json")))
                ' saved.pass is expected to hold the txtpass value, not the SQL password.
                Assert.Equal({SqlTests.SqlStandIn, "EVRARO", "textile123"}, {saved.servername, saved.dbname, saved.pass})
                Assert.Contains("KRISHNA TRADERS", File.ReadAllText(Path.Combine(data, ccc_from_year, "Json", "BLS.json")))
                SyncTests.WaitForUpload(before)
            Finally
                ' Unchecking deletes the views marker so other tests do not run with it.
                form.Checkloadjsmviews.Checked = False
                File.Delete(Path.Combine(data, "Assistant.Json"))
                File.Delete(Path.Combine(data, "UserDetails.Json"))
            End Try
        End Using
    End Sub
End Class
