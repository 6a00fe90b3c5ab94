' Keeps process-wide state and the database and web helpers behind a sales and challan entry
' program. The fields server, dbname, user and pass feed every connection string, and Co_Path
' scopes entry numbering and is stamped on saved rows, so all of them must be set before any
' database helper runs. The two SaveData functions build rows in memory: a header from an entry
' object, items from grid rows and, for sales, ledger rows. They then pass everything to a
' SaveFinal routine that inserts it all in one SQL transaction. The helpers TableName and
' TABLE_NAME_DTL carry table names from each SaveData function to its SaveFinal partner. The
' module also has date helpers for April-to-March financial years, a connectivity check, a
' single-instance check and message accumulators.
Imports Newtonsoft.Json
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Net
Imports System.Net.NetworkInformation
Imports System.IO
Imports System.Globalization
Imports System.Data.OleDb
Imports System.Net.Mime.MediaTypeNames
Imports System.Text
Imports System.Web.Script.Serialization

''' <summary>
''' Module members are shared by the whole process, so a value set here by one form or routine is
''' what every later call sees.
''' </summary>
Module Main_Module
    ' The server addresses come from the appSettings of AppAssist.exe.config, with these defaults.
    Public Api_Url As String = If(ConfigurationManager.AppSettings("Api_Url"), "https://apps.example/applogin/menualUpdateCDextraPath.php")
    Public ServerUrl As String = If(ConfigurationManager.AppSettings("ServerUrl"), "https://apps.example/applogin/")

    ''' <summary>
    ''' Unlike the two URLs above, this address is fixed in code and not read from the config file.
    ''' </summary>
    Public ServerUserDataUrl As String = "https://apps.example/applogin/UserData/"

    ''' <summary>
    ''' One shared JavaScriptSerializer for the whole program. The two deserialized fields below
    ''' hold the objects built from JSON into UserDetails and AssistHelp.
    ''' </summary>
    Public serializer As JavaScriptSerializer = New JavaScriptSerializer()
    Public Json As String = Nothing
    Public CompName As String = Nothing
    Public Current_Financeial_Year As String = Nothing
    Public Last_Financeial_Year As String = Nothing
    Public Main_Folder_Location As String = Nothing
    Public Zip_Location As String = Nothing
    Public nReadFile As System.IO.StreamReader
    Public sText As String
    ''' <summary>
    ''' Holds the parsed account response, shaped as a status plus a nested user record.
    ''' </summary>
    Public deserializedUserDetails As UserDetails
    ''' <summary>
    ''' Holds the parsed assistant settings, including run-at-startup, the account keys and the SQL
    ''' server login.
    ''' </summary>
    Public deserializedAssistDetails As AssistHelp

    ''Get financial dates for local db structure
    Public ccc_from_year As String
    Public ccc_to_year As String
    Public ccc_last_year As String

    'For Auto fill combobox
    Public SelectedComboboxValue As String


    'Variables to get json response and display it
    Public ExpiryDate As String
    Public Gstin As String
    Public EvraroId As String
    Public Status As String
    Public [Type] As String
    ''' <summary>
    ''' server, dbname, user and pass are joined into a SQL Server connection string by each
    ''' database helper on every call. Changing them affects only connections opened after the
    ''' change.
    ''' </summary>
    Public server As String
    Public dbname As String
    Public user As String
    Public pass As String
    Public mono As String

    ''' <summary>
    ''' Built up by writeError and writeSucessMsg. Each call appends a space, a line feed and the
    ''' text, so the string starts with " " plus a line feed once anything is written.
    ''' </summary>
    Public allError As String = ""
    Public allSucess As String = ""
    ''' <summary>
    ''' Set by each SaveData function just before its SaveFinal partner reads it. SaveFinal_ROLL
    ''' takes no table-name parameters, so it inserts into whatever these hold at call time.
    ''' </summary>
    Public TableName As String
    Public TABLE_NAME_DTL As String
    ''' <summary>
    ''' The ledger table used by the sales save, for both the empty-schema query and the insert.
    ''' </summary>
    Public TABLE_TRAN_DATA As String = "T_TRANDATA"

    ''' <summary>
    ''' Company scope. GetMaxID numbers entries only among rows with this CO_PATH, and every header,
    ''' item and ledger row saved here carries it.
    ''' </summary>
    Public Co_Path As String
    Public Co_Code As String
    Public Co_Gst_No As String
    Public Co_State_Code As String
    ''' <summary>
    ''' Set from the sales header's book name and passed on to SaveFinal_ROLL_ForSales.
    ''' </summary>
    Public P_BookName As String
    ''' <summary>
    ''' Mirrors a JSON reply with a top-level status and a nested user object. The lowercase
    ''' property names match the keys the serializer binds.
    ''' </summary>
    Public Class UserDetails
        Public Property status As String
        Public Property user As UserDet
    End Class

    ''' <summary>
    ''' The nested account record of that reply, with id, GST number, company, type, status and
    ''' expiry date as text.
    ''' </summary>
    Public Class UserDet
        Public Property jsmid As Integer
        Public Property gstin As String
        Public Property comp As String
        Public Property type As String
        Public Property status As String
        Public Property expirydate As String
    End Class
    ''' <summary>
    ''' Returns True if an HTTP request to a public web site gets any response. If that throws, it
    ''' falls back to an ICMP ping of a public host. It returns False only when both attempts throw
    ''' or the ping does not succeed.
    ''' </summary>
    Public Function IsInternetConnected() As Boolean
        Dim webReq As System.Net.WebRequest = System.Net.HttpWebRequest.Create(New System.Uri("http://www.google.co.in"))
        Try
            webReq.GetResponse().Close()
            Return True
        Catch
            Try
                ' The ping waits at most 1000 ms and sends a 32-byte buffer, since New Byte(31)
                ' has indices 0 to 31. A reply with any status other than Success counts as
                ' offline.
                Return New Ping().Send("google.com", 1000, New Byte(31) {}, New PingOptions()).Status = IPStatus.Success
            Catch
                Return False
            End Try
        End Try
    End Function
    ''' <summary>
    ''' Only the first ten characters are parsed, so a trailing time such as " 10:00" is ignored.
    ''' Input shorter than ten characters throws ArgumentOutOfRangeException, and text not in
    ''' day/month/year order throws FormatException.
    ''' </summary>
    Public Function GetFinancialDatesLocal(documentDate As String) As Tuple(Of String, String)
        Dim fromDate As Date = DateTime.ParseExact(documentDate.Substring(0, 10), "dd/MM/yyyy", Nothing)
        Dim financial_year As String

        ' Months April to December start the financial year in the same calendar year, and January
        ' to March belong to the year that began the previous April. financial_year is used only
        ' for its first four digits.
        If fromDate.Month >= 4 AndAlso fromDate.Month <= 12 Then

            financial_year = String.Format("{0}-{1}", fromDate.Year, fromDate.Year + 1)
        Else
            financial_year = String.Format("{0}-{1}", fromDate.Year - 1, fromDate.Year)
        End If

        Dim fromDATEresult As Date
        Dim toDateresult As Date
        ' The range runs from 1 April of the financial year's first year to 31 March of the next.
        ' "15/06/2023 10:00" and "10/02/2024" give "01/04/2023" to "31/03/2024".
        fromDATEresult = New Date(CInt(Left(financial_year, 4)), 4, 1)
        toDateresult = New Date(CInt(Left(financial_year, 4)) + 1, 3, 31)


        Return Tuple.Create(Of String, String)(
                       fromDATEresult.ToString("dd/MM/yyyy"),
                       toDateresult.ToString("dd/MM/yyyy"))

    End Function

    ''' <summary>
    ''' Same financial-year range as GetFinancialDatesLocal, but both ends come back month-first.
    ''' For example, "15/06/2023" gives "04/01/2023" and "03/31/2024", and "10/02/2024" gives the
    ''' same pair.
    ''' </summary>
    Public Function GetFinancialDates(documentDate As String) As Tuple(Of String, String)
        Dim fromDate As Date = DateTime.ParseExact(documentDate.Substring(0, 10), "dd/MM/yyyy", Nothing)
        Dim financial_year As String

        If fromDate.Month >= 4 AndAlso fromDate.Month <= 12 Then

            financial_year = String.Format("{0}-{1}", fromDate.Year, fromDate.Year + 1)
        Else
            financial_year = String.Format("{0}-{1}", fromDate.Year - 1, fromDate.Year)
        End If

        Dim fromDATEresult As Date
        Dim toDateresult As Date
        fromDATEresult = New Date(CInt(Left(financial_year, 4)), 4, 1)
        toDateresult = New Date(CInt(Left(financial_year, 4)) + 1, 3, 31)


        Return Tuple.Create(Of String, String)(
                       fromDATEresult.ToString("MM/dd/yyyy"),
                       toDateresult.ToString("MM/dd/yyyy"))

    End Function

    ''' <summary>
    ''' Returns the two years of the financial year joined with no separator. The input is read
    ''' day-first under en-GB rules, and a time part is allowed. For example, "15/06/2023" and
    ''' "10/02/2024" both give "20232024".
    ''' </summary>
    Public Function GetFinancialYear(documentDate As String) As String
        Dim fromDate As Date = Convert.ToDateTime(documentDate, New CultureInfo("en-GB"))

        Dim financial_year As String
        ' Month is always at most 12, so only Month > 3 decides the branch. IIf evaluates both
        ' string expressions before choosing one.
        financial_year = IIf(fromDate.Month > 3 And fromDate.Month < 13, (fromDate.Year.ToString & (fromDate.Year + 1).ToString), ((fromDate.Year - 1).ToString & fromDate.Year.ToString))
        Return financial_year
    End Function
    ''' <summary>
    ''' Reports whether another process with the same name, started earlier and in the same Windows
    ''' session, is running. Later-started copies and copies in other sessions don't count, so of
    ''' two copies only the newer one gets True.
    ''' </summary>
    Public Function AlreadyRunning() As Boolean

        Dim CProc As Process
        Dim AllProcess() As Process
        Dim CurrentSession As Integer

        CurrentSession = Process.GetCurrentProcess().SessionId
        CProc = Process.GetCurrentProcess
        AllProcess = Process.GetProcessesByName(CProc.ProcessName)

        ' The list always contains the current process, so a length of 1 means no other copy.
        If AllProcess.Length = 1 Then

            AlreadyRunning = False

        Else
            ' attempt to access the property on each process, discard exception
            For Index As Integer = 0 To AllProcess.Length - 1

                Try
                    ' Reading StartTime or SessionId of another process can throw, for example
                    ' when access is denied. Such a process is skipped, not treated as a match.
                    ' The current process is never matched because its start time is not earlier
                    ' than itself.
                    If AllProcess(Index).StartTime < CProc.StartTime Then
                        If AllProcess(Index).SessionId = CurrentSession Then
                            Return True
                        End If
                    End If
                Catch ex As Exception
                    ' do nothing
                End Try

            Next Index
            ' Reached when no earlier copy in this session was found.
            AlreadyRunning = False
        End If
        Return AlreadyRunning
    End Function

    ''' <summary>
    ''' Builds a connection string from the four arguments rather than the module fields, opens it
    ''' with a 30-second timeout and shows the outcome in a message box. The Using block closes the
    ''' connection whether or not Open succeeds.
    ''' </summary>
    Public Sub CheckSqlConnection(server, db, user, pass)
        Dim connectionString As String =
            "Data Source=" + server + ";Initial Catalog=" + db + ";User ID=" + user + ";Password=" + pass _
    + ";Connect Timeout=30"

        Using connection As New SqlConnection(connectionString)
            Try
                connection.Open()
                MsgBox("Connection successful.") ' Connection successful message
            Catch ex As Exception
                MsgBox("Connection failed: " & ex.Message) ' Connection failed message
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Posts the GST number, mobile number and password as a form to checkforuserregister.php under
    ''' ServerUrl and returns the raw response body. The HTTP status is not checked here;
    ''' HttpWebRequest raises WebException for error statuses and for network failures, and those
    ''' propagate to the caller.
    ''' </summary>
    Public Function SendRequestToServer(gstin, mono, pass) As String
        ' The setting is process-wide and applies to every later web request, not only this one.
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        Dim request As HttpWebRequest = WebRequest.Create(ServerUrl + "checkforuserregister.php")
        request.Method = "POST"
        request.ContentType = "application/x-www-form-urlencoded"
        ' Each value is escaped so that characters such as "&", "=" or spaces in the password
        ' cannot split or merge form fields.
        Dim postData As String = "gstin=" & Uri.EscapeDataString(gstin) & _
                                 "&mobileno=" & Uri.EscapeDataString(mono) & _
                                 "&pass=" & Uri.EscapeDataString(pass)
        Dim byteArray As Byte() = System.Text.Encoding.UTF8.GetBytes(postData)
        ' ContentLength must be set before GetRequestStream. It counts the UTF-8 bytes, which can
        ' exceed the character count when non-ASCII text is sent.
        request.ContentLength = byteArray.Length
        Dim dataStream As Stream = request.GetRequestStream()

        ' Write the data to the request stream.
        dataStream.Write(byteArray, 0, byteArray.Length)
        dataStream.Close()
        Dim response As WebResponse = request.GetResponse()
        ' The status line goes only to the console; it does not affect the return value.
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        dataStream = response.GetResponseStream()
        Dim reader As New StreamReader(dataStream)
        Dim responseString As String = reader.ReadToEnd()
        reader.Close()
        dataStream.Close()
        response.Close()
        Return responseString

    End Function
    ''' <summary>
    ''' Runs the given query text on the shared connection settings and returns all rows in a new
    ''' DataTable. Every Using block disposes the reader, command and connection even though Return
    ''' sits inside them. Connection and SQL errors propagate.
    ''' </summary>
    Public Function QueryToFillComboBox(query As String) As DataTable
        Dim connectionString As String =
           "Data Source=" + server + ";Initial Catalog=" + dbname + ";User ID=" + user + ";Password=" + pass _
   + ";Connect Timeout=30"

        Using con As New SqlConnection(connectionString)
            Using cmd As New SqlCommand(query, con)
                cmd.Parameters.AddWithValue("@query", query)
                con.Open()
                Using dr As SqlDataReader = cmd.ExecuteReader()
                    Dim dt As System.Data.DataTable = New System.Data.DataTable()
                    dt.Load(dr)
                    Return dt
                End Using
            End Using
        End Using

    End Function
    ''' <summary>
    ''' Used by the save functions both to fetch empty tables with a full schema and to read sums.
    ''' Like the combo-box helper, it opens a fresh connection per call and returns a detached
    ''' DataTable.
    ''' </summary>
    Public Function QueryToDataTable(query As String) As DataTable
        Dim connectionString As String =
         "Data Source=" + server + ";Initial Catalog=" + dbname + ";User ID=" + user + ";Password=" + pass _
 + ";Connect Timeout=30"

        Using con As New SqlConnection(connectionString)
            Using cmd As New SqlCommand(query, con)
                cmd.Parameters.AddWithValue("@query", query)
                con.Open()
                Using dr As SqlDataReader = cmd.ExecuteReader()
                    Dim dt As System.Data.DataTable = New System.Data.DataTable()
                    dt.Load(dr)
                    Return dt
                End Using
            End Using
        End Using

    End Function
#Region "All Type of Create View"

    ''' <summary>
    ''' Runs a DDL statement. It returns True on success or when SQL Server reports that an object
    ''' with that name already exists, so calling it again for an existing view counts as success.
    ''' Any other execution error returns False.
    ''' </summary>
    Public Function CreateView(query As String) As Boolean
        Dim connectionString As String =
           "Data Source=" + server + ";Initial Catalog=" + dbname + ";User ID=" + user + ";Password=" + pass _
   + ";Connect Timeout=30"

        Using con As New SqlConnection(connectionString)
            Using cmd As New SqlCommand(query, con)
                ' Open sits outside the Try, so a failure to connect throws to the caller instead
                ' of returning False.
                con.Open()
                Try
                    cmd.ExecuteNonQuery()
                Catch ex As Exception
                    If ex.Message.Contains("already an object named") Then
                        Return True
                    Else
                        Return False
                    End If
                End Try
                Return True
            End Using
        End Using

    End Function

#End Region
    ''' <summary>
    ''' Settings record with a run-at-startup flag, the GST number, mobile number and password used
    ''' for the web check, and the SQL server, database and login.
    ''' </summary>
    Public Class AssistHelp
        Public Property runatstartup As Boolean
        Public Property gst As String
        Public Property mono As String
        Public Property pass As String
        Public Property servername As String
        Public Property dbname As String
        Public Property username As String
        Public Property password As String
    End Class
    ''' <summary>
    ''' Saves one sales bill. It builds a T_SALES header row from objAddress, one T_SL_ITEM row per
    ''' grid row and, when the net total is nonzero, double-entry T_TRANDATA ledger rows. Nothing
    ''' reaches the database until SaveFinal_ROLL_ForSales inserts them all in one transaction. It
    ''' returns 1 on success and 0 on any failure. Build-stage errors show a message and return 0
    ''' before anything is written.
    ''' </summary>
    Public Function SaveData_ROLL_SALESEntry(objAddress As Obj_T_Sales, P_Dgv As DataGridView) As Integer
        Dim dt_Main_Table As DataTable = Nothing
        Dim bill_no As String
        Dim bil_dt As String
        Dim sg_code As String
        Dim EntNo As Integer

        ' These shared names are also reset by SaveFinal_ROLL_ForSales. Here they choose the
        ' tables whose empty schema is fetched.
        TableName = "T_SALES"
        TABLE_NAME_DTL = "T_SL_ITEM"
        Try

            ' "where 1 = 0" returns no rows but the full column list, so NewRow has every column
            ' of the table. Assigning a column name that does not exist throws and is caught
            ' below.
            dt_Main_Table = QueryToDataTable("select * from " & TableName & " where 1 = 0")
            Dim drMain As DataRow

            drMain = dt_Main_Table.NewRow()

            ' Bill number, bill date and the SGC value are kept here for copying onto every item
            ' row.
            bill_no = objAddress.T_NCBILL_NO
            bil_dt = objAddress.T_BILL_DATE
            sg_code = objAddress.T_SGC
            drMain("CO_PATH") = Co_Path
            drMain("CO_CODE") = Co_Code
            drMain("ENT_NO") = objAddress.T_ENT_NO
            drMain("TR_CODE") = objAddress.T_TR_CODE
            drMain("BOOK_NO") = objAddress.T_BOOK_NO
            drMain("SRAL_NO") = objAddress.T_SRAL_NO
            drMain("BILL_NO") = objAddress.T_BILL_NO
            drMain("CBILL_NO") = objAddress.T_CBILL_NO
            drMain("NCBILL_NO") = objAddress.T_NCBILL_NO
            drMain("BILL_DATE") = objAddress.T_BILL_DATE

            drMain("CHLN_NO") = objAddress.T_CHLN_NO


            drMain("CCHLN_NO") = objAddress.T_CCHLN_NO

            drMain("NCCHLN_NO") = objAddress.T_NCCHLN_NO


            drMain("CHLN_DATE") = objAddress.T_CHLN_DATE


            drMain("ORD_NO") = objAddress.T_ORD_NO

            drMain("ORD_DATE") = objAddress.T_ORD_DATE

            drMain("LOT_NO") = objAddress.T_LOT_NO

            drMain("DL_CODE") = objAddress.T_DL_CODE

            drMain("AC_CODE") = objAddress.T_AC_CODE
            drMain("BR_CODE") = objAddress.T_BR_CODE
            drMain("TRNS_CODE") = objAddress.T_TRNS_CODE
            drMain("ST_CODE") = objAddress.T_ST_CODE
            drMain("TY_CODE") = objAddress.T_TY_CODE
            drMain("HASTE") = objAddress.T_HASTE
            drMain("TO_PCS") = objAddress.T_TO_PCS
            drMain("TO_QTY") = objAddress.T_TO_QTY
            drMain("TO_QTY1") = objAddress.T_TO_QTY1
            drMain("TO_KGS") = objAddress.T_TO_KGS
            drMain("SUB_TOT") = objAddress.T_SUB_TOT
            drMain("NET_TOT") = objAddress.T_NET_TOT
            drMain("ROUND_OFF") = objAddress.T_ROUND_OFF

            drMain("LR_NO") = objAddress.T_LR_NO

            drMain("LR_DATE") = objAddress.T_LR_DATE

            drMain("WEIGHT") = objAddress.T_WEIGHT
            drMain("FREIGHT") = objAddress.T_FREIGHT
            drMain("DUE_DAYS") = objAddress.T_DUE_DAYS
            drMain("DUE_DATE") = objAddress.T_DUE_DATE
            drMain("STATUS") = objAddress.T_STATUS
            drMain("REMARK_1") = objAddress.T_REMARK_1
            drMain("REMARK_2") = objAddress.T_REMARK_2
            drMain("REMARK_3") = objAddress.T_REMARK_3

            drMain("PER_1") = objAddress.T_PER_1
            drMain("AMT_1") = objAddress.T_AMT_1
            drMain("PER_2") = objAddress.T_PER_2
            drMain("AMT_2") = objAddress.T_AMT_2
            drMain("PER_3") = objAddress.T_PER_3
            drMain("AMT_3") = objAddress.T_AMT_3
            drMain("PER_4") = objAddress.T_PER_4
            drMain("AMT_4") = objAddress.T_AMT_4
            drMain("PER_5") = objAddress.T_PER_5
            drMain("AMT_5") = objAddress.T_AMT_5
            drMain("PER_6") = objAddress.T_PER_6
            drMain("AMT_6") = objAddress.T_AMT_6


            drMain("AL_HEAD1") = objAddress.T_AL_HEAD1
            drMain("AL_HEAD2") = objAddress.T_AL_HEAD2
            drMain("AL_HEAD3_RD") = objAddress.T_AL_HEAD3_RD
            drMain("SGC") = objAddress.T_SGC
            drMain("SEND_ENTNO") = objAddress.T_SEND_ENTNO
            drMain("T_ADD") = objAddress.T_T_ADD


            drMain("T_LESS") = objAddress.T_T_LESS
            drMain("PM_1") = objAddress.T_PM_1
            drMain("PM_2") = objAddress.T_PM_2
            drMain("PM_3") = objAddress.T_PM_3
            drMain("PM_4") = objAddress.T_PM_4
            drMain("PM_5") = objAddress.T_PM_5

            drMain("PM_6") = objAddress.T_PM_6
            drMain("PM_7") = objAddress.T_PM_7

            drMain("PER_7") = objAddress.T_PER_7
            drMain("AMT_7") = objAddress.T_AMT_7
            drMain("PRINT_COPY") = objAddress.T_PRINT_COPY

            ' A party named CASH BOOK or CASH IN HAND forces OPEN_CLOSE to "C". The same names
            ' make the ledger rows use DL_CODE instead of AC_CODE.
            If objAddress.T_DL_NAME = "CASH BOOK" Or objAddress.T_DL_NAME = "CASH IN HAND" Then
                drMain("OPEN_CLOSE") = "C"
            Else
                drMain("OPEN_CLOSE") = objAddress.T_OPEN_CLOSE
            End If

            drMain("DOLLAR_RATE") = objAddress.T_DOLLAR_RATE
            drMain("SGST_PER") = objAddress.T_SGST_PER
            drMain("CGST_PER") = objAddress.T_CGST_PER
            drMain("IGST_PER") = objAddress.T_IGST_PER
            drMain("CESS_PER") = objAddress.T_CESS_PER
            drMain("SGST_AMT") = objAddress.T_SGST_AMT
            drMain("CGST_AMT") = objAddress.T_CGST_AMT
            drMain("IGST_AMT") = objAddress.T_IGST_AMT

            drMain("CESS_AMT") = objAddress.T_CESS_AMT
            drMain("TXA_GST_AMT") = objAddress.T_TXA_GST_AMT


            drMain("RD_AMT1") = objAddress.T_RD_AMT1
            drMain("ADD_AMT1") = objAddress.T_ADD_AMT1
            drMain("ADD_AMT1_HEAD") = objAddress.T_ADD_AMT1_HEAD
            drMain("ADD_AMT3_HEAD") = objAddress.T_ADD_AMT3_HEAD


            drMain("EWAY_NO") = objAddress.T_EWAY_NO
            drMain("EWAY_DATE") = objAddress.T_EWAY_DATE
            drMain("EWAY_DATE_UPTO") = objAddress.T_EWAY_DATE_UPTO
            drMain("BALE_NO_INT") = objAddress.T_BALE_NO_INT
            drMain("SL_STATE_CODE") = objAddress.T_SL_STATE_CODE

            drMain("T_TDS_PER") = objAddress.T_TDS_PER
            drMain("T_TDS_AMT") = objAddress.T_TDS_AMT
            drMain("SLAB_CODE") = objAddress.T_SLAB_CODE
            drMain("TOT_GST_PER") = objAddress.T_TOT_GST_PER
            drMain("TAXABLE_AMT") = objAddress.T_TAXABLE_AMT
            drMain("TCS_PER") = objAddress.T_TCS_PER
            drMain("TCS_AMT") = objAddress.T_TCS_AMT
            drMain("BRKCOMMI_PER") = objAddress.T_BRKCOMMI_PER
            drMain("IRN") = objAddress.T_IRN
            drMain("ACK_NO") = objAddress.T_ACK_NO
            drMain("ACK_DATE") = objAddress.T_ACK_DATE
            drMain("CREATED_BY") = objAddress.T_CREATED_BY
            drMain("CREATED_TIME") = objAddress.T_CREATED_TIME
            P_BookName = objAddress.T_BOOK_NAME

            ' The new entry number is the largest ENT_NO for this Co_Path plus one, so the first
            ' sale for a company gets 1. This replaces the value written into ENT_NO above.
            ' objAddress.T_ENT_NO is left holding the old maximum, not the new number.
            objAddress.T_ENT_NO = GetMaxID(TableName, "ENT_NO")
            drMain("ENT_NO") = objAddress.T_ENT_NO + 1

            ' EntNo ties the header, every item row and every ledger row of this bill together.
            EntNo = objAddress.T_ENT_NO + 1

            dt_Main_Table.Rows.Add(drMain)
        Catch ex As Exception
            MsgBox(ex.Message)
            Return 0
        End Try

        ''''''''Save item detail
        Dim objAddressDTL As Obj_T_Sl_Item = New Obj_T_Sl_Item()
        Dim dt_Detail_TableDTL As DataTable = Nothing
        Dim drDTL As DataRow

        Try
            ' The grid's last row is never saved, so with fewer than two grid rows the loop does
            ' not run. In that case dt_Detail_TableDTL stays Nothing, which
            ' SaveFinal_ROLL_ForSales allows.
            For i As Integer = 0 To P_Dgv.Rows.Count - 2 Step 1
                ' The empty detail table is fetched once, on the first item.
                If i = 0 Then
                    dt_Detail_TableDTL = QueryToDataTable("select * from " & TABLE_NAME_DTL & " where 1 = 0")
                End If
                drDTL = dt_Detail_TableDTL.NewRow()
                drDTL("CO_PATH") = Co_Path
                drDTL("CO_CODE") = Co_Code
                drDTL("ENT_NO") = EntNo
                ' Item serial numbers start at 1 in grid order.
                drDTL("SR_NO") = i + 1
                drDTL("TR_TYPE") = "SL"
                drDTL("TR_CODE") = objAddress.T_TR_CODE
                drDTL("NCBILL_NO") = bill_no.ToString
                drDTL("BILL_DATE") = bil_dt.ToString
                drDTL("SGC") = sg_code.ToString
                ' Val reads the leading number of the cell's text, so "12.5 m" stores 12.5 and
                ' non-numeric text stores 0. Text columns such as the remarks are stored as given.
                drDTL("ITEM_CODE") = Val(P_Dgv("col_item_cd", i).Value)
                drDTL("IT_DISC1") = P_Dgv("col_rem1", i).Value
                drDTL("IT_DISC2") = P_Dgv("col_rem2", i).Value
                drDTL("IT_DISC3") = P_Dgv("col_rem3", i).Value
                drDTL("IT_DISC4") = P_Dgv("col_rem4", i).Value
                drDTL("IT_DISC5") = P_Dgv("col_rem5", i).Value
                drDTL("IT_DISC6") = P_Dgv("col_rem6", i).Value

                drDTL("IT_FLD") = Val(P_Dgv("col_fold", i).Value)
                drDTL("IT_CUT") = Val(P_Dgv("col_cut", i).Value)
                drDTL("IT_CHADTI") = Val(P_Dgv("col_chadti", i).Value)
                drDTL("IT_PCS") = Val(P_Dgv("col_pcs", i).Value)
                drDTL("IT_QTY") = Val(P_Dgv("col_qty", i).Value)
                drDTL("IT_QTY1") = Val(P_Dgv("col_qty1", i).Value)
                drDTL("IT_KGS") = Val(P_Dgv("col_kgs", i).Value)
                drDTL("IT_MRP") = Val(P_Dgv("col_mrp", i).Value)
                drDTL("IT_RATE") = Val(P_Dgv("col_rate", i).Value)
                drDTL("UNIT_CODE") = Val(P_Dgv("col_unit_cd", i).Value)
                drDTL("IT_AMOUNT") = Val(P_Dgv("col_amt", i).Value)

                drDTL("DISC_PER1") = Val(P_Dgv("col_adls_p1", i).Value)
                drDTL("DISC_AMT1") = Val(P_Dgv("col_adls_a1", i).Value)
                drDTL("DISC_PER2") = Val(P_Dgv("col_adls_p2", i).Value)
                drDTL("DISC_AMT2") = Val(P_Dgv("col_adls_a2", i).Value)
                drDTL("DISC_PER3") = 0.00
                drDTL("DISC_AMT3") = 0.00

                drDTL("VAT_PER1") = Val(P_Dgv("col_vat_p1", i).Value)
                drDTL("VAT_AMT1") = Val(P_Dgv("col_vat_a1", i).Value)
                drDTL("VAT_PER2") = Val(P_Dgv("col_vat_p2", i).Value)
                drDTL("VAT_AMT2") = Val(P_Dgv("col_vat_a2", i).Value)
                ' XX_ENT_NO and XX_SR_NO point at a challan item. SaveFinal_ROLL_ForSales uses
                ' them to mark that challan item's stock as "C".
                drDTL("XX_ENT_NO") = Val(P_Dgv("col_xx_ent_no", i).Value)
                drDTL("XX_SR_NO") = Val(P_Dgv("col_xx_sr_no", i).Value)
                drDTL("IT_NET_AMOUNT") = Val(P_Dgv("col_net_amt", i).Value)
                drDTL("IT_RT_PCS") = Val(P_Dgv("col_rt_pcs", i).Value)
                drDTL("IT_BL_PCS") = Val(P_Dgv("col_bl_pcs", i).Value)

                drDTL("FOLD_PER") = Val(P_Dgv("col_fold_per", i).Value)
                drDTL("FOLD_AMT") = Val(P_Dgv("col_fold_amt", i).Value)


                ' Each new sales item starts as stock "P".
                drDTL("STOCK_CP") = "P"

                drDTL("PU_CODE") = Val(P_Dgv("col_pu_code", i).Value)
                drDTL("PU_BILLNO") = P_Dgv("col_pu_billno", i).Value

                drDTL("PU_SRALNO") = P_Dgv("col_pu_sralno", i).Value
                drDTL("PU_LESSPER1") = Val(P_Dgv("col_pu_lessper1", i).Value)
                drDTL("PU_LESSAMT1") = Val(P_Dgv("col_pu_lessamt1", i).Value)
                drDTL("SGST_P") = Val(P_Dgv("col_sgst_p", i).Value)
                drDTL("SGST_A") = Val(P_Dgv("col_sgst_a", i).Value)
                drDTL("CGST_P") = Val(P_Dgv("col_cgst_p", i).Value)
                drDTL("CGST_A") = Val(P_Dgv("col_cgst_a", i).Value)
                drDTL("IGST_P") = Val(P_Dgv("col_igst_p", i).Value)
                drDTL("IGST_A") = Val(P_Dgv("col_igst_a", i).Value)

                drDTL("TOT_GST_P") = Val(P_Dgv("col_tot_gst_p", i).Value)
                drDTL("TOT_GST_A") = Val(P_Dgv("col_tot_gst_a", i).Value)

                drDTL("DIS_PER1") = Val(P_Dgv("col_dis_per1", i).Value)
                drDTL("DIS_AMT1") = Val(P_Dgv("col_dis_amt1", i).Value)
                drDTL("DIS_PER2") = Val(P_Dgv("col_dis_per2", i).Value)
                drDTL("DIS_AMT2") = Val(P_Dgv("col_dis_amt2", i).Value)
                drDTL("RD_RATE1") = Val(P_Dgv("col_rd_rate1", i).Value)
                drDTL("RD_AMT1") = Val(P_Dgv("col_rd_amt1", i).Value)


                drDTL("ADD_AMT1") = Val(0)
                drDTL("ADD_PER1") = Val(0)
                drDTL("RD_AMT1") = Val(0)
                drDTL("IT_ROUND_OFF") = 0.00
                drDTL("INWARD_QTY") = 0
                drDTL("SHTG_QTY") = 0

                drDTL("NET_MRP") = Val(P_Dgv("col_net_mrp", i).Value)
                drDTL("REF_CHLNNO") = P_Dgv("col_ref_chlnno", i).Value
                drDTL("REF_ORDNO") = P_Dgv("col_ref_ordno", i).Value
                ' An empty reference-order cell is stored as an empty string rather than left
                ' unset.
                If P_Dgv("col_ref_ordno", i).Value = Nothing Then
                    drDTL("REF_ORDNO") = ""
                Else
                    drDTL("REF_ORDNO") = P_Dgv("col_ref_ordno", i).Value
                End If

                drDTL("IT_BALE") = Val(P_Dgv("col_it_bale", i).Value)

                ' The HSN code is trimmed, and an empty cell becomes an empty string.
                If P_Dgv("col_hsnCd", i).Value = Nothing Then
                    drDTL("HSN_CODE") = ""
                Else
                    drDTL("HSN_CODE") = P_Dgv("col_hsnCd", i).Value.ToString.Trim
                End If

                drDTL("CESS_P") = Val(P_Dgv("col_cess_p", i).Value)
                drDTL("CESS_A") = Val(P_Dgv("col_cess_a", i).Value)

                ' Item adjustment is the add amount minus the rate difference, both discounts and
                ' adls_a1. For example, add 10, rd 5, dis1 20, dis2 0 and adls 15 give -30.
                Dim TotALLSUM As Decimal = (Val(P_Dgv("col_add_amt1", i).Value) - Val(P_Dgv("col_rd_amt1", i).Value) - Val(P_Dgv("col_dis_amt1", i).Value) - Val(P_Dgv("col_dis_amt2", i).Value) - Val(P_Dgv("col_adls_a1", i).Value))
                drDTL("IT_ADLS") = TotALLSUM

                ' Taxable value is the item amount plus the adjustment. With amount 1000 and the
                ' -30 above, it is 970.
                Dim TaxableAmt As Decimal = (Val(P_Dgv("col_amt", i).Value) + TotALLSUM)
                drDTL("IT_TAXABLE") = TaxableAmt

                ' Final value adds the item's total GST, so 970 plus GST of 48.5 gives 1018.5.
                Dim TotalFinalAmt As Decimal = (TaxableAmt + Val(P_Dgv("col_tot_gst_a", i).Value))
                drDTL("IT_FINAL") = TotalFinalAmt

                drDTL("IT_GRS_PCS") = Val(0)
                drDTL("IT_GRS_KGS") = Val(0)
                drDTL("IT_LESS_KGS") = Val(0)

                dt_Detail_TableDTL.Rows.Add(drDTL)

            Next
        Catch ex As Exception
            MsgBox(ex.Message)
            Return 0
        End Try

        ' The ledger "pend" flag defaults to "P" and becomes "C" when the recorded adjustments for
        ' this entry equal the net total. Those adjustments are rows in t_cash_rpd with sp_type
        ' '1SL', xx_ent equal to EntNo and new 'N', summed as adjust minus tot_disc.
        Dim cStockCP As String = "P"
        Dim DtAdj As DataTable
        ' Quotes in Co_Path are doubled so the path stays inside its SQL string literal.
        DtAdj = QueryToDataTable("select sum(adjust)-sum(tot_disc) as Adjust_Amt from t_cash_rpd where co_path= '" & Co_Path.Trim.Replace("'", "''") & "' and sp_type = '1SL'and xx_ent = " & EntNo & " and new='N'")
        ' SUM over no rows still returns one row holding NULL. ToString then gives "" and Val
        ' gives 0, so only a zero net total would match. For example, adjust 1200 minus discount
        ' 20 equals a net of 1180 and sets "C".
        If DtAdj.Rows.Count > 0 AndAlso objAddress.T_NET_TOT = Val(DtAdj.Rows(0).Item("Adjust_Amt").ToString) Then
            cStockCP = "C"
        End If
        ' Cleared here, so SaveFinal_ROLL_ForSales receives Nothing for its temporary-table
        ' argument.
        DtAdj = Nothing

        Dim RPNAmt As Decimal = 0.0 : Dim TRNAmt As Decimal = 0.0
        Dim cAc_Amt As Decimal = objAddress.T_SGST_AMT : Dim c77Amt As Decimal = objAddress.T_CGST_AMT
        Dim cSt_Amt As Decimal = objAddress.T_IGST_AMT : Dim c75Amt As Decimal = objAddress.T_CESS_AMT
        Dim cTcsAmt As Decimal = objAddress.T_TCS_AMT : Dim cTdsAmt As Decimal = objAddress.T_TDS_AMT
        Dim cGstAmt As Decimal = (cAc_Amt + c77Amt) + cSt_Amt

        ' In the first branch the round-off and TCS are both taken out of the sales credit. For
        ' example, net 1000, round-off 0.40 and TCS 1 give a credit of 998.60. In the other branch
        ' only TCS is taken out, giving 999.
        If objAddress.T_BILL_DATE >= "01/04/2020" Then
            RPNAmt = Val(objAddress.T_ROUND_OFF)
            TRNAmt = (Val(objAddress.T_NET_TOT) - RPNAmt) - Val(objAddress.T_TCS_AMT)
        Else
            RPNAmt = 0.0
            TRNAmt = (Val(objAddress.T_NET_TOT)) - Val(objAddress.T_TCS_AMT)
        End If
        Dim dt_TranData_Table As DataTable = Nothing
        ' With a zero net total no ledger rows are built and the ledger table stays Nothing.
        If objAddress.T_NET_TOT <> 0 Then
            Try

                dt_TranData_Table = QueryToDataTable("select * from " & TABLE_TRAN_DATA & " where 1 = 0")

                ' VB names are case-insensitive, so drdtl is the same variable as drDTL declared
                ' for the item rows.
                drdtl = dt_TranData_Table.NewRow()
                drdtl("co_path") = Co_Path
                drdtl("co_code") = Co_Code
                drdtl("ent_no") = EntNo
                drdtl("ent_date") = objAddress.T_BILL_DATE
                drdtl("tr_type") = "SL"
                drdtl("sr_no") = 0
                drdtl("ncbill_no") = objAddress.T_NCBILL_NO

                drdtl("tr_code") = objAddress.T_TR_CODE
                ' Row 0 debits the party with the full net total, or the DL_CODE account for a
                ' cash party. The sales account in T_TR_CODE is the contra code.
                If objAddress.T_DL_NAME = "CASH BOOK" Or objAddress.T_DL_NAME = "CASH IN HAND" Then
                    drdtl("ac_code") = objAddress.T_DL_CODE
                Else
                    drdtl("ac_code") = objAddress.T_AC_CODE
                End If
                drdtl("dr_amount") = objAddress.T_NET_TOT
                drdtl("cr_amount") = 0.00
                drdtl("remark_1") = objAddress.T_REMARK_1
                drdtl("remark_2") = ""

                drdtl("sp_type") = "1SL"
                drdtl("cbj") = "SL"
                drdtl("pend") = cStockCP

                drdtl("bill_no") = objAddress.T_BILL_NO
                drdtl("chq_sele") = 0
                drdtl("cr_amt") = 0
                drdtl("db_amt") = 0
                drdtl("chq_code") = 0
                drdtl("cb_ent") = 0
                drdtl("tik_un") = 0
                dt_TranData_Table.Rows.Add(drdtl)

                '''''second row
                drdtl = dt_TranData_Table.NewRow()
                drdtl("co_path") = Co_Path
                drdtl("co_code") = Co_Code
                drdtl("ent_no") = EntNo
                drdtl("ent_date") = objAddress.T_BILL_DATE
                drdtl("tr_type") = "SL"
                drdtl("sr_no") = 1
                drdtl("ncbill_no") = objAddress.T_NCBILL_NO
                If objAddress.T_DL_NAME = "CASH BOOK" Or objAddress.T_DL_NAME = "CASH IN HAND" Then
                    drdtl("tr_code") = objAddress.T_DL_CODE
                Else
                    drdtl("tr_code") = objAddress.T_AC_CODE
                End If

                drdtl("ac_code") = objAddress.T_TR_CODE
                drdtl("dr_amount") = 0.00
                drdtl("cr_amount") = TRNAmt
                drdtl("remark_1") = objAddress.T_REMARK_1
                drdtl("remark_2") = ""
                drdtl("sp_type") = "1SL"
                drdtl("cbj") = "SL"
                drdtl("pend") = ""
                drdtl("bill_no") = objAddress.T_BILL_NO
                drdtl("chq_sele") = 0
                drdtl("cr_amt") = 0
                drdtl("db_amt") = 0
                drdtl("chq_code") = 0
                drdtl("cb_ent") = 0
                drdtl("tik_un") = 0
                dt_TranData_Table.Rows.Add(drdtl)

                ' The IGST amount is posted as a mirrored pair between the sales account and the
                ' fixed code 77. Row 2 credits 77 against the sales account, and row 3 debits the
                ' sales account against 77.
                If cSt_Amt <> 0 Then   '' IGST AMOUNT
                    drdtl = dt_TranData_Table.NewRow()
                    drdtl("co_path") = Co_Path
                    drdtl("co_code") = Co_Code
                    drdtl("ent_no") = EntNo
                    drdtl("ent_date") = objAddress.T_BILL_DATE
                    drdtl("tr_type") = "SL"
                    drdtl("sr_no") = 2
                    drdtl("ncbill_no") = objAddress.T_NCBILL_NO

                    drdtl("tr_code") = objAddress.T_TR_CODE

                    drdtl("ac_code") = 77
                    drdtl("dr_amount") = 0.00
                    drdtl("cr_amount") = cSt_Amt

                    ' Tax rows carry the party name and bill number as remark, for example "ABC
                    ' BlNo.125". Trimming fails if T_AC_NAME or T_NCBILL_NO is Nothing, and that
                    ' error rolls back to a return of 0.
                    drdtl("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                    drdtl("remark_2") = ""
                    drdtl("sp_type") = "1SL"
                    drdtl("cbj") = "SL"
                    drdtl("pend") = ""

                    drdtl("bill_no") = objAddress.T_BILL_NO
                    drdtl("chq_sele") = 0
                    drdtl("cr_amt") = 0
                    drdtl("db_amt") = 0
                    drdtl("chq_code") = 0
                    drdtl("cb_ent") = 0
                    drdtl("tik_un") = 0
                    dt_TranData_Table.Rows.Add(drdtl)


                    drdtl = dt_TranData_Table.NewRow()
                    drdtl("co_path") = Co_Path
                    drdtl("co_code") = Co_Code
                    drdtl("ent_no") = EntNo
                    drdtl("ent_date") = objAddress.T_BILL_DATE
                    drdtl("tr_type") = "SL"
                    drdtl("sr_no") = 3
                    drdtl("ncbill_no") = objAddress.T_NCBILL_NO
                    drdtl("tr_code") = 77

                    drdtl("ac_code") = objAddress.T_TR_CODE
                    drdtl("dr_amount") = cSt_Amt
                    drdtl("cr_amount") = 0.00

                    drdtl("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                    drdtl("remark_2") = ""
                    drdtl("sp_type") = "1SL"
                    drdtl("cbj") = "SL"
                    drdtl("pend") = ""

                    drdtl("bill_no") = objAddress.T_BILL_NO
                    drdtl("chq_sele") = 0
                    drdtl("cr_amt") = 0
                    drdtl("db_amt") = 0
                    drdtl("chq_code") = 0
                    drdtl("cb_ent") = 0
                    drdtl("tik_un") = 0
                    dt_TranData_Table.Rows.Add(drdtl)
                End If

                ' The SGST amount is posted as a pair with code 71 in rows 13 and 14. The CGST
                ' pair below sits inside this same check, so CGST rows are written only when the
                ' SGST amount is nonzero.
                If cAc_Amt <> 0 Then    ''SGST AMOUNT
                    drdtl = dt_TranData_Table.NewRow()
                    drdtl("co_path") = Co_Path
                    drdtl("co_code") = Co_Code
                    drdtl("ent_no") = EntNo
                    drdtl("ent_date") = objAddress.T_BILL_DATE
                    drdtl("tr_type") = "SL"
                    drdtl("sr_no") = 13
                    drdtl("ncbill_no") = objAddress.T_NCBILL_NO
                    drdtl("tr_code") = objAddress.T_TR_CODE

                    drdtl("ac_code") = 71
                    drdtl("dr_amount") = 0.00
                    drdtl("cr_amount") = cAc_Amt

                    drdtl("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                    drdtl("remark_2") = ""
                    drdtl("sp_type") = "1SL"
                    drdtl("cbj") = "SL"
                    drdtl("pend") = ""

                    drdtl("bill_no") = objAddress.T_BILL_NO
                    drdtl("chq_sele") = 0
                    drdtl("cr_amt") = 0
                    drdtl("db_amt") = 0
                    drdtl("chq_code") = 0
                    drdtl("cb_ent") = 0
                    drdtl("tik_un") = 0
                    dt_TranData_Table.Rows.Add(drdtl)

                    drdtl = dt_TranData_Table.NewRow()
                    drdtl("co_path") = Co_Path
                    drdtl("co_code") = Co_Code
                    drdtl("ent_no") = EntNo
                    drdtl("ent_date") = objAddress.T_BILL_DATE
                    drdtl("tr_type") = "SL"
                    drdtl("sr_no") = 14
                    drdtl("ncbill_no") = objAddress.T_NCBILL_NO
                    drdtl("tr_code") = 71

                    drdtl("ac_code") = objAddress.T_TR_CODE
                    drdtl("dr_amount") = cAc_Amt
                    drdtl("cr_amount") = 0.00

                    drdtl("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                    drdtl("remark_2") = ""
                    drdtl("sp_type") = "1SL"
                    drdtl("cbj") = "SL"
                    drdtl("pend") = ""

                    drdtl("bill_no") = objAddress.T_BILL_NO
                    drdtl("chq_sele") = 0
                    drdtl("cr_amt") = 0
                    drdtl("db_amt") = 0
                    drdtl("chq_code") = 0
                    drdtl("cb_ent") = 0
                    drdtl("tik_un") = 0
                    dt_TranData_Table.Rows.Add(drdtl)

                    ''CGST Amount
                    drdtl = dt_TranData_Table.NewRow()
                    drdtl("co_path") = Co_Path
                    drdtl("co_code") = Co_Code
                    drdtl("ent_no") = EntNo
                    drdtl("ent_date") = objAddress.T_BILL_DATE
                    drdtl("tr_type") = "SL"
                    drdtl("sr_no") = 15
                    drdtl("ncbill_no") = objAddress.T_NCBILL_NO

                    drdtl("tr_code") = objAddress.T_TR_CODE


                    drdtl("ac_code") = 74
                    drdtl("dr_amount") = 0.00
                    drdtl("cr_amount") = c77Amt
                    drdtl("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                    drdtl("remark_2") = ""
                    drdtl("sp_type") = "1SL"
                    drdtl("cbj") = "SL"
                    drdtl("pend") = ""

                    drdtl("bill_no") = objAddress.T_BILL_NO
                    drdtl("chq_sele") = 0
                    drdtl("cr_amt") = 0
                    drdtl("db_amt") = 0
                    drdtl("chq_code") = 0
                    drdtl("cb_ent") = 0
                    drdtl("tik_un") = 0
                    dt_TranData_Table.Rows.Add(drdtl)


                    drdtl = dt_TranData_Table.NewRow()
                    drdtl("co_path") = Co_Path
                    drdtl("co_code") = Co_Code
                    drdtl("ent_no") = EntNo
                    drdtl("ent_date") = objAddress.T_BILL_DATE
                    drdtl("tr_type") = "SL"
                    drdtl("sr_no") = 16
                    drdtl("ncbill_no") = objAddress.T_NCBILL_NO

                    drdtl("tr_code") = 74


                    drdtl("ac_code") = objAddress.T_TR_CODE
                    drdtl("dr_amount") = c77Amt
                    drdtl("cr_amount") = 0.00
                    drdtl("remark_1") = objAddress.T_AC_NAME.ToString.Trim & " BlNo." & objAddress.T_NCBILL_NO.ToString.Trim
                    drdtl("remark_2") = ""
                    drdtl("sp_type") = "1SL"
                    drdtl("cbj") = "SL"
                    drdtl("pend") = ""

                    drdtl("bill_no") = objAddress.T_BILL_NO
                    drdtl("chq_sele") = 0
                    drdtl("cr_amt") = 0
                    drdtl("db_amt") = 0
                    drdtl("chq_code") = 0
                    drdtl("cb_ent") = 0
                    drdtl("tik_un") = 0
                    dt_TranData_Table.Rows.Add(drdtl)
                End If

            Catch ex As Exception
                MsgBox(ex.Message)
                Return 0
            End Try
        End If

        Dim HasError As Boolean = False

        ' p_HasError is ByRef Object. VB copies the value back into this Boolean after the call,
        ' so a rollback inside makes this function return 0.
        SaveFinal_ROLL_ForSales(dt_Main_Table, dt_Detail_TableDTL, dt_TranData_Table, P_Dgv, DtAdj, EntNo, HasError, P_BookName, objAddress.T_NET_TOT)

        If HasError = False Then
            Return 1
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Inserts the prepared sales header, item and ledger tables in one transaction. It then marks
    ''' each referenced challan item as stock "C", and commits only if every step succeeds. The Open
    ''' and BeginTransaction calls are outside the Try, so a connection failure throws to the caller
    ''' and leaves p_HasError untouched. The P_Dgv, P_Tmp_Data_Table, P_EntNo, PP_BookName and
    ''' PP_Net_tot parameters are not read here.
    ''' </summary>
    Public Sub SaveFinal_ROLL_ForSales(ByVal P_Dt_Main_Table As Object, ByVal P_Dt_Detail_Table As Object, ByVal P_Dt_TranData_Table As Object, ByVal P_Dgv As Object,
                          ByVal P_Tmp_Data_Table As Object, ByVal P_EntNo As Object, ByRef p_HasError As Object, PP_BookName As Object, PP_Net_tot As Object)

        TableName = "T_SALES"
        TABLE_NAME_DTL = "T_SL_ITEM"

        Dim vcon As SqlConnection
        Dim connectionString As String =
            "Data Source=" + server + ";Initial Catalog=" + dbname + ";User ID=" + user + ";Password=" + pass _
    + ";Connect Timeout=30"
        vcon = New SqlConnection(connectionString)

        Dim sqlDa As New SqlDataAdapter
        Dim SqlCB As New SqlCommandBuilder
        Dim vTrans As SqlTransaction
        Dim vcmd As SqlCommand = vcon.CreateCommand()
        Dim sSql As String

        vcon.Open()
        vTrans = vcon.BeginTransaction()

        Try
            vcmd.Transaction = vTrans
            vcmd.CommandType = CommandType.Text

            ' Each adapter is built on vcmd, which carries vTrans. The command builder derives the
            ' INSERT from the SELECT's schema, so Update writes every Added row of the passed
            ' table.
            vcmd.CommandText = "select * from " & TableName & ""
            sqlDa = New SqlDataAdapter(vcmd)
            SqlCB = New SqlCommandBuilder(sqlDa)

            ' The header goes in first, then the items and then the ledger. Any failure after this
            ' point rolls back all of them together.
            sqlDa.Update(P_Dt_Main_Table)


            vcmd.CommandText = "select * from " & TABLE_NAME_DTL & ""
            sqlDa = New SqlDataAdapter(vcmd)
            SqlCB = New SqlCommandBuilder(sqlDa)

            ' A sale with no item rows has no detail table, and one with a zero net total no
            ' ledger table; those are left out.
            If P_Dt_Detail_Table IsNot Nothing Then sqlDa.Update(P_Dt_Detail_Table)

            vcmd.CommandType = CommandType.Text
            vcmd.CommandText = "select * from " & TABLE_TRAN_DATA & ""
            sqlDa = New SqlDataAdapter(vcmd)
            SqlCB = New SqlCommandBuilder(sqlDa)
            If P_Dt_TranData_Table IsNot Nothing Then sqlDa.Update(P_Dt_TranData_Table)


            ' The upper bound becomes -1 when there is no detail table, so the loop body never
            ' runs.
            For ik As Integer = 0 To If(P_Dt_Detail_Table Is Nothing, -1, P_Dt_Detail_Table.Rows.Count - 1)
                ' Only items that reference a challan entry change anything. The challan item with
                ' that ent_no and sr_no under the current Co_Path gets stock_cp 'C'.
                If Val(P_Dt_Detail_Table.Rows(ik).Item("xx_ent_no").ToString) <> 0 Then
                    sSql = "UPDATE I_SL_CH_IT set stock_cp='C' where CO_PATH = @co_path and ent_no=" & Val(P_Dt_Detail_Table.Rows(ik).Item("xx_ent_no").ToString) & " and sr_no= " & Val(P_Dt_Detail_Table.Rows(ik).Item("xx_sr_no").ToString)
                    vcmd.CommandText = sSql & ""
                    ' vcmd is reused for every row, so the previous @co_path parameter must be
                    ' cleared before it is added again.
                    vcmd.Parameters.Clear()
                    vcmd.Parameters.AddWithValue("@co_path", If(Co_Path, ""))
                    vcmd.ExecuteNonQuery()
                End If
            Next


            ' Commit happens only after all inserts and stock updates succeed. Otherwise the Catch
            ' undoes header, items, ledger and stock flags together.
            vTrans.Commit()

        Catch ex As Exception
            vTrans.Rollback()
            p_HasError = True

            MsgBox(ex.Message)
        Finally
            ' The connection is closed on both success and failure paths.
            If vcon IsNot Nothing Then vcon.Close()
            vcon = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Saves one sales challan. It builds an I_SL_CHALLAN header and one I_SL_CH_IT row per grid
    ''' row, then hands both to SaveFinal_ROLL in one transaction. It returns 1 on success and 0 on
    ''' any failure, and build-stage errors return before anything is written. Item rows start with
    ''' stock "P" and can later be switched to "C" by a sales save that references their entry and
    ''' serial numbers.
    ''' </summary>
    Public Function SaveData_ROLL_SlipEntry(objAddress As Obj_I_Sl_Challan, P_Dgv As DataGridView) As Integer
        Dim dt_Main_Table As DataTable = Nothing
        Dim Trcode As Integer = 0
        Dim nBILL_NO As String
        Dim bil_dt As String
        Dim sg_code As String
        Dim EntNo As Integer

        ' SaveFinal_ROLL reads these shared names to pick its target tables, so they must be set
        ' before that call.
        TableName = "I_SL_CHALLAN"
        TABLE_NAME_DTL = "I_SL_CH_IT"
        Try

            dt_Main_Table = QueryToDataTable("select * from " & TableName & " where 1 = 0")
            Dim drMain As DataRow

            drMain = dt_Main_Table.NewRow()
            Trcode = objAddress.T_TR_CODE
            ' The challan number and challan date, not the bill number and bill date, go onto
            ' every item row as NCCHLN_NO and BILL_DATE.
            nBILL_NO = objAddress.T_NCCHLN_NO
            bil_dt = objAddress.T_CHLN_DATE

            sg_code = objAddress.T_SGC

            drMain("CO_PATH") = Co_Path
            drMain("ENT_NO") = objAddress.T_ENT_NO
            drMain("TR_CODE") = objAddress.T_TR_CODE
            drMain("SRAL_NO") = objAddress.T_SRAL_NO
            drMain("NCBILL_NO") = objAddress.T_NCBILL_NO
            drMain("BILL_DATE") = objAddress.T_BILL_DATE
            drMain("NCCHLN_NO") = objAddress.T_NCCHLN_NO

            drMain("CHLN_DATE") = objAddress.T_CHLN_DATE


            drMain("ORD_NO") = objAddress.T_ORD_NO

            drMain("ORD_DATE") = objAddress.T_ORD_DATE

            drMain("LOT_NO") = objAddress.T_LOT_NO

            drMain("DL_CODE") = objAddress.T_DL_CODE

            drMain("AC_CODE") = objAddress.T_AC_CODE
            drMain("BR_CODE") = objAddress.T_BR_CODE
            drMain("TRNS_CODE") = objAddress.T_TRNS_CODE
            drMain("ST_CODE") = objAddress.T_ST_CODE
            drMain("TY_CODE") = objAddress.T_TY_CODE
            drMain("HASTE") = objAddress.T_HASTE
            drMain("TO_PCS") = objAddress.T_TO_PCS
            drMain("TO_QTY") = objAddress.T_TO_QTY
            drMain("TO_QTY1") = objAddress.T_TO_QTY1
            drMain("TO_KGS") = objAddress.T_TO_KGS
            drMain("SUB_TOT") = objAddress.T_SUB_TOT
            drMain("NET_TOT") = objAddress.T_NET_TOT
            drMain("ROUND_OFF") = objAddress.T_ROUND_OFF

            drMain("LR_NO") = objAddress.T_LR_NO

            drMain("LR_DATE") = objAddress.T_LR_DATE

            drMain("WEIGHT") = objAddress.T_WEIGHT
            drMain("FREIGHT") = objAddress.T_FREIGHT
            drMain("DUE_DAYS") = objAddress.T_DUE_DAYS
            drMain("DUE_DATE") = objAddress.T_DUE_DATE
            drMain("STATUS") = objAddress.T_STATUS
            drMain("REMARK_1") = objAddress.T_REMARK_1
            drMain("REMARK_2") = objAddress.T_REMARK_2

            drMain("PER_1") = objAddress.T_PER_1
            drMain("AMT_1") = objAddress.T_AMT_1
            drMain("PER_2") = objAddress.T_PER_2
            drMain("AMT_2") = objAddress.T_AMT_2
            drMain("PER_3") = objAddress.T_PER_3
            drMain("AMT_3") = objAddress.T_AMT_3
            drMain("PER_4") = objAddress.T_PER_4
            drMain("AMT_4") = objAddress.T_AMT_4
            drMain("PER_5") = objAddress.T_PER_5
            drMain("AMT_5") = objAddress.T_AMT_5
            drMain("PER_6") = objAddress.T_PER_6
            drMain("AMT_6") = objAddress.T_AMT_6


            drMain("AL_HEAD1") = objAddress.T_AL_HEAD1
            drMain("AL_HEAD2") = objAddress.T_AL_HEAD2
            drMain("SGC") = objAddress.T_SGC
            drMain("SEND_ENTNO") = objAddress.T_SEND_ENTNO
            drMain("T_ADD") = objAddress.T_T_ADD


            drMain("T_LESS") = objAddress.T_T_LESS
            drMain("PM_1") = objAddress.T_PM_1
            drMain("PM_2") = objAddress.T_PM_2
            drMain("PM_3") = objAddress.T_PM_3
            drMain("PM_4") = objAddress.T_PM_4
            drMain("PM_5") = objAddress.T_PM_5

            drMain("PM_6") = objAddress.T_PM_6

            drMain("CHLN_NO") = objAddress.T_CHLN_NO


            drMain("CCHLN_NO") = objAddress.T_CCHLN_NO


            ' The entry number is the highest ENT_NO in I_SL_CHALLAN for this Co_Path plus one. It
            ' replaces the ENT_NO written into the row above, and EntNo carries it to each item
            ' row.
            objAddress.T_ENT_NO = GetMaxID(TableName, "ENT_NO")
            drMain("ENT_NO") = objAddress.T_ENT_NO + 1

            EntNo = objAddress.T_ENT_NO + 1

            dt_Main_Table.Rows.Add(drMain)
        Catch ex As Exception
            MsgBox(ex.Message)
            Return 0
        End Try

        ''''''''Save item detail
        Dim objAddressDTL As Obj_I_Sl_Ch_It = New Obj_I_Sl_Ch_It()
        Dim dt_Detail_TableDTL As DataTable = Nothing
        Dim drDTL As DataRow

        Try
            ' As in the sales save, the last grid row is skipped and the empty detail table is
            ' fetched on the first pass only.
            For i As Integer = 0 To P_Dgv.Rows.Count - 2 Step 1
                If i = 0 Then
                    dt_Detail_TableDTL = QueryToDataTable("select * from " & TABLE_NAME_DTL & " where 1 = 0")
                End If
                drDTL = dt_Detail_TableDTL.NewRow()
                drDTL("CO_PATH") = Co_Path
                drDTL("tr_type") = "SL"

                drDTL("ENT_NO") = EntNo
                drDTL("SR_NO") = i + 1
                drDTL("AUTO_NO") = 0
                drDTL("TR_CODE") = Trcode

                drDTL("SGC") = sg_code.ToString
                drDTL("NCCHLN_NO") = nBILL_NO

                drDTL("BILL_DATE") = bil_dt
                ' The item code is stored as the raw cell value, without Val.
                drDTL("ITEM_CODE") = P_Dgv("col_item_cd", i).Value
                ' Descriptions, folds, cuts, kilograms, discounts and VAT are stored as blanks or
                ' zeros. Only item, pieces, quantities, rate, amount and unit come from the grid.
                drDTL("IT_DISC1") = ""
                drDTL("IT_DISC2") = ""
                drDTL("IT_DISC3") = ""
                drDTL("IT_DISC4") = ""
                drDTL("IT_DISC5") = ""
                drDTL("IT_FLD") = 0
                drDTL("IT_CUT") = 0
                drDTL("IT_PCS") = Val(P_Dgv("col_pcs", i).Value)
                drDTL("IT_QTY") = Val(P_Dgv("col_qty", i).Value)

                drDTL("IT_QTY1") = Val(P_Dgv("col_qty1", i).Value)
                drDTL("IT_KGS") = 0
                drDTL("IT_MRP") = 0.00
                drDTL("IT_RATE") = Val(P_Dgv("col_rate", i).Value)
                drDTL("IT_AMOUNT") = Val(P_Dgv("col_amt", i).Value)
                drDTL("UNIT_CODE") = Val(P_Dgv("col_unit_cd", i).Value)


                drDTL("DISC_PER1") = 0
                drDTL("DISC_AMT1") = 0
                drDTL("DISC_PER2") = 0
                drDTL("DISC_AMT2") = 0
                drDTL("DISC_PER3") = 0
                drDTL("DISC_AMT3") = 0.00

                drDTL("VAT_PER1") = 0
                drDTL("VAT_AMT1") = 0
                drDTL("VAT_PER2") = 0
                drDTL("VAT_AMT2") = 0

                drDTL("IT_DISC6") = ""

                ' The challan link fields are zero. STOCK_CP "P" marks the item as open until a
                ' sales save flips it.
                drDTL("XX_ENTNO") = 0
                drDTL("XX_ENT_SRNO") = 0
                drDTL("STOCK_CP") = "P"


                dt_Detail_TableDTL.Rows.Add(drDTL)

            Next
        Catch ex As Exception
            MsgBox(ex.Message)
            Return 0
        End Try


        Dim HasError As Boolean = False

        SaveFinal_ROLL(dt_Main_Table, dt_Detail_TableDTL, P_Dgv, EntNo, HasError)
        If HasError = False Then
            Return 1
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Inserts a header table and then a detail table into the tables named by the shared TableName
    ''' and TABLE_NAME_DTL, on one connection and one transaction. It commits both or rolls both
    ''' back, shows the error and sets p_HasError. Opening the connection is outside the Try, so a
    ''' connection failure throws to the caller.
    ''' </summary>
    Public Sub SaveFinal_ROLL(ByVal P_Dt_Main_Table As Object, ByVal P_Dt_Detail_Table As Object,
                          ByVal P_Dgv As Object, ByVal P_EntNo As Object, ByRef p_HasError As Object)

        Dim vcon As SqlConnection
        Dim connectionString As String =
            "Data Source=" + server + ";Initial Catalog=" + dbname + ";User ID=" + user + ";Password=" + pass _
    + ";Connect Timeout=30"
        vcon = New SqlConnection(connectionString)

        Dim sqlDa As New SqlDataAdapter
        Dim SqlCB As New SqlCommandBuilder
        Dim vTrans As SqlTransaction
        Dim vcmd As SqlCommand = vcon.CreateCommand()
        vcon.Open()
        vTrans = vcon.BeginTransaction()
        Try
            vcmd.Transaction = vTrans
            vcmd.CommandType = CommandType.Text

            vcmd.CommandText = "select * from " & TableName & ""
            sqlDa = New SqlDataAdapter(vcmd)
            SqlCB = New SqlCommandBuilder(sqlDa)
            sqlDa.Update(P_Dt_Main_Table)

            vcmd.CommandText = "select * from " & TABLE_NAME_DTL & ""
            sqlDa = New SqlDataAdapter(vcmd)
            SqlCB = New SqlCommandBuilder(sqlDa)
            ' Unlike the sales routine, the detail table is passed to Update without a Nothing
            ' check.
            sqlDa.Update(P_Dt_Detail_Table)


            vTrans.Commit()
        Catch ex As Exception
            vTrans.Rollback()
            p_HasError = True
            MsgBox(ex.Message)
        Finally
            If vcon IsNot Nothing Then vcon.Close()
            vcon = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Returns the largest value of primaryKeyField among rows with the current Co_Path, or 0 when
    ''' there are none. For example, ENT_NO values 4, 7 and 9 give 9. A Nothing Co_Path is sent as
    ''' an empty string. The table and field names are concatenated into the SQL text, so they must
    ''' be valid identifiers.
    ''' </summary>
    Public Function GetMaxID(tableName As String, primaryKeyField As String) As Integer
        Dim connectionString As String =
           "Data Source=" + server + ";Initial Catalog=" + dbname + ";User ID=" + user + ";Password=" + pass _
   + ";Connect Timeout=30"

        Using con As New SqlConnection(connectionString)
            Using cmd As New SqlCommand("select max(" & primaryKeyField & ") from " & tableName & " where co_path = @co_path", con)
                cmd.Parameters.AddWithValue("@co_path", If(Co_Path, ""))
                con.Open()
                Using dr As SqlDataReader = cmd.ExecuteReader()
                    Dim Data As Integer = 0
                    If dr.Read = True Then
                        ' MAX over no rows returns NULL, whose ToString is empty, so the first
                        ' entry for a company starts from 0.
                        If dr(0).ToString = String.Empty Then
                            Data = 0
                        Else
                            Data = Convert.ToInt32(dr.GetValue(0))
                        End If
                    End If
                    Return Data
                End Using
            End Using
        End Using

    End Function
    ''' <summary>
    ''' VB strings have no backslash escapes, so each pattern such as "\n" is the literal
    ''' backslash-letter pair. Those pairs are removed first, then any remaining backslashes, then
    ''' every occurrence of the text "null", and finally the result is trimmed. For example, "a\nb
    ''' null" becomes "ab". Removing single backslashes first would stop the pair removals from
    ''' matching. A Nothing argument throws.
    ''' </summary>
    Public Function rEsc(ByVal obj As Object) As String
        Return obj.ToString.Replace("\'", "").Replace("\0", "").Replace("\a", "").Replace("\b", "").Replace("\f", "").Replace("\n",
                                                                                                                                               "").Replace("\r", "").Replace("\t", "").Replace("\v", "").Replace("\", "").Replace("null", "").Trim


    End Function
    ''' <summary>
    ''' Appends a space, a line feed and the text to allError. After writeError("A") and
    ''' writeError("B") it holds " ", LF, "A", " ", LF, "B".
    ''' </summary>
    Public Sub writeError(val As String)
        Try
            Dim js As String = " " & vbLf & val
            allError += js
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Builds allSucess the same way writeError builds allError.
    ''' </summary>
    Public Sub writeSucessMsg(val As String)
        Try
            Dim js As String = " " & vbLf & val
            allSucess += js
        Catch ex As Exception
        End Try
    End Sub

End Module
