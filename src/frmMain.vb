' Docks the form at the bottom-right of the primary screen and collects two sets of settings. The
' first is a database login, typed in or read from an ini file. The second is an online account,
' checked against a server whose JSON reply is saved as UserDetails.Json. Button2 joins both sets
' into Assistant.Json under ApplicationData, copies the database login into the shared server,
' dbname, user and pass values, and opens the sync dialog. A marker file next to the executable
' keeps the checkbox state between runs; only its presence matters.
Imports System.IO
Public Class frmMain
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' WorkingArea leaves out the taskbar, so subtracting the form's size lines its right and
        ' bottom edges up with the usable area; a 1920x1040 area and a 400x300 form give the
        ' location (1520, 740).
        Dim x = Screen.PrimaryScreen.WorkingArea.Width - Me.Width
        Dim y = Screen.PrimaryScreen.WorkingArea.Height - Me.Height
        Me.Location = New Point(x, y)
        ' Both JSON writes below target this folder, and File.WriteAllText does not create missing
        ' folders, so it must exist before either button is used.
        If Not IO.Directory.Exists(Application.StartupPath & "/ApplicationData/") Then
            IO.Directory.CreateDirectory(Application.StartupPath & "/ApplicationData/")
        End If
        ' Setting Checked to True raises CheckedChanged, which rewrites the same empty marker.
        ' Setting False on an already unchecked box raises nothing, so loading never deletes
        ' anything.
        If IO.File.Exists(Application.StartupPath & "/LoadViewsFromEvraro.set") Then
            Checkloadjsmviews.Checked = True
        Else
            Checkloadjsmviews.Checked = False
        End If
    End Sub
    Private Sub btn_db_ini_file_Click(sender As Object, e As EventArgs) Handles btn_db_ini_file.Click
        Dim EvraroSetting As New OpenFileDialog With {
            .Filter = "ini Files (*.ini)|*.ini"
        }
        If EvraroSetting.ShowDialog = DialogResult.OK Then
            Dim jsmsettingpath = EvraroSetting.FileName
            If File.Exists(jsmsettingpath) Then
                Try
                    Using fs As New FileStream(jsmsettingpath, FileMode.Open, FileAccess.Read)
                        Dim sreader As New StreamReader(fs)
                        sreader.BaseStream.Seek(0, SeekOrigin.Begin)
                        sreader.Peek()
                        ' The ini file is read by position, not by key. The first, second, fourth
                        ' and fifth lines have fixed-length prefixes of 11, 3, 5 and 5 characters
                        ' cut off, and the third line is read and discarded. A line shorter than
                        ' its prefix throws ArgumentOutOfRangeException, and a missing line gives
                        ' Nothing and a NullReferenceException. Both land in the Catch below, and
                        ' any boxes filled before the failure keep their new values.
                        txt_server_name.Text = sreader.ReadLine.Substring(11)
                        sreader.Peek()
                        txt_db_name.Text = sreader.ReadLine.Substring(3)
                        sreader.Peek()
                        sreader.ReadLine.Substring(3)
                        sreader.Peek()
                        txt_user_name.Text = sreader.ReadLine.Substring(5)
                        sreader.Peek()
                        txt_password.Text = sreader.ReadLine.Substring(5)
                        sreader.Peek()
                        fs.Close()
                        fs.Dispose()
                    End Using
                Catch ex As Exception
                    MsgBox("File Format Unsupported." & vbNewLine & ex.Message)
                End Try
            Else
                MsgBox("Evraro .ini File Not Found..", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

        End If
    End Sub
    Private Sub btn_connect_sql_Click(sender As Object, e As EventArgs) Handles btn_connect_sql.Click
        ' Sends whatever the four boxes hold now, whether typed or loaded from the ini file.
        CheckSqlConnection(txt_server_name.Text, txt_db_name.Text, txt_user_name.Text,
                           txt_password.Text)

    End Sub
    Private Sub btn_chk_online_server_Click(sender As Object, e As EventArgs) Handles btn_chk_online_server.Click
        ' Only these three online fields are required here, and they are not trimmed, so a value
        ' of spaces passes this check but not the one in Button2_Click.
        If Not txt_gst.Text = "" And Not txt_mono.Text = "" And Not txtpass.Text = "" Then
            Dim httpBack = SendRequestToServer(txt_gst.Text, txt_mono.Text, txtpass.Text)

            ' String.Contains is case-sensitive, so only a lowercase "error" anywhere in the reply
            ' is treated as a server failure; every other reply goes on to be parsed.
            If httpBack.Contains("error") Then
                MsgBox("Problem In Server Configuration.." & vbNewLine & "Kindly Check Online Website Registration Or Password Or Mobile No Or Gstin" & vbNewLine & httpBack)
            Else

                ' If deserializing throws, the shared deserializedUserDetails is left as this
                ' empty instance rather than the previous one.
                deserializedUserDetails = New UserDetails
                ' A reply that is not JSON, or lacks user or any of these values, is reported as a
                ' server problem, and UserDetails.Json is written only once they are all read.
                Try
                    deserializedUserDetails = serializer.Deserialize(Of UserDetails)(httpBack)
                    Me.Refresh()
                    CompName = deserializedUserDetails.user.comp.ToString
                    ExpiryDate = deserializedUserDetails.user.expirydate.ToString
                    Gstin = deserializedUserDetails.user.gstin.ToString
                    EvraroId = deserializedUserDetails.user.jsmid.ToString
                    Status = deserializedUserDetails.user.status.ToString
                    [Type] = deserializedUserDetails.user.type.ToString
                Catch ex As Exception
                    MsgBox("Problem In Server Configuration.." & vbNewLine & httpBack)
                    Exit Sub
                End Try
                ' Written only after every user value above was read without error. It overwrites
                ' any earlier UserDetails.Json and uses indented formatting.
                File.WriteAllText(Application.StartupPath & "/ApplicationData//UserDetails.Json", Newtonsoft.Json.JsonConvert.SerializeObject(deserializedUserDetails, Newtonsoft.Json.Formatting.Indented))
                MsgBox(Application.StartupPath & "/ApplicationData//UserDetails.Json" & vbNewLine & "File Sucessfully Created.")
            End If

        Else
            MsgBox("Gstin / Mobile No / Password Mandatory Fields.")
            Exit Sub
        End If
    End Sub
    Private Sub LinkLabel1_MouseHover(sender As Object, e As EventArgs) Handles LinkLabel1.MouseHover
        ToolTip1.SetToolTip(LinkLabel1, "Click To Go Online Register")
        ToolTip1.IsBalloon = True
    End Sub
    Private Sub btn_connect_sql_MouseHover(sender As Object, e As EventArgs) Handles btn_connect_sql.MouseHover
        ToolTip1.IsBalloon = True
        ToolTip1.SetToolTip(btn_connect_sql, "Click To Check Sql Connection")
    End Sub
    Private Sub btn_db_ini_file_MouseHover(sender As Object, e As EventArgs) Handles btn_db_ini_file.MouseHover
        ToolTip1.IsBalloon = True
        ToolTip1.SetToolTip(btn_db_ini_file, "Click To Get Data From EVRARO .ini File")
    End Sub
    Private Sub btn_chk_online_server_MouseHover(sender As Object, e As EventArgs) Handles btn_chk_online_server.MouseHover
        ToolTip1.IsBalloon = True
        ToolTip1.SetToolTip(btn_chk_online_server, "Click To Check Online Web Server & Save User Details In UserDetails.Json")
    End Sub
    Private Sub txt_server_name_MouseHover(sender As Object, e As EventArgs) Handles txt_server_name.MouseHover
        ToolTip1.IsBalloon = True
        ToolTip1.SetToolTip(txt_server_name, "Click To Enter Server Name")
    End Sub
    Private Sub txt_db_name_MouseHover(sender As Object, e As EventArgs) Handles txt_db_name.MouseHover
        ToolTip1.IsBalloon = True
        ToolTip1.SetToolTip(txt_db_name, "Click To Enter DB Name")
    End Sub
    Private Sub txt_user_name_MouseHover(sender As Object, e As EventArgs) Handles txt_user_name.MouseHover
        ToolTip1.IsBalloon = True
        ToolTip1.SetToolTip(txt_user_name, "Click To Enter User Name")
    End Sub
    Private Sub txt_password_MouseHover(sender As Object, e As EventArgs) Handles txt_password.MouseHover
        ToolTip1.IsBalloon = True
        ToolTip1.SetToolTip(txt_password, "Click To Enter Password")
    End Sub
    Private Sub txt_gst_MouseHover(sender As Object, e As EventArgs) Handles txt_gst.MouseHover
        ToolTip1.IsBalloon = True
        ToolTip1.SetToolTip(txt_gst, "Click To Enter Gstin")
    End Sub
    Private Sub txt_mono_MouseHover(sender As Object, e As EventArgs) Handles txt_mono.MouseHover
        ToolTip1.IsBalloon = True
        ToolTip1.SetToolTip(txt_mono, "Click To Enter Mobile No")
    End Sub
    Private Sub txtpass_MouseHover(sender As Object, e As EventArgs) Handles txtpass.MouseHover
        ToolTip1.IsBalloon = True
        ToolTip1.SetToolTip(txtpass, "Click To Enter Password That Set On website")
    End Sub
    Private Sub Button2_MouseHover(sender As Object, e As EventArgs) Handles Button2.MouseHover
        ToolTip1.IsBalloon = True
        ToolTip1.SetToolTip(Button2, "Click To Save Assistant.Json File ")
    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' All seven boxes must be non-blank after trimming, but the untrimmed text is what gets
        ' stored. Note that password holds the database password from txt_password, while pass
        ' holds the website password from txtpass.
        If Not txt_gst.Text.Trim = "" And Not txt_mono.Text.Trim = "" And Not txt_password.Text.Trim = "" And Not txt_server_name.Text.Trim = "" And
           Not txt_db_name.Text.Trim = "" And Not txt_user_name.Text.Trim = "" And Not txtpass.Text.Trim = "" Then
            deserializedAssistDetails = New AssistHelp
            ' Every Assistant.Json written from this form has runatstartup set to True.
            deserializedAssistDetails.runatstartup = True
            deserializedAssistDetails.gst = txt_gst.Text
            deserializedAssistDetails.password = txt_password.Text
            deserializedAssistDetails.mono = txt_mono.Text
            deserializedAssistDetails.servername = txt_server_name.Text
            deserializedAssistDetails.dbname = txt_db_name.Text
            deserializedAssistDetails.username = txt_user_name.Text
            deserializedAssistDetails.pass = txtpass.Text

            ' Replaces any earlier Assistant.Json in full.
            File.WriteAllText(Application.StartupPath & "/ApplicationData//Assistant.Json", Newtonsoft.Json.JsonConvert.SerializeObject(deserializedAssistDetails, Newtonsoft.Json.Formatting.Indented))
            MsgBox("Record Save Sucessfully..", MsgBoxStyle.Information)
            Me.Refresh()
            ' The sync reaches Evraro with the login just saved, as FrmAssist.Load sets it from Assistant.Json.
            server = deserializedAssistDetails.servername
            dbname = deserializedAssistDetails.dbname
            user = deserializedAssistDetails.username
            pass = deserializedAssistDetails.password
            ' ShowDialog blocks this handler until the sync form closes.
            Dim syncForm As New FormSync(True, "")
            syncForm.ShowDialog()
            Exit Sub
        Else
            MsgBox("Please Enter All Details.." & vbNewLine & "Then Try Again..")
            Exit Sub
        End If
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Hands the registration address to the shell, which opens it in the default browser.
        Process.Start("http://registration.example/applogin/compregister.php")
    End Sub

    Private Sub Checkloadjsmviews_CheckedChanged(sender As Object, e As EventArgs) Handles Checkloadjsmviews.CheckedChanged
        If Checkloadjsmviews.Checked Then
            ' The file's contents are never read; frmMain_Load checks only whether it exists, so
            ' an empty file is enough. File.Delete does not throw when the file is already gone.
            File.WriteAllText(Application.StartupPath & "/LoadViewsFromEvraro.set", "")
        Else
            File.Delete(Application.StartupPath & "/LoadViewsFromEvraro.set")
        End If
    End Sub
End Class
