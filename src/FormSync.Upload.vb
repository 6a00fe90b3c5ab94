' Uploads a zip held as bytes to the server as one multipart form, with text fields for the sender
' id, a year span and whether it is the current or last year, both chosen by
' SelectedComboboxValue. On success the upload time is written to a text file beside the
' executable. Server errors and exceptions are shown in message boxes and are not rethrown, so
' callers awaiting the task never see a failure.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Net.Mail
Imports System.Web
Imports Newtonsoft.Json
Imports System.Data.OleDb
Imports System.IO.Compression
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Linq
Imports System.Threading.Tasks
Imports System.Net.Http
Imports System.Net.Http.Headers
Partial Public Class FormSync
    Inherits System.Windows.Forms.Form

#Region "Upload"

    Private Shared Async Function Uploadstart(actionUrl As String, paramFileBytes As Byte()) As Task

        Try
            Dim dt_ As String = ""
            Dim fileContent As HttpContent = New StringContent(EvraroId)
            Dim backup_fileName As HttpContent = New StringContent("xyz.zip")
            Dim flname As HttpContent = New StringContent("CD")
            Dim chkr As String
            Dim fromyear As String
            Dim toyear As String
            ' "Recent" takes the year from ccc_from_year, and anything else takes it from
            ' ccc_last_year. For example, "2024" gives fromyear "24" and toyear 24 + 1 = "25", so
            ' the year field is "2425".
            If SelectedComboboxValue = "Recent" Then

                fromyear = ccc_from_year.Substring(2)
                toyear = ccc_from_year.Substring(2) + 1
            Else

                fromyear = ccc_last_year.Substring(2)
                toyear = ccc_last_year.Substring(2) + 1

            End If
            Dim AllYear As HttpContent = New StringContent(fromyear & toyear)
            Dim extraPath As HttpContent = New StringContent("")
            Dim frmdts As String = GetFinancialYear(Now.Date)
            Dim currentYear As Date = Now.Date
            Dim previousYear As Date = currentYear.AddYears(-1) ' for last year
            Dim ndt As String = GetFinancialYear(previousYear)
            ' This must match the year choice above so that the FILE_NAME field agrees with the
            ' year field.
            If SelectedComboboxValue = "Recent" Then
                chkr = "CURRENT_YEAR"
                dt_ = frmdts
            Else
                chkr = "LAST_YEAR"
                dt_ = ndt
            End If
            Dim FILE_NAME As HttpContent = New StringContent(chkr)
            Dim byteContent As HttpContent = New ByteArrayContent(paramFileBytes)
            Using httpClient As New HttpClient()
                Using formData As New MultipartFormDataContent()
                    ' The zip bytes go in the "blob" part under the fixed file name "xyz.zip".
                    formData.Add(byteContent, "blob", "xyz.zip")
                    formData.Add(fileContent, "file")
                    formData.Add(backup_fileName, "backup_fileName")
                    formData.Add(flname, "flname")
                    formData.Add(AllYear, "year")
                    formData.Add(extraPath, "extraPath")
                    formData.Add(FILE_NAME, "FILE_NAME")
                    ' The form is posted to the shared Api_Url.
                    Dim Response = Await httpClient.PostAsync(Api_Url, formData)
                    If Response.IsSuccessStatusCode Then
                        Dim Storing_Time As String = Await Response.Content.ReadAsStringAsync()
                        Dim updatePath = System.Windows.Forms.Application.StartupPath + "\LastDataUpdate.txt"
                        ' This overwrites the previous timestamp on each successful upload, using
                        ' the local date format.
                        File.WriteAllText(updatePath, Now.ToString)
                    Else
                        MsgBox("Server Error :- " & vbCrLf & Api_Url & vbCrLf & " Not Uploaded Data")
                    End If
                End Using
            End Using
        Catch ex As Exception
            ' The exception is swallowed here after being shown to the user.
            MsgBox("Problem In Calling Api.." & vbCrLf & ex.Message & ex.StackTrace)
        End Try

    End Function


#End Region


#Region "SLOD_BillDetail"
    Partial Public Class SLOD_BillDetail
        Public Property BQTY As String
    End Class
#End Region

End Class
