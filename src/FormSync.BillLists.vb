' Builds compact JSON strings from result DataTables and, when the year selector changes, points
' the shared Main_Module folder at that year's data. Each region pairs two methods. The first
' selects the rows for one key and copies them by column position into detail objects. The second
' walks the table in order and opens a header each time the key differs from the previous row,
' then asks the first method for every row with that key. Rows must therefore arrive grouped by
' key, and a key that reappears later yields a second header with the same rows.
Imports System.IO
Imports System.Net.Mail
Imports Newtonsoft.Json
Imports System.Net.NetworkInformation

Partial Public Class FormSync
    Inherits System.Windows.Forms.Form

#Region "SyncFILE1:BLS - BillWise"
    ''' <summary>
    ''' Returns one BLS_BillDetail per row whose PARTY matches. Columns are read by ordinal, so the
    ''' query behind dt must keep this exact order: column 0 feeds R1, 1 feeds HST, 2 feeds ACD, and
    ''' columns 4 to 37 feed the bill fields, while column 3 is never read.
    ''' </summary>
    Function BLS_GetBilllists(PARTY As String, dt As DataTable) As List(Of BLS_BillDetail)
        Dim objlist = New List(Of BLS_BillDetail)
        ' Doubling each single quote keeps a party such as A'B from ending the filter literal
        ' early, since it becomes 'A''B'. Select returns an empty array when nothing matches, so
        ' the list comes back empty.
        Dim foundRows() = dt.Select("PARTY = '" & PARTY.Replace("'", "''") & "'")
        For Each row In foundRows
            ' Convert.ToInt32 throws on a DBNull or non-numeric ENT, which aborts the whole
            ' conversion. Convert.ToString turns DBNull into an empty string. Date columns are
            ' written as yyyy-MM-dd, so 5 April 2024 becomes 2024-04-05.
            objlist.Add(New BLS_BillDetail() With {
                .ENT = Convert.ToInt32(row(4)),
                .YR = Convert.ToString(row(5)),
                    .COP = row(6).ToString.Trim,
                .FRM = row(7).ToString.Trim,
                .ACD = Convert.ToString(row(2)),
                .DT = Format(row(8), "yyyy-MM-dd"),
                .BLL = row(9).ToString.Trim,
                .TPS = Convert.ToString(row(10)),
                            .TQ = Convert.ToString(row(11)),
                            .TAA = Convert.ToString(row(12)),
                            .SGA = Convert.ToString(row(13)),
                            .CGA = Convert.ToString(row(14)),
                            .IGA = Convert.ToString(row(15)),
                            .TA = Convert.ToString(row(16)),
                            .NA = Convert.ToString(row(17)),
                            .BCD = Convert.ToString(row(18)),
                            .DLV = Convert.ToString(row(19)),
                            .FLDA = Convert.ToString(row(20)),
                            .DCR = Convert.ToString(row(21)),
                            .DCA = Convert.ToString(row(22)),
                            .LSR = Convert.ToString(row(23)),
                            .LSA = Convert.ToString(row(24)),
                            .TAD = Convert.ToString(row(25)),
                            .TXA = Convert.ToString(row(26)),
                            .IGSR = Convert.ToString(row(27)),
                            .IGSA = Convert.ToString(row(28)),
                            .CGSR = Convert.ToString(row(29)),
                            .CGSA = Convert.ToString(row(30)),
                            .SGSR = Convert.ToString(row(31)),
                            .SGSA = Convert.ToString(row(32)),
                            .LRN = Convert.ToString(row(33)),
                            .LRD = Format(row(34), "yyyy-MM-dd"),
                            .TRNS = Convert.ToString(row(35)),
                            .TRC = Convert.ToString(row(36)),
                            .HST = Convert.ToString(row(1)),
                            .MON = Convert.ToString(row(37)),
                            .R1 = Convert.ToString(row(0))
        })
        Next
        Return objlist
    End Function

    ''' <summary>
    ''' Emits one BLS header per run of equal PARTY values. Each header carries the trimmed party
    ''' name and every bill BLS_GetBilllists finds for that party anywhere in the table. The list is
    ''' serialized with Formatting.None, so there is no indentation.
    ''' </summary>
    Public Function BLS_DataTableToJSONWithStringBuilder(table As DataTable) As String
        Dim objlist = New List(Of BLS)
        ' Holds the PARTY of the most recent header, so the loop can tell when a new run begins.
        Dim CategoryID As String = Nothing
        For i As Integer = 0 To table.Rows.Count - 1 Step 1
            ' The comparison uses the raw, untrimmed value. Rows with parties A, A, B, A give
            ' three headers, and the first and third both list all three A rows.
            If Not table.Rows(i)("PARTY") = CategoryID Then
                Dim BillsAdd As New BLS With {
                                    .PARTY = table.Rows(i)("PARTY").ToString.Trim,
                                .billDetails = BLS_GetBilllists(table.Rows(i)("PARTY"), table)
                             }
                ' Updated only when a header is created, so the remaining rows of the same run are
                ' skipped; their bills were already gathered by the Select for that header.
                CategoryID = table.Rows(i)("PARTY")
                objlist.Add(BillsAdd)
            End If
        Next
        ' An empty table produces the JSON text [].
        Return JsonConvert.SerializeObject(objlist, Formatting.None)
    End Function
#End Region

#Region "SyncFILE2:PDET - BillWise"
    ''' <summary>
    ''' Collects the line items of one bill by matching ENT, TRC and COP together. ENT_NO is written
    ''' into the filter as a quoted literal.
    ''' </summary>
    Function PDET_GetBilllists(ENT_NO As Integer, CO_PATH As String, TR_CODE As String, dt As DataTable) As List(Of PDET_BillDetail)
        Dim objlist = New List(Of PDET_BillDetail)
        ' Quote doubling is applied to the two text keys only; ENT_NO is an Integer, so its text
        ' cannot contain a quote.
        Dim foundRows() = dt.Select("ENT = '" & ENT_NO.ToString() & "' AND  TRC = '" & Replace(TR_CODE, "'", "''") & "' AND COP = '" & Replace(CO_PATH, "'", "''") & "'")
        For Each row In foundRows
            ' Columns 4 to 14 map to the item fields. SR goes through Convert.ToInt32 and fails on
            ' an empty or non-numeric value, while PCS is trimmed and the rest are copied as
            ' strings.
            objlist.Add(New PDET_BillDetail() With {
                            .SR = Convert.ToInt32(row(4)),
                            .DES = Convert.ToString(row(5)),
                            .IT = Convert.ToString(row(6)),
                            .RET = Convert.ToString(row(7)),
                            .MTS = Convert.ToString(row(8)),
                            .CUT = Convert.ToString(row(9)),
                            .PCS = row(10).ToString.Trim,
                            .FLD = row(11).ToString,
                            .HSN = Convert.ToString(row(12)),
                            .NMT = Convert.ToString(row(13)),
                            .AMT = Convert.ToString(row(14))
                            })
        Next
        Return objlist
    End Function

    ''' <summary>
    ''' Produces one PDET header per bill. Two bills under the same COP give two entries, each with
    ''' its own item list.
    ''' </summary>
    Public Function PDET_DataTableToJSONWithStringBuilder(table As DataTable) As String
        Dim objlist = New List(Of PDET)
        Dim CategoryID As String = Nothing
        For i As Integer = 0 To table.Rows.Count - 1 Step 1
            ' A group starts whenever ENT, TRC or COP changes from the previous row. BLL and YR for
            ' the header are taken from the first row of that run.
            Dim bill As String = table.Rows(i)("ENT") & "|" & table.Rows(i)("TRC") & "|" & table.Rows(i)("COP")
            ' The pipe separators keep keys apart. ENT 1 with TRC 23 gives 1|23|…, while ENT 12
            ' with TRC 3 gives 12|3|…; without the pipes both would read 123.
            If Not bill = CategoryID Then
                Dim BillsAdd As New PDET With {
                                    .ENT = table.Rows(i)("ENT").ToString.Trim,
                                .COP = table.Rows(i)("COP").ToString.Trim,
                                .BLL = table.Rows(i)("BLL").ToString.Trim,
                                .YR = table.Rows(i)("YR").ToString.Trim,
                                .TRC = table.Rows(i)("TRC").ToString.Trim,
                                .billDetails = PDET_GetBilllists(table.Rows(i)("ENT"), table.Rows(i)("COP"), table.Rows(i)("TRC"), table)
                             }
                ' The whole composite key is remembered, not just ENT, so a change in any one of
                ' its three parts starts a new header.
                CategoryID = bill
                objlist.Add(BillsAdd)
            End If
        Next
        Return JsonConvert.SerializeObject(objlist, Formatting.None)
    End Function
#End Region

#Region "SyncFILE3:[P]BLS - BillWise"
    ''' <summary>
    ''' Groups by PARTY like BLS, but with a different column layout. Column 0 is ACD, column 1 is
    ''' not read, ENT starts at column 2, and the last column read is 34. TCA sits where BLS has TA,
    ''' and there is no HST, MON or R1.
    ''' </summary>
    Function PBLS_GetBilllists(PARTY As String, dt As DataTable) As List(Of PBLS_BillDetail)
        Dim objlist = New List(Of PBLS_BillDetail)
        ' Uses the same quote doubling as the other party filters, so an apostrophe in a party
        ' name still matches.
        Dim foundRows() = dt.Select("PARTY = '" & PARTY.Replace("'", "''") & "'")
        For Each row In foundRows
            objlist.Add(New PBLS_BillDetail() With {
                             .ENT = Convert.ToInt32(row(2)),
                             .YR = Convert.ToString(row(3)),
                                .COP = row(4).ToString.Trim,
                             .FRM = row(5).ToString.Trim,
                             .ACD = Convert.ToString(row(0)),
                             .DT = Format(row(6), "yyyy-MM-dd"),
                             .BLL = row(7).ToString.Trim,
                             .TPS = Convert.ToString(row(8)),
                             .TQ = Convert.ToString(row(9)),
                             .TAA = Convert.ToString(row(10)),
                            .SGA = Convert.ToString(row(11)),
                            .CGA = Convert.ToString(row(12)),
                            .IGA = Convert.ToString(row(13)),
                            .TCA = Convert.ToString(row(14)),
                            .NA = Convert.ToString(row(15)),
                            .BCD = Convert.ToString(row(16)),
                            .DLV = Convert.ToString(row(17)),
                            .FLDA = Convert.ToString(row(18)),
                            .DCR = Convert.ToString(row(19)),
                            .DCA = Convert.ToString(row(20)),
                            .LSR = Convert.ToString(row(21)),
                            .LSA = Convert.ToString(row(22)),
                            .TAD = Convert.ToString(row(23)),
                            .TXA = Convert.ToString(row(24)),
                            .IGSR = Convert.ToString(row(25)),
                            .IGSA = Convert.ToString(row(26)),
                            .CGSR = Convert.ToString(row(27)),
                            .CGSA = Convert.ToString(row(28)),
                            .SGSR = Convert.ToString(row(29)),
                            .SGSA = Convert.ToString(row(30)),
                            .LRN = Convert.ToString(row(31)),
                            .LRD = Format(row(32), "yyyy-MM-dd"),
                            .TRNS = Convert.ToString(row(33)),
                            .TRC = Convert.ToString(row(34))
                            })
        Next
        Return objlist
    End Function

    ''' <summary>
    ''' Uses the same run detection as BLS: each change of PARTY between consecutive rows opens a
    ''' PBLS header, so one header per party needs the table sorted by PARTY.
    ''' </summary>
    Public Function PBLS_DataTableToJSONWithStringBuilder(table As DataTable) As String
        Dim objlist = New List(Of PBLS)
        Dim CategoryID As String = Nothing
        For i As Integer = 0 To table.Rows.Count - 1 Step 1
            If Not table.Rows(i)("PARTY") = CategoryID Then
                Dim BillsAdd As New PBLS With {
                                    .PARTY = table.Rows(i)("PARTY").ToString.Trim,
                                .billDetails = PBLS_GetBilllists(table.Rows(i)("PARTY"), table)
                             }
                CategoryID = table.Rows(i)("PARTY")
                objlist.Add(BillsAdd)
            End If
        Next
        Return JsonConvert.SerializeObject(objlist, Formatting.None)
    End Function
#End Region

#Region "SyncFILE4:[P]Yent - BillWise"
    ''' <summary>
    ''' Reads the PYENT layout, where ENT and YR come first, column 2 is skipped, and COP sits at
    ''' column 5 after BK and BRK. ENT is the only field converted to Int32.
    ''' </summary>
    Function PYEN_GetBilllists(PARTY As String, dt As DataTable) As List(Of PYENT_BillDetail)
        Dim objlist = New List(Of PYENT_BillDetail)
        Dim foundRows() = dt.Select("PARTY = '" & PARTY.Replace("'", "''") & "'")
        For Each row In foundRows
            objlist.Add(New PYENT_BillDetail() With {
                                        .ENT = Convert.ToInt32(row(0)),
                                        .YR = Convert.ToString(row(1)),
                                        .COP = row(5).ToString.Trim,
                                        .BK = row(3).ToString.Trim,
                                        .BRK = Convert.ToString(row(4)),
                                        .DT = Format(row(6), "yyyy-MM-dd"),
                                        .BLL = row(7).ToString.Trim,
                                         .TYP = Convert.ToString(row(8)),
                    .CQR = Convert.ToString(row(9)),
                    .AMT = Convert.ToString(row(10)),
                    .TYP1 = Convert.ToString(row(11)),
                    .R1 = Convert.ToString(row(12)),
                    .R2 = Convert.ToString(row(13)),
                    .CHQ = Convert.ToString(row(14)),
                    .CQD = Convert.ToString(row(15)),
                    .PBNK = Convert.ToString(row(16))
                    })
        Next
        Return objlist
    End Function

    ''' <summary>
    ''' Emits one PYENT header per run of PARTY, passing the untrimmed party value to
    ''' PYEN_GetBilllists so the filter matches the stored text exactly.
    ''' </summary>
    Public Function PYENT_DataTableToJSONWithStringBuilder(table As DataTable) As String
        Dim objlist = New List(Of PYENT)
        Dim CategoryID As String = Nothing
        For i As Integer = 0 To table.Rows.Count - 1 Step 1
            If Not table.Rows(i)("PARTY") = CategoryID Then
                Dim BillsAdd As New PYENT With {
                                    .PARTY = table.Rows(i)("PARTY").ToString.Trim,
                                .billDetails = PYEN_GetBilllists(table.Rows(i)("PARTY"), table)
                             }
                CategoryID = table.Rows(i)("PARTY")
                objlist.Add(BillsAdd)
            End If
        Next
        Return JsonConvert.SerializeObject(objlist, Formatting.None)
    End Function
#End Region

#Region "SyncFILE5:SLoD - BillWise"
    ''' <summary>
    ''' These sales order rows are filtered on the PRTY column, not PARTY, and on the order's ENT and COP.
    ''' </summary>
    Function SLOD_GetBilllists(PARTY As String, ENT_NO As Integer, CO_PATH As String, dt As DataTable) As List(Of SLOD_BillDetail)
        Dim objlist = New List(Of SLOD_BillDetail)
        ' Every part of the key must match. A party with two orders under the same COP therefore
        ' gets two separate lists, one per ENT.
        Dim foundRows() = dt.Select("PRTY = '" & PARTY.Replace("'", "''") & "' AND ENT = '" & ENT_NO.ToString() & "' AND COP = '" & Replace(CO_PATH, "'", "''") & "'")
        For Each row In foundRows
            ' Reads columns 3, 4 and 8 to 16 and skips columns 5 to 7. SR must convert to Int32 or
            ' the whole conversion stops.
            objlist.Add(New SLOD_BillDetail() With {
            .SR = Convert.ToInt32(row(3)),
            .IT = Convert.ToString(row(4)),
            .ITD1 = row(8).ToString.Trim,
            .ITD2 = row(9).ToString.Trim,
            .PCS = Convert.ToString(row(10)),
            .QTY = Convert.ToString(row(11)),
            .RATE = row(12).ToString.Trim,
            .ITAMT = Convert.ToString(row(13)),
            .STCP = Convert.ToString(row(14)),
            .BPCS = Convert.ToString(row(15)),
            .BQTY = Convert.ToString(row(16))
            })
        Next
        Return objlist
    End Function

    ''' <summary>
    ''' Tracks the full PRTY, ENT and COP key, so a party with several orders produces several SLOD
    ''' entries.
    ''' </summary>
    Public Function SLOD_DataTableToJSONWithStringBuilder(table As DataTable) As String
        Dim objlist = New List(Of SLOD)
        Dim CategoryID As String = Nothing
        For i As Integer = 0 To table.Rows.Count - 1 Step 1
            ' Each order (ENT and COP) of a party gets its own header, from the first row of that
            ' order, with that order's detail rows.
            Dim order As String = table.Rows(i)("PRTY") & "|" & table.Rows(i)("ENT") & "|" & table.Rows(i)("COP")
            If Not order = CategoryID Then
                ' Header dates use dd/MM/yyyy, unlike the yyyy-MM-dd used in the detail rows
                ' elsewhere, so 5 April 2024 becomes 05/04/2024. A DBNull DT is checked first and
                ' becomes an empty string.
                Dim salesAdd As New SLOD With {.ENT = table.Rows(i)("ENT").ToString.Trim,
                                    .COP = table.Rows(i)("COP").ToString.Trim,
                                    .DT = If(IsDBNull(table.Rows(i)("DT")), "", Format(table.Rows(i)("DT"), "dd/MM/yyyy")),
                                    .BLL = table.Rows(i)("BLL").ToString.Trim,
                                    .PRTY = table.Rows(i)("PRTY").ToString.Trim,
                                    .BRK = table.Rows(i)("BRK").ToString.Trim,
                                .billDetails = SLOD_GetBilllists(table.Rows(i)("PRTY"), table.Rows(i)("ENT"), table.Rows(i)("COP"), table)
                             }
                CategoryID = order
                objlist.Add(salesAdd)
            End If
        Next
        Return JsonConvert.SerializeObject(objlist, Formatting.None)
    End Function
#End Region

#Region "SyncFile6: SLFN -PartyWise"
    ''' <summary>
    ''' The parameter holds an item name and is matched against ITEM_NAME. Columns 4 to 13, 14 to 23
    ''' and 24 to 33 fill three parallel groups of ten fields, column 3 is not read, and FRM must
    ''' convert to Int32.
    ''' </summary>
    Function SLFN_GetBilllists(PARTY As String, dt As DataTable) As List(Of IT_Detail)
        Dim objlist = New List(Of IT_Detail)
        Dim foundRows() = dt.Select("ITEM_NAME = '" & PARTY.Replace("'", "''") & "'")
        For Each row In foundRows
            objlist.Add(New IT_Detail() With {
            .FRM = Convert.ToInt32(row(0)),
            .COP = Convert.ToString(row(1)),
            .ITC = Convert.ToString(row(2)),
            .OPQ = row(4).ToString.Trim,
            .RFQ = Convert.ToString(row(5)),
            .PRQ = Convert.ToString(row(6)),
            .PUQ = row(7).ToString.Trim,
            .SLQ = Convert.ToString(row(8)),
            .SLRQ = Convert.ToString(row(9)),
            .PURQ = Convert.ToString(row(10)),
            .JISQ = Convert.ToString(row(11)),
            .JREQ = Convert.ToString(row(12)),
            .CLQ = Convert.ToString(row(13)),
            .OPP = row(14).ToString.Trim,
            .RFP = Convert.ToString(row(15)),
            .PRP = Convert.ToString(row(16)),
            .PUP = row(17).ToString.Trim,
            .SLP = Convert.ToString(row(18)),
            .SLRP = Convert.ToString(row(19)),
            .PURP = Convert.ToString(row(20)),
            .JISP = Convert.ToString(row(21)),
            .JREP = Convert.ToString(row(22)),
            .CLP = Convert.ToString(row(23)),
            .OPK = row(24).ToString.Trim,
            .RFK = Convert.ToString(row(25)),
            .PRK = Convert.ToString(row(26)),
            .PUK = row(27).ToString.Trim,
            .SLK = Convert.ToString(row(28)),
            .SLRK = Convert.ToString(row(29)),
            .PURK = Convert.ToString(row(30)),
            .JISK = Convert.ToString(row(31)),
            .JREK = Convert.ToString(row(32)),
            .CLK = Convert.ToString(row(33))
            })
        Next
        Return objlist
    End Function

    ''' <summary>
    ''' Groups by item rather than by party, emitting one Stock_finish per run of ITEM_NAME with the
    ''' trimmed name as ITEM.
    ''' </summary>
    Public Function SLFN_DataTableToJSONWithStringBuilder(table As DataTable) As String
        Dim objlist = New List(Of Stock_finish)
        Dim CategoryID As String = Nothing
        For i As Integer = 0 To table.Rows.Count - 1 Step 1
            ' Only consecutive rows are compared, so the table needs to be ordered by ITEM_NAME to
            ' give one entry per item.
            If Not table.Rows(i)("ITEM_NAME") = CategoryID Then
                Dim fiAdd As New Stock_finish With {
                                    .ITEM = table.Rows(i)("ITEM_NAME").ToString.Trim,
                                .billDetails = SLFN_GetBilllists(table.Rows(i)("ITEM_NAME"), table)
            }
                CategoryID = table.Rows(i)("ITEM_NAME")
                objlist.Add(fiAdd)
            End If
        Next
            Return JsonConvert.SerializeObject(objlist, Formatting.None)
    End Function
#End Region

    ''' <summary>
    ''' Switches the working year. Recent selects Main_Module.ccc_from_year, and any other item
    ''' selects ccc_last_year; both branches then do the same folder and caption work.
    ''' </summary>
    Private Sub cmb_final_year_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_final_year.SelectedIndexChanged
        Dim fromYear, toYear As String
        If cmb_final_year.SelectedItem = "Recent" Then
            ' Creates StartupPath/ApplicationData/year/Json if it is missing; CreateDirectory also
            ' creates any missing parent folders. Forward slashes here and backslashes below
            ' resolve to the same folder on Windows.
            If Not Directory.Exists(Application.StartupPath & "/ApplicationData/" & Main_Module.ccc_from_year & "/Json/") Then
                Directory.CreateDirectory(Application.StartupPath & "/ApplicationData/" & Main_Module.ccc_from_year & "/Json/")
            End If
            ' Main_Folder_Location is shared through Main_Module, so code that reads it afterwards
            ' works in this year's folder. It ends with a separator, so a file name can be
            ' appended directly.
            Main_Module.Main_Folder_Location = Application.StartupPath & "\ApplicationData\" & Main_Module.ccc_from_year & "\Json\"
            ' Drops the first two characters, so a year of 2023 gives 23.
            fromYear = Main_Module.ccc_from_year.Substring(2)
            ' CDbl turns 23 into a number and adds 1, and the result 24 is stored back into the
            ' String as 24. A non-numeric remainder makes CDbl throw.
            toYear = CDbl(Main_Module.ccc_from_year.Substring(2)) + 1
        Else
            If Not Directory.Exists(Application.StartupPath & "/ApplicationData/" & Main_Module.ccc_last_year & "/Json/") Then
                Directory.CreateDirectory(Application.StartupPath & "/ApplicationData/" & Main_Module.ccc_last_year & "/Json/")
            End If
            Main_Module.Main_Folder_Location = Application.StartupPath & "\ApplicationData\" & Main_Module.ccc_last_year & "\Json\"
            fromYear = Main_Module.ccc_last_year.Substring(2)
            toYear = CDbl(Main_Module.ccc_last_year.Substring(2)) + 1
        End If
        ' For 2023 this produces 2324, the text shown on the label.
        Dim yearText As String = fromYear & toYear
        ' deserializedAssistDetails must already be loaded before this event fires; if it is
        ' Nothing, reading mono throws.
        Label1.Text = "Gstin : " & Main_Module.Gstin & vbCrLf & "MoNo : " & Main_Module.deserializedAssistDetails.mono.ToString() & vbCrLf & "Year : " & yearText
        ' The caption repeats the company name and Gstin in upper case, together with the selected
        ' year text.
        Me.Text = Main_Module.CompName.ToUpper() & " - " & Main_Module.Gstin.ToUpper() & " - ONLINE SYNC DATA FOR " & cmb_final_year.Text.ToUpper() & " YEAR DATA "
        ' Records the chosen item in Main_Module so later code can see which year is in use.
        Main_Module.SelectedComboboxValue = cmb_final_year.SelectedItem
    End Sub

End Class
