' Turns flat query results into grouped JSON payloads for jobwork, mill, outstanding,
' purchase-outstanding, ledger, item-ledger and entry-detail data. Each
' *_DataTableToJSONWithStringBuilder function walks the table's rows, builds a parent object when
' the grouping key changes, and fills its billDetails by calling the matching *_GetBilllists. That
' lookup re-filters the whole table with DataTable.Select on the key and maps each matching row to
' a detail object by column ordinal. The parent list is serialized with Json.NET as compact JSON.
' The ordinals are tied to the column order of the source table, so reordering its columns
' silently shifts fields.
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.OleDb
Imports Newtonsoft.Json
Partial Public Class FormSync
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns every row whose PARTY equals the given text exactly, each mapped to a
    ''' JOBWORK_BillDetail; no match yields an empty list. Ordinal 2 must be convertible to Int32,
    ''' and columns 0, 1 and 3 are not read. A Nothing PARTY throws at Replace before any filtering
    ''' happens.
    ''' </summary>
    Public Function J_GetBilllists(ByVal PARTY As String, ByVal dt As DataTable) As List(Of JOBWORK_BillDetail)
        Dim billDetails As List(Of JOBWORK_BillDetail) = New List(Of JOBWORK_BillDetail)

        ' Doubling single quotes keeps the value a valid literal in the filter expression, so
        ' O'Neil becomes PARTY = 'O''Neil'.
        Dim foundRows = dt.Select("PARTY = '" & PARTY.Replace("'", "''") & "'")
        For Each row As DataRow In foundRows
            billDetails.Add(New JOBWORK_BillDetail With {
                .ENT = Convert.ToInt32(row(2)),
                .CH = Convert.ToString(row(4)),
                .IT = Convert.ToString(row(5)),
                .DT = Format(row(6), "yyyy-MM-dd"),
                .IP = Convert.ToString(row(7)),
                .COP = row(8).ToString.Trim,
                .YR = Convert.ToString(row(9)),
                .IQ = Convert.ToString(row(10)),
                .SR = Convert.ToString(row(11)),
                .JRT = Convert.ToString(row(12)),
                .IC = Convert.ToString(row(13)),
                .BLL = Convert.ToString(row(14)),
                .BDT = Convert.ToString(row(15)),
                .BCD = Convert.ToString(row(16)),
                .TRC = Convert.ToString(row(17)),
                .RP = Convert.ToString(row(18)),
                .SHP = Convert.ToString(row(19)),
                .CNP = Convert.ToString(row(20)),
                .PLP = Convert.ToString(row(21)),
                .BP = Convert.ToString(row(22)),
                .BA = Convert.ToString(row(23))
                })
        Next
        Return billDetails
    End Function
    ''' <summary>
    ''' res_PARTY holds the key of the previous row, and a new parent is created only when the
    ''' current row's key differs from it. The table is expected to be ordered by PARTY.
    ''' </summary>
    Function JOBWORK_DataTableToJSONWithStringBuilder(ByVal table As DataTable) As String
        Dim List As List(Of JOBWORK) = New List(Of JOBWORK)
        Dim res_PARTY As String = Nothing
        For i = 0 To table.Rows.Count - 1 Step 1
            ' Trace for the rows A, A, B, A: parents are emitted for A, B and A, and both A
            ' parents carry all three A rows, because the detail lookup scans the whole table
            ' rather than the current run.
            If Not table.Rows(i)("PARTY") = res_PARTY Then
                Dim _JobWorkListView As JOBWORK = New JOBWORK With {
                .PARTY = table.Rows(i)("PARTY").ToString.Trim,
                .billDetails = J_GetBilllists(table.Rows(i)("PARTY"), table)
               }

                res_PARTY = table.Rows(i)("PARTY")
                List.Add(_JobWorkListView)

            End If
        Next
        ' Formatting.None writes the list on a single line with no indentation.
        Return JsonConvert.SerializeObject(List, Formatting.None)
    End Function

    ''' <summary>
    ''' Same pattern as J_GetBilllists, but keyed by the MLN column. Ordinals 1 to 5 and 7 to 27 are
    ''' read (columns 0, 6 and 9 are skipped), and ordinal 7 must be convertible to Int32.
    ''' </summary>
    Public Function M_GetBilllists(ByVal PARTY As String, ByVal dt As DataTable) As List(Of MILL_BillDetail)
        Dim billDetails As List(Of MILL_BillDetail) = New List(Of MILL_BillDetail)

        Dim foundRows = dt.Select("MLN = '" & PARTY.Replace("'", "''") & "'")
        For Each row As DataRow In foundRows
            billDetails.Add(New MILL_BillDetail With {
                .ENT = Convert.ToInt32(row(7)),
                .CH = Convert.ToString(row(8)),
                .LT = Convert.ToString(row(10)),
                .IT = Convert.ToString(row(11)),
                .DT = Format(row(12), "yyyy-MM-dd"),
                .PP = row(13).ToString.Trim,
                .FRM = row(14).ToString.Trim,
                .PBN = Convert.ToString(row(15)),
                .IP = Convert.ToString(row(16)),
                .IQ = Convert.ToString(row(17)),
                .COP = row(18).ToString.Trim,
                .YR = Convert.ToString(row(19)),
                .SR = Convert.ToString(row(20)),
                .RP = Convert.ToString(row(21)),
                .RQ = Convert.ToString(row(22)),
                .BP = Convert.ToString(row(23)),
                .BQ = Convert.ToString(row(24)),
                .PA = Convert.ToString(row(25)),
                .MRT = Convert.ToString(row(26)),
                .PND = Convert.ToString(row(27)),
                .R1 = Convert.ToString(row(1)),
                .R2 = Convert.ToString(row(2)),
                .MS = Convert.ToString(row(3)),
                .TR = Convert.ToString(row(4)),
                .LR = Convert.ToString(row(5))
        })
        Next
        Return billDetails
    End Function
    ''' <summary>
    ''' Groups consecutive rows by MLN, in the same way that the jobwork function groups by PARTY.
    ''' </summary>
    Function MILL_DataTableToJSONWithStringBuilder(ByVal table As DataTable) As String
        Dim M_List As List(Of Mill) = New List(Of Mill)
        Dim mill_lname As String = Nothing
        For i = 0 To table.Rows.Count - 1 Step 1
            ' mill_lname carries the previous row's MLN, so a parent is created only at the start
            ' of each run of equal names.
            If Not table.Rows(i)("MLN") = mill_lname Then
                Dim _millView As Mill = New Mill With {
                .MLN = table.Rows(i)("MLN").ToString.Trim,
                .billDetails = M_GetBilllists(table.Rows(i)("MLN"), table)
               }

                mill_lname = table.Rows(i)("MLN")
                M_List.Add(_millView)

            End If
        Next
        Return JsonConvert.SerializeObject(M_List, Formatting.None)
    End Function

    ''' <summary>
    ''' Keyed by PARTY. The ordinals are read out of order (0, 1 and 2 feed _ON, TDC and TRC), and
    ''' columns 3, 12 and 20 are skipped. Ordinal 4 must be convertible to Int32.
    ''' </summary>
    Public Function O_GetBilllists(ByVal PARTY As String, ByVal dt As DataTable) As List(Of Outstanding_BillDetail)

        Dim billDetails As List(Of Outstanding_BillDetail) = New List(Of Outstanding_BillDetail)

        Dim foundRows = dt.Select("PARTY = '" & PARTY.Replace("'", "''") & "'")
        For Each row As DataRow In foundRows
            billDetails.Add(New Outstanding_BillDetail With {
                .IDE = Convert.ToInt32(row(4)),
                .DT = Format(row(5), "yyyy-MM-dd"),
                .BCD = Convert.ToString(row(6)),
                .BLL = Convert.ToString(row(7)),
                .FRM = row(8).ToString.Trim,
                .BAMT = row(9).ToString.Trim,
                .TADJ = Convert.ToString(row(10)),
                .GRA = Convert.ToString(row(11)),
                .TDC = Convert.ToString(row(1)),
                .TBL = Convert.ToString(row(13)),
                .PND = Convert.ToString(row(14)),
                .BK = Convert.ToString(row(15)),
                .YR = Convert.ToString(row(16)),
                .OC = Convert.ToString(row(17)),
                .COP = row(18).ToString.Trim,
                .TRC = Convert.ToString(row(2)),
                .UA = Convert.ToString(row(19)),
                ._ON = Convert.ToString(row(0)),
                .CT = Convert.ToString(row(21)),
                .OSDAYS = Convert.ToString(row(22))
        })
        Next
        Return billDetails
    End Function
    ''' <summary>
    ''' Groups consecutive rows by PARTY and attaches the outstanding bills of each group. As in the
    ''' other groupers, a party that reappears after another party produces a second parent.
    ''' </summary>
    Function OUTSTANDING_DataTableToJSONWithStringBuilder(ByVal table As DataTable) As String
        Dim O_List As List(Of Outstanding) = New List(Of Outstanding)
        Dim OUTSTANDING_PARTY As String = Nothing
        For i = 0 To table.Rows.Count - 1 Step 1
            If Not table.Rows(i)("PARTY") = OUTSTANDING_PARTY Then
                Dim _O_ListView As Outstanding = New Outstanding With {
                .PARTY = table.Rows(i)("PARTY").ToString.Trim,
                .billDetails = O_GetBilllists(table.Rows(i)("PARTY"), table)
               }

                OUTSTANDING_PARTY = table.Rows(i)("PARTY")
                O_List.Add(_O_ListView)

            End If
        Next
        Return JsonConvert.SerializeObject(O_List, Formatting.None)
    End Function

    ''' <summary>
    ''' Filters on both PARTY and TN, so only bills of one party and one type are returned. A
    ''' Nothing value for either argument throws at Replace.
    ''' </summary>
    Public Function Pu_O_GetBilllists(ByVal PARTY As String, ByVal TYPE As String, ByVal dt As DataTable) As List(Of PU_Outstanding_BillDetail)

        Dim billDetails As List(Of PU_Outstanding_BillDetail) = New List(Of PU_Outstanding_BillDetail)

        Dim foundRows = dt.Select("PARTY = '" & PARTY.Replace("'", "''") & "' AND TN = '" & TYPE.Replace("'", "''") & "'")
        For Each row As DataRow In foundRows
            billDetails.Add(New PU_Outstanding_BillDetail With {
                .IDE = Convert.ToInt32(row(4)),
                .TN = Convert.ToString(row(0)),
                .DT = Format(row(5), "yyyy-MM-dd"),
                .BCD = Convert.ToString(row(6)),
                .BLL = Convert.ToString(row(7)),
                .FRM = row(8).ToString.Trim,
                .BAMT = row(9).ToString.Trim,
                .TADJ = Convert.ToString(row(10)),
                .GRA = Convert.ToString(row(11)),
                .TDC = Convert.ToString(row(1)),
                .TBL = Convert.ToString(row(13)),
                .PND = Convert.ToString(row(14)),
                .BK = Convert.ToString(row(15)),
                .YR = Convert.ToString(row(16)),
                .OC = Convert.ToString(row(17)),
                .COP = row(18).ToString.Trim,
                .TRC = Convert.ToString(row(2)),
                .UA = Convert.ToString(row(19))
        })
        Next
        Return billDetails
    End Function
    ''' <summary>
    ''' There is no previous-key variable here. Every row builds a parent and runs a detail query,
    ''' and the parent is kept only if no parent with the same trimmed party name is already in the
    ''' list. Row order therefore does not split groups, but the first TN seen for a party decides
    ''' which bills survive. For example, rows (P, X) then (P, Y) give one parent P holding only the
    ''' X bills.
    ''' </summary>
    Function PU_OUTSTANDING_DataTableToJSONWithStringBuilder(ByVal table As DataTable) As String
        Dim O_List As List(Of Pu_Outstanding) = New List(Of Pu_Outstanding)
        For i = 0 To table.Rows.Count - 1 Step 1
            ' CStr throws on a DBNull cell, so PARTY and TN must be populated in every row.
            Dim partyName = CStr(table.Rows(i)("PARTY"))
            Dim billType = CStr(table.Rows(i)("TN"))
            Dim _O_ListView As Pu_Outstanding = New Pu_Outstanding With {
            .PARTY = table.Rows(i)("PARTY").ToString.Trim,
            .billDetails = Pu_O_GetBilllists(partyName, billType, table)
           }

            ' Compares trimmed names on both sides, so "P " and "P" count as the same party even
            ' though Select treats them as different.
            If Not O_List.Any(Function(c) c.PARTY = partyName.Trim) Then
                O_List.Add(_O_ListView)
            End If

        Next
        Return JsonConvert.SerializeObject(O_List, Formatting.None)
    End Function

    ''' <summary>
    ''' Ledger rows for one party. Ordinal 3 (YR) is converted to Int32 here, unlike the string
    ''' years in the other mappers, and columns 0 and 1 are not read.
    ''' </summary>
    Public Function Ledger_GetBilllists(ByVal PARTY As String, ByVal dt As DataTable) As List(Of LEDGER_BillDetail)
        Dim billDetails As List(Of LEDGER_BillDetail) = New List(Of LEDGER_BillDetail)

        Dim foundRows = dt.Select("PARTY = '" & PARTY.Replace("'", "''") & "'")
        For Each row As DataRow In foundRows
            billDetails.Add(New LEDGER_BillDetail With {
                .ENT = Convert.ToInt32(row(2)),
                .YR = Convert.ToInt32(row(3)),
                .COP = row(4).ToString.Trim,
                .FRM = row(5).ToString.Trim,
                .RFN = Convert.ToString(row(6)),
                .BLL = Convert.ToString(row(7)),
                .RMK1 = row(8).ToString.Trim,
                .DRA = Convert.ToString(row(9)),
                .CRA = Convert.ToString(row(10)),
                .PD = Convert.ToString(row(11)),
                .DT = Format(row(12), "yyyy-MM-dd"),
                .TRT = Convert.ToString(row(13)),
                .ACB = Convert.ToString(row(14)),
                .TRC = Convert.ToString(row(15)),
                .CHQ = Convert.ToString(row(16))
                })
        Next
        Return billDetails
    End Function
    ''' <summary>
    ''' Groups consecutive rows by PARTY into LEDGER objects, and each parent's details come from a
    ''' full-table Select on that party.
    ''' </summary>
    Function LEDGER_DataTableToJSONWithStringBuilder(ByVal table As DataTable) As String
        Dim L_List As List(Of LEDGER) = New List(Of LEDGER)
        Dim L_PARTY As String = Nothing
        For i = 0 To table.Rows.Count - 1 Step 1
            ' L_PARTY keeps the last emitted party, so only a change of value starts a new ledger
            ' entry.
            If Not table.Rows(i)("PARTY") = L_PARTY Then
                Dim _LedgerView As LEDGER = New LEDGER With {
                .PARTY = table.Rows(i)("PARTY").ToString.Trim,
                .billDetails = Ledger_GetBilllists(table.Rows(i)("PARTY"), table)
                }

                L_PARTY = table.Rows(i)("PARTY")
                L_List.Add(_LedgerView)

            End If
        Next
        Return JsonConvert.SerializeObject(L_List, Formatting.None)
    End Function

    ''' <summary>
    ''' Keyed by the IT column, with the owning party taken from ordinal 1 and trimmed. Ordinals 0,
    ''' 2, 3 and 8 must be convertible to Int32, and column 10 is skipped.
    ''' </summary>
    Public Function ITLedger_GetBilllists(ByVal IT As String, ByVal dt As DataTable) As List(Of ITLEDGER_BillDetail)
        Dim billDetails As List(Of ITLEDGER_BillDetail) = New List(Of ITLEDGER_BillDetail)

        Dim foundRows = dt.Select("IT = '" & IT.Replace("'", "''") & "'")
        For Each row As DataRow In foundRows
            billDetails.Add(New ITLEDGER_BillDetail With {
                .ACD = Convert.ToInt32(row(0)),
                .PARTY = row(1).ToString.Trim,
                .ENT = Convert.ToInt32(row(2)),
                .YR = Convert.ToInt32(row(3)),
                .COP = row(4).ToString.Trim,
                .RFN = row(5).ToString.Trim,
                .BLL = Convert.ToString(row(6)),
                .DT = Format(row(7), "yyyy-MM-dd"),
                .ITC = Convert.ToInt32(row(8)),
                .HSN = row(9).ToString.Trim,
                .CAT = Convert.ToString(row(11)),
                .AP = Convert.ToString(row(12)),
                .LP = Convert.ToString(row(13)),
                .AQ = Convert.ToString(row(14)),
                .LQ = Convert.ToString(row(15)),
                .JI = Convert.ToString(row(16)),
                .JR = Convert.ToString(row(17)),
                .MR = Convert.ToString(row(18)),
                .JIP = Convert.ToString(row(19)),
                .JRP = Convert.ToString(row(20)),
                .MRP = Convert.ToString(row(21)),
                .RT = Convert.ToString(row(22)),
                .BT = Convert.ToString(row(23))
                })
        Next
        Return billDetails
    End Function
    ''' <summary>
    ''' Groups consecutive rows by IT. Each parent carries all rows of that item, which may span
    ''' several parties.
    ''' </summary>
    Function ITLEDGER_DataTableToJSONWithStringBuilder(ByVal table As DataTable) As String
        Dim IT_List As List(Of ITLEDGER) = New List(Of ITLEDGER)
        Dim L_IT As String = Nothing
        For i = 0 To table.Rows.Count - 1 Step 1
            ' L_IT holds the previous row's IT value, and a parent is added only when that value
            ' changes.
            If Not table.Rows(i)("IT") = L_IT Then
                Dim _ITLEDGERView As ITLEDGER = New ITLEDGER With {
                .IT = table.Rows(i)("IT").ToString.Trim,
                .billDetails = ITLedger_GetBilllists(table.Rows(i)("IT"), table)
               }

                L_IT = table.Rows(i)("IT")
                IT_List.Add(_ITLEDGERView)

            End If
        Next
        Return JsonConvert.SerializeObject(IT_List, Formatting.None)
    End Function

    ''' <summary>
    ''' Selects the line items of one entry, identified together by entry number, COP and TRC. The
    ''' integer is quoted in the filter, and the DataTable expression converts it when comparing
    ''' with the column. Columns 0 to 3 and 18 are not read, and ordinal 4 must be convertible to
    ''' Int32.
    ''' </summary>
    Public Function DET_GetBilllists(ByVal ENT_NO As Integer, CO_PATH As String, TR_CODE As String, ByVal dt As DataTable) As List(Of Det_BillDetail)
        Dim billDetails As List(Of Det_BillDetail) = New List(Of Det_BillDetail)

        Dim foundRows = dt.Select("ENT = '" & ENT_NO.ToString & "' AND TRC = '" & TR_CODE.Replace("'", "''") & "' AND COP = '" & CO_PATH.Replace("'", "''") & "'")
        For Each row As DataRow In foundRows
            billDetails.Add(New Det_BillDetail With {
                .SR = Convert.ToInt32(row(4)),
                .DES = Convert.ToString(row(5)),
                .IT = Convert.ToString(row(6)),
                .RET = Convert.ToString(row(7)),
                .MTS = Convert.ToString(row(8)),
                .CUT = Convert.ToString(row(9)),
                .PCS = row(13).ToString.Trim,
                .FLD = Convert.ToString(row(14)),
                .HSN = Convert.ToString(row(15)),
                .NMT = Convert.ToString(row(16)),
                .AMT = Convert.ToString(row(17)),
                .R1 = Convert.ToString(row(10)),
                .R2 = Convert.ToString(row(11)),
                .R3 = Convert.ToString(row(12)),
                .TXAMT = Convert.ToString(row(19)),
                .TOTLESS = Convert.ToString(row(20)),
                .TOTADD = Convert.ToString(row(21))
                })
        Next
        Return billDetails
    End Function

    ''' <summary>
    ''' Groups consecutive rows by ENT only. Its header fields COP, BILL, YR and TRC are taken from
    ''' the first row of each run.
    ''' </summary>
    Function DET_DataTableToJSONWithStringBuilder(ByVal table As DataTable) As String
        Dim Det_List As List(Of Det) = New List(Of Det)
        Dim Det_List_ENT As String = Nothing
        For i = 0 To table.Rows.Count - 1 Step 1
            ' Rows that share ENT but differ in COP or TRC are folded into one parent, and its
            ' details contain only lines matching the first row's COP and TRC.
            If Not table.Rows(i)("ENT") = Det_List_ENT Then
                Dim _DetView As Det = New Det With {
                    .ENT = table.Rows(i)("ENT").ToString.Trim,
                    .COP = table.Rows(i)("COP").ToString.Trim,
                    .BLL = table.Rows(i)("BILL").ToString.Trim,
                    .YR = table.Rows(i)("YR").ToString.Trim,
                    .TRC = table.Rows(i)("TRC").ToString.Trim,
                    .billDetails = DET_GetBilllists(table.Rows(i)("ENT"), table.Rows(i)("COP"), table.Rows(i)("TRC"), table)
                }
                ' Det_List_ENT records this entry number so that the following rows of the same
                ' entry are skipped.
                Det_List_ENT = table.Rows(i)("ENT")

                Det_List.Add(_DetView)
            End If
        Next
        ' Emits the entries as compact JSON, with each entry's line items nested under
        ' billDetails.
        Return JsonConvert.SerializeObject(Det_List, Formatting.None)
    End Function

End Class
