Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Net
Imports System.IO
Imports System.Text

Partial Public Class Online_Data_Import_Export
    Inherits Form

    ''' <summary>
    ''' Moves the ticked rows of DataGridView1 into the local books, in one of three shapes chosen
    ''' by ComboType. Slip Entry and Sales each build a header object plus item rows in Dgv1 and
    ''' pass both to a SaveData_ROLL_* routine. Sales Order writes I_SL_ORDER and I_SL_ORD_IT itself
    ''' inside one SQL transaction per order. After a successful save, both Sales paths post the
    ''' row's DbId to a status URL so the online record is marked exported. Nothing runs unless the
    ''' user answers Yes.
    ''' </summary>
    Private Sub Btn_Generate_Click(sender As Object, e As EventArgs) Handles Btn_Generate.Click

        'GRID ALREADY FILLED WITH DATA-ONLY SELECTING CHECKBOX AND IMPORTING 
        Dim caption = "Export Data To Evraro..?" & vbCrLf
        If MessageBox.Show("Do You Want To Export Data To Evraro..??", caption, MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
            ' Commits any pending cell edit so that a checkbox the user has just clicked is read
            ' with its new value by the loops below. Without it, the last box toggled could be
            ' read with its old state.
            DataGridView1.EndEdit()
            '----------------------------------------frmSlipEntryROLL Save and update


            'Fill Software DATA INTO GRID DGV1
            'FROM ONLINE DGV DATA BY SELECTING CHECKBOX

            If ComboType.SelectedItem = "Slip Entry" Then

                ' Builds the item-grid layout that Dgv1 carries into SaveData_ROLL_SlipEntry.
                ' Every later Dgv1(name, row) assignment on this path depends on these names,
                ' including the capitalised Col_entno, Col_ent_srno and Col_stk_cp.
                Dim columns As List(Of DataGridViewColumn) = New List(Of DataGridViewColumn)()

                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_item_cd", .HeaderText = "Item Code", .Width = 100})        'Item_Code
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_rem1", .HeaderText = "Remark 1", .Width = 100})            'Item_Remark
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_rem2", .HeaderText = "Remark 2", .Width = 100})            'Item_Remark
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_rem3", .HeaderText = "Remark 3", .Width = 100})            'Item_Remark
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_rem4", .HeaderText = "Remark 4", .Width = 100})            'Item_Remark
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_rem5", .HeaderText = "Remark 5", .Width = 100})            'Item_Remark
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_fold", .HeaderText = "Fold", .Width = 50})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_cut", .HeaderText = "Cut", .Width = 50})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_pcs", .HeaderText = "PCS", .Width = 50})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_qty", .HeaderText = "Quantity", .Width = 75})            'Item_Qty
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_qty1", .HeaderText = "Quantity 1", .Width = 75})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_kgs", .HeaderText = "KGS", .Width = 50})               'Item_Kgs
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_rate", .HeaderText = "Rate", .Width = 75})               'Item_Rate
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_amt", .HeaderText = "Amount", .Width = 100})              'Item_Amt
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_unit_cd", .HeaderText = "Unit Code", .Width = 75})                'Item_Unit
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_adls_p1", .HeaderText = "ADLS P1", .Width = 75})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_adls_a1", .HeaderText = "ADLS A1", .Width = 75})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_adls_p2", .HeaderText = "ADLS P2", .Width = 75})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_adls_a2", .HeaderText = "ADLS A2", .Width = 75})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_vat_p1", .HeaderText = "VAT P1", .Width = 75})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_vat_a1", .HeaderText = "VAT A1", .Width = 75})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_vat_p2", .HeaderText = "VAT P2", .Width = 75})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_vat_a2", .HeaderText = "VAT A2", .Width = 75})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_rem6", .HeaderText = "Remark 6", .Width = 100})            'Item_Remark
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "Col_entno", .HeaderText = "Entry No", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "Col_ent_srno", .HeaderText = "Entry SR No", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "Col_stk_cp", .HeaderText = "Stock CP", .Width = 100})
                For Each column As DataGridViewColumn In columns
                    Dgv1.Columns.Add(column)
                Next


                ' Each ticked online row becomes one slip with exactly one item line. The grid's
                ' placeholder new row is skipped.
                For Each R As DataGridViewRow In DataGridView1.Rows
                    If R.IsNewRow Then Continue For

                    'Check if checkbox is checked
                    Dim chk = TryCast(R.Cells("Select"), DataGridViewCheckBoxCell)
                    ' A row counts only when its Select cell is a checkbox cell holding True.
                    ' CBool of an empty value gives False, so boxes that were never touched are
                    ' skipped as well.
                    If (chk Is Nothing OrElse Not CBool(chk.Value)) Then
                        Continue For
                    End If

                    'Fields From OnlineAssist DB

                    Dim getSlipNo As String = R.Cells("Slip No").Value
                    Dim getBillDate As String = R.Cells("Bill Date").Value
                    Dim getTrnsport As String = R.Cells("Transport").Value
                    Dim getCompany As String = R.Cells("Company").Value

                    Dim dt As Object = Nothing
                    ' Finds the company by name within the current year value ccc_from_year.
                    ' Doubling single quotes lets a name that contains an apostrophe still match.
                    ' The Co_Path and Co_Code found here are form-level fields, and every later
                    ' lookup in this iteration filters on Co_Path.
                    dt = QueryToDataTable("SELECT CO_PATH,CO_CODE from J_COMPANY WHERE FROM_YEAR_INT= '" & ccc_from_year & "' AND CO_NAME = '" & Replace(getCompany, "'", "''") & "'")
                    If dt.Rows.Count > 0 Then
                        Co_Path = dt.Rows(0).Item("CO_PATH").ToString
                        Co_Code = dt.Rows(0).Item("CO_CODE").ToString
                    Else
                        ' On this path a missing company ends the whole export with Exit Sub.
                        ' Slips already saved for earlier rows stay saved, and later rows are
                        ' never attempted. The Sales paths differ: they skip only the failing row.
                        MsgBox("Try Again")
                        Exit Sub
                    End If

                    dt = Nothing
                    ' Transport, item and party are each looked up by exact name inside the
                    ' company's CO_PATH. A name that is not found falls back to code 0 rather than
                    ' stopping the export.
                    dt = QueryToDataTable("SELECT TRNS_CODE FROM MST_TR_PORT WHERE CO_PATH = '" & Co_Path & "' AND TRNS_NAME='" & Replace(getTrnsport, "'", "''") & "'")
                    Dim TR_CODE As String
                    If dt.Rows.Count > 0 Then
                        ' Val reads the stored code as a number, which is then held as text in
                        ' TR_CODE. For example, "12" becomes 12 and then "12" again before it
                        ' reaches the Int32 field T_TRNS_CODE.
                        TR_CODE = Val(dt.Rows(0).Item("TRNS_CODE").ToString)
                    Else
                        TR_CODE = 0
                    End If


                    'Detail Section 
                    Dim getItem As String = R.Cells("Item").Value


                    ' The single item line of the slip uses this code. An unknown item name gives
                    ' 0, and that 0 is still written into col_item_cd.
                    dt = QueryToDataTable("SELECT ITEM_CODE FROM MST_IT_MAST WHERE CO_PATH = '" & Co_Path & "' AND ITEM_NAME='" & Replace(getItem, "'", "''") & "'")
                    Dim ITEM_CODE As String
                    If dt.Rows.Count > 0 Then
                        ITEM_CODE = Val(dt.Rows(0).Item("ITEM_CODE").ToString)
                    Else
                        ITEM_CODE = 0
                    End If


                    Dim getRate As String = R.Cells("Rate").Value
                    Dim getParty As String = R.Cells("Party").Value
                    Dim dtParty As Object
                    ' The party's account code becomes the slip's T_AC_CODE. When the party name
                    ' is missing from MST_AC_MAST, the slip is saved against account 0.
                    dtParty = QueryToDataTable("SELECT AC_CODE FROM MST_AC_MAST WHERE CO_PATH = '" & Co_Path & "' AND AC_NAME='" & Replace(getParty, "'", "''") & "'")
                    Dim ac_code As String
                    If dtParty.Rows.Count > 0 Then
                        ac_code = Val(dtParty.Rows(0).Item("AC_CODE").ToString)
                    Else
                        ac_code = 0
                    End If

                    ' These cells are read as strings. Liters and TotAmount are converted
                    ' implicitly only when they are assigned to the Decimal fields of
                    ' Obj_I_Sl_Challan, so non-numeric text throws at that assignment. In the grid
                    ' cells they stay as text.
                    Dim getHaste As String = R.Cells("User Mo").Value
                    Dim getNozzle As String = R.Cells("Nozzle").Value
                    Dim getLiters As String = R.Cells("Liters").Value
                    Dim getTotal As String = R.Cells("TotAmount").Value


                    'SAVING TO SOFTWARE
                    Dim SV As New Obj_I_Sl_Challan
                    '------------------------------------MAster Section-----------------------------------------------
                    SV.T_ENT_NO = 0
                    ' The slip number is kept twice: as text in T_NCCHLN_NO and as an integer in
                    ' T_CHLN_NO. CInt needs numeric text: "125" gives 125, while "12A" raises an
                    ' exception that nothing in this method catches.
                    SV.T_NCCHLN_NO = getSlipNo
                    SV.T_CHLN_NO = CInt(getSlipNo)
                    SV.T_CCHLN_NO = ""
                    SV.T_SGC = "F"
                    SV.T_ORD_NO = ""
                    ' All five dates take the first ten characters of the online Bill Date, so
                    ' "yyyy-MM-dd HH:mm:ss" keeps "yyyy-MM-dd". A value shorter than ten
                    ' characters makes Substring throw.
                    SV.T_BILL_DATE = getBillDate.Substring(0, 10)
                    SV.T_CHLN_DATE = getBillDate.Substring(0, 10)
                    SV.T_ORD_DATE = getBillDate.Substring(0, 10)
                    SV.T_LR_DATE = getBillDate.Substring(0, 10)
                    SV.T_DUE_DATE = getBillDate.Substring(0, 10)
                    SV.T_HASTE = getHaste
                    ' The book code is fixed at 101 for every imported slip, unlike Sales, where
                    ' it comes from combobook.
                    SV.T_TR_CODE = 101
                    SV.T_DL_CODE = 0
                    SV.T_AC_CODE = ac_code
                    SV.T_BR_CODE = 0
                    SV.T_TRNS_CODE = TR_CODE
                    SV.T_ST_CODE = 0
                    SV.T_TY_CODE = 0
                    ' Sub total and net total both take TotAmount, because no addition, deduction
                    ' or rounding is applied: T_T_ADD, T_T_LESS and T_ROUND_OFF are all 0.
                    SV.T_SUB_TOT = getTotal
                    SV.T_NET_TOT = getTotal
                    SV.T_T_ADD = 0
                    SV.T_T_LESS = 0
                    SV.T_ROUND_OFF = 0
                    SV.T_LR_NO = 0
                    SV.T_WEIGHT = 0
                    SV.T_FREIGHT = 0
                    SV.T_DUE_DAYS = 0
                    'Additional Section
                    SV.T_REMARK_1 = ""
                    SV.T_REMARK_2 = ""
                    SV.T_PER_1 = 0
                    SV.T_PER_2 = 0
                    SV.T_PER_3 = 0
                    SV.T_PER_4 = 0
                    SV.T_PER_5 = 0
                    SV.T_PER_6 = 0
                    ' Each sign slot pairs with a percentage and an amount that are all zero here,
                    ' so the signs change no total. Sales uses the same pattern, with a seventh
                    ' "+" slot.
                    SV.T_PM_1 = "-"
                    SV.T_PM_2 = "-"
                    SV.T_PM_3 = "+"
                    SV.T_PM_4 = "+"
                    SV.T_PM_5 = "+"
                    SV.T_PM_6 = "+"
                    SV.T_AMT_1 = 0
                    SV.T_AMT_2 = 0
                    SV.T_AMT_3 = 0
                    SV.T_AMT_4 = 0
                    SV.T_AMT_5 = 0
                    SV.T_AMT_6 = 0
                    SV.T_TO_PCS = 0
                    ' Liters is the only quantity carried. Pieces, second quantity and kilograms
                    ' stay 0, which matches the single grid line built below.
                    SV.T_TO_QTY = getLiters
                    SV.T_TO_QTY1 = 0
                    SV.T_TO_KGS = 0


                    ' Dgv1 is reused for each slip. Clearing it first means
                    ' SaveData_ROLL_SlipEntry sees only this slip's line at row 0, and not the
                    ' line left over from the previous slip.
                    Dgv1.Rows.Clear()
                    Dgv1.Rows.Add()
                    Dgv1("col_item_cd", 0).Value = ITEM_CODE
                    Dgv1("col_rem1", 0).Value = ""
                    Dgv1("col_rem2", 0).Value = ""
                    Dgv1("col_rem3", 0).Value = ""
                    Dgv1("col_rem4", 0).Value = ""
                    Dgv1("col_rem5", 0).Value = ""
                    Dgv1("col_fold", 0).Value = 0
                    Dgv1("col_cut", 0).Value = 0
                    Dgv1("col_pcs", 0).Value = 0
                    ' Quantity, rate and amount are copied straight from the online row. The
                    ' amount is TotAmount as given and is not recomputed as quantity times rate.
                    Dgv1("col_qty", 0).Value = getLiters
                    Dgv1("col_qty1", 0).Value = 0
                    Dgv1("col_kgs", 0).Value = 0
                    Dgv1("col_rate", 0).Value = getRate
                    Dgv1("col_amt", 0).Value = getTotal
                    ' The unit code is fixed at 2 on every slip line. On the Sales paths it
                    ' follows combounit instead.
                    Dgv1("col_unit_cd", 0).Value = 2
                    Dgv1("col_adls_p1", 0).Value = 0
                    Dgv1("col_adls_a1", 0).Value = 0
                    Dgv1("col_adls_p2", 0).Value = 0
                    Dgv1("col_adls_a2", 0).Value = 0
                    Dgv1("col_vat_p1", 0).Value = 0
                    Dgv1("col_vat_a1", 0).Value = 0
                    Dgv1("col_vat_p2", 0).Value = 0
                    Dgv1("col_vat_a2", 0).Value = 0
                    Dgv1("col_rem6", 0).Value = ""
                    ' Entry number and serial are left empty for a new entry, which matches
                    ' T_ENT_NO = 0 on the header.
                    Dgv1("Col_entno", 0).Value = Nothing
                    Dgv1("Col_ent_srno", 0).Value = Nothing
                    Dgv1("Col_stk_cp", 0).Value = ""

                    ' A return of 0 from SaveData_ROLL_SlipEntry is treated as failure. The user
                    ' is told to try again and the handler exits, so later ticked rows are not
                    ' processed.
                    If SaveData_ROLL_SlipEntry(SV, Dgv1) = 0 Then
                        MsgBox("Try Again")
                        Exit Sub
                    End If
                Next
                ' Shown once after the loop, even when no row was ticked. Reaching this line means
                ' no ticked row hit either Exit Sub above.
                MsgBox("Data Updated Sucessfully.", MsgBoxStyle.Information)

                '---------------------------------------

            ElseIf ComboType.SelectedItem = "Sales" Then
                ' Sales uses a wider layout than Slip Entry: it adds GST, discount, purchase-link
                ' and gross/less weight columns. The cells filled below are found in Dgv1 by these
                ' names.
                Dim columns As List(Of DataGridViewColumn) = New List(Of DataGridViewColumn)()
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_item_cd", .HeaderText = "Item Code", .Width = 100})        'Item_Code
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_rem1", .HeaderText = "Remark 1", .Width = 100})            'Item_Remark
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_rem2", .HeaderText = "Remark 2", .Width = 100})            'Item_Remark
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_rem3", .HeaderText = "Remark 3", .Width = 100})            'Item_Remark
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_rem4", .HeaderText = "Remark 4", .Width = 100})            'Item_Remark
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_rem5", .HeaderText = "Remark 5", .Width = 100})            'Item_Remark
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_fold", .HeaderText = "Fold", .Width = 50})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_cut", .HeaderText = "Cut", .Width = 50})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_pcs", .HeaderText = "PCS", .Width = 50})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_qty", .HeaderText = "Quantity", .Width = 75})            'Item_Qty
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_qty1", .HeaderText = "Quantity 1", .Width = 75})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_kgs", .HeaderText = "KGS", .Width = 50})               'Item_Kgs
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_rate", .HeaderText = "Rate", .Width = 75})               'Item_Rate
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_amt", .HeaderText = "Amount", .Width = 100})              'Item_Amt
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_unit_cd", .HeaderText = "Unit Code", .Width = 75})                'Item_Unit
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_adls_p1", .HeaderText = "ADLS P1", .Width = 75})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_adls_a1", .HeaderText = "ADLS A1", .Width = 75})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_adls_p2", .HeaderText = "ADLS P2", .Width = 75})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_adls_a2", .HeaderText = "ADLS A2", .Width = 75})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_vat_p1", .HeaderText = "VAT P1", .Width = 75})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_vat_a1", .HeaderText = "VAT A1", .Width = 75})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_vat_p2", .HeaderText = "VAT P2", .Width = 75})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_vat_a2", .HeaderText = "VAT A2", .Width = 75})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_rem6", .HeaderText = "Remark 6", .Width = 100})            'Item_Remark
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "Col_entno", .HeaderText = "Entry No", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "Col_ent_srno", .HeaderText = "Entry SR No", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_stk_cp", .HeaderText = "STOCK_CP", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_chadti", .HeaderText = "Chadti", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_mrp", .HeaderText = "Mrp", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_xx_ent_no", .HeaderText = "xx Ent No", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_xx_sr_no", .HeaderText = "xx Sr No", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_net_amt", .HeaderText = "Net.Amt", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_rt_pcs", .HeaderText = "Rt.Pcs", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_bl_pcs", .HeaderText = "Bl.Pcs", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_fold_per", .HeaderText = "Fold.Per", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_fold_amt", .HeaderText = "Fold.Amt", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_stock_cp", .HeaderText = "Stock.CP", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_pu_code", .HeaderText = "PU_CODE", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_pu_billno", .HeaderText = "PU_BILLNO", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_pu_sralno", .HeaderText = "PU_SRALNO", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_pu_lessper1", .HeaderText = "PU_LESSPER1", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_pu_lessamt1", .HeaderText = "PU_LESSAMT1", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_sgst_p", .HeaderText = "SGST_P", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_sgst_a", .HeaderText = "SGST_A", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_cgst_p", .HeaderText = "CGST_P", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_cgst_a", .HeaderText = "CGST_A", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_igst_p", .HeaderText = "IGST_P", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_igst_a", .HeaderText = "IGST_A", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_tot_gst_p", .HeaderText = "TOT_GST_P", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_tot_gst_a", .HeaderText = "TOT_GST_A", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_dis_per1", .HeaderText = "DIS_PER1", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_dis_amt1", .HeaderText = "DIS_AMT1", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_dis_per2", .HeaderText = "DIS_PER2", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_dis_amt2", .HeaderText = "DIS_AMT2", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_rd_rate1", .HeaderText = "RD_RATE1", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_rd_amt1", .HeaderText = "RD_AMT1", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_add_per1", .HeaderText = "RD_AMT1", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_add_amt1", .HeaderText = "col_add_amt1", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_net_mrp", .HeaderText = "col_net_mrp", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_ref_chlnno", .HeaderText = "col_ref_chlnno", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_net_mrp", .HeaderText = "col_net_mrp", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_ref_ordno", .HeaderText = "col_ref_ordno", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_it_bale", .HeaderText = "col_it_bale", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_hsnCd", .HeaderText = "col_hsnCd", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_cess_p", .HeaderText = "col_cess_p", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_cess_a", .HeaderText = "col_cess_a", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_amt", .HeaderText = "col_amt", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_tot_gst_a", .HeaderText = "col_tot_gst_a", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_GRS_PCS", .HeaderText = "col_GRS_PCS", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_GRS_KGS", .HeaderText = "col_GRS_KGS", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_LESS_KGS", .HeaderText = "col_LESS_KGS", .Width = 100})
                For Each column As DataGridViewColumn In columns
                    Dgv1.Columns.Add(column)
                Next


                ' allSaved starts True and is cleared by any row whose company lookup or save
                ' fails. Unlike Slip Entry, a failing row is reported and skipped, and the loop
                ' goes on to the next ticked row.
                Dim allSaved As Boolean = True
                For Each R As DataGridViewRow In DataGridView1.Rows
                    If R.IsNewRow Then Continue For

                    'Check if checkbox is checked
                    Dim chk = TryCast(R.Cells("Select"), DataGridViewCheckBoxCell)
                    If (chk Is Nothing OrElse Not CBool(chk.Value)) Then
                        Continue For
                    End If

                    'Fields From OnlineAssist DB

                    Dim getOrderno As String = R.Cells("Ord No").Value
                    Dim getBillDate As String = R.Cells("Bill Date").Value
                    Dim getCompany As String = R.Cells("Company").Value
                    Dim getPartyName As String = R.Cells("Party").Value
                    Dim getBrokerName As String = R.Cells("Broker").Value
                    Dim getSubTotal As String = R.Cells("SubTotal").Value
                    Dim getGstPer As String = R.Cells("GstPer").Value
                    Dim getGstAmt As String = R.Cells("GstAmt").Value
                    Dim getTotDiscount As String = R.Cells("TotDiscount").Value
                    Dim getTotAmount As String = R.Cells("TotAmount").Value
                    Dim getRemark As String = R.Cells("Remark").Value
                    Dim getDetailJson As String = R.Cells("Products").Value
                    Dim UserId As String = R.Cells("User Id").Value
                    Dim UserMo As String = R.Cells("User Mo").Value
                    Dim CreatedAt As String = R.Cells("Created Time").Value
                    Dim ImportStatus As String = R.Cells("ImportStatus").Value


                    Dim json As String = getDetailJson
                    ' Products holds the bill's lines as a JSON array, deserialised with Json.NET
                    ' into Product objects. Their product, quantities, price and lossProfit values
                    ' feed the totals, item codes and grid lines below.
                    Dim allProducts As List(Of Product) = JsonConvert.DeserializeObject(Of List(Of Product))(json)
                    '-------------------------------------------------------------------------------------------------------------------------------------

                    Dim dt As Object = Nothing
                    ' Besides CO_PATH and CO_CODE, this lookup also loads the company's state code
                    ' and GST number into form-level fields. Co_State_Code decides the SGST/CGST
                    ' versus IGST split further down.
                    dt = QueryToDataTable("SELECT CO_STATE_CODE,CO_PATH,CO_CODE,CO_NW_GST_NO from J_COMPANY WHERE FROM_YEAR_INT= '" & ccc_from_year & "' AND CO_NAME = '" & Replace(getCompany, "'", "''") & "'")
                    If dt.Rows.Count > 0 Then
                        Co_State_Code = dt.Rows(0).Item("CO_STATE_CODE").ToString
                        Co_Gst_No = dt.Rows(0).Item("CO_NW_GST_NO").ToString
                        Co_Path = dt.Rows(0).Item("CO_PATH").ToString
                        Co_Code = dt.Rows(0).Item("CO_CODE").ToString
                    Else
                        ' A missing company is reported with the order number, marks the run as
                        ' not fully saved, and moves on to the next ticked row without saving this
                        ' one.
                        MsgBox("SomeThing Went Wrong In Bill No." & getOrderno)
                        allSaved = False
                        Continue For
                    End If


                    '----------------------------------Bottom Section
                    dt = Nothing
                    Dim getPartyAcName As String = R.Cells("Party").Value


                    ' The party lookup returns account code, state code and type code together. If
                    ' the party is not found, all three become 0: the bill is saved against
                    ' account 0, and the state comparison below uses 0.
                    dt = QueryToDataTable("SELECT AC_CODE,STATE_CODE,TY_CODE FROM MST_AC_MAST WHERE CO_PATH = '" & Co_Path & "' AND AC_NAME='" & Replace(getPartyAcName, "'", "''") & "'")
                    Dim gstatecode As String
                    Dim b As String
                    Dim S As String
                    If dt.Rows.Count > 0 Then
                        b = Val(dt.Rows(0).Item("AC_CODE").ToString)
                        gstatecode = Val(dt.Rows(0).Item("STATE_CODE").ToString)
                        S = Val(dt.Rows(0).Item("TY_CODE").ToString)
                    Else
                        b = 0
                        gstatecode = 0
                        S = 0
                    End If
                    '''----------------------------------------
                    Dim getBrokerAcName As String = R.Cells("Broker").Value

                    Dim dt1 As Object = Nothing
                    ' The broker is resolved the same way within the same company. A missing
                    ' broker gives BR_CODE 0.
                    dt1 = QueryToDataTable("SELECT AC_CODE FROM MST_AC_MAST WHERE CO_PATH = '" & Co_Path & "' AND AC_NAME='" & Replace(getBrokerAcName, "'", "''") & "'")
                    Dim BR_CODE As String

                    If dt1.Rows.Count > 0 Then
                        BR_CODE = Val(dt1.Rows(0).Item("AC_CODE").ToString)
                    Else
                        BR_CODE = 0
                    End If

                    ' Adds every product's quantities into one bill total. qtyN starts as Nothing,
                    ' which late-bound addition treats as zero, so quantities 2, 3 and 5 give 10.
                    ' With an empty product list, qtyN stays Nothing.
                    Dim qtyN As Object = Nothing
                    For Each product As Product In allProducts
                        qtyN += product.quantities
                    Next

                    Dim a As Decimal = 0
                    Dim B1 As Decimal = 0
                    Dim C As Decimal = 0
                    Dim D As Decimal = 0
                    Dim E1 As Decimal = 0
                    Dim F As Decimal = 0

                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                    If Co_State_Code = gstatecode Then
                        a = getGstPer / 2 'SGST PER
                        B1 = getGstAmt / 2 'SGST AMT of the bill
                        C = getGstPer / 2 'CGST PER
                        D = getGstAmt / 2 'CGST AMT of the bill
                    Else
                        E1 = getGstPer 'IGST PER
                        F = getGstAmt / allProducts.Count 'IGST AMT
                    End If

                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                    'SAVE SALES DATA
                    Dim SLSV As New Obj_T_Sales
                    ' The order number serves as bill, challan and order number. CInt for
                    ' T_BILL_NO needs fully numeric text, while Val for T_CHLN_NO reads only the
                    ' leading digits. So "12A" makes CInt throw, but Val would give 12.
                    SLSV.T_BOOK_NO = 0
                    SLSV.T_NCBILL_NO = getOrderno
                    SLSV.T_BILL_NO = CInt(getOrderno)
                    SLSV.T_CBILL_NO = ""
                    SLSV.T_SGC = "F"
                    SLSV.T_CHLN_NO = Val(getOrderno)
                    SLSV.T_CCHLN_NO = ""
                    SLSV.T_NCCHLN_NO = getOrderno
                    SLSV.T_ORD_NO = getOrderno
                    SLSV.T_BILL_DATE = getBillDate.Substring(0, 10)
                    SLSV.T_CHLN_DATE = getBillDate.Substring(0, 10)
                    SLSV.T_ORD_DATE = getBillDate.Substring(0, 10)
                    SLSV.T_LR_DATE = getBillDate.Substring(0, 10)
                    SLSV.T_DUE_DATE = getBillDate.Substring(0, 10)
                    SLSV.T_HASTE = ""
                    SLSV.T_DOLLAR_RATE = "0.00"
                    SLSV.T_BRKCOMMI_PER = "0.00"
                    ' The book chosen in combobook decides where the bill is booked: its
                    ' SelectedValue becomes T_TR_CODE and its display text becomes T_BOOK_NAME
                    ' further down.
                    SLSV.T_TR_CODE = combobook.SelectedValue
                    SLSV.T_DL_CODE = 0
                    SLSV.T_AC_CODE = b
                    SLSV.T_BR_CODE = BR_CODE
                    SLSV.T_TRNS_CODE = 0
                    SLSV.T_ST_CODE = 0
                    SLSV.T_TY_CODE = S
                    ' Sub total and taxable amount take the online SubTotal, and net total takes
                    ' TotAmount directly. The total discount is recorded both as T_T_LESS and in
                    ' the first "-" slot, T_AMT_1.
                    SLSV.T_SUB_TOT = getSubTotal
                    SLSV.T_NET_TOT = getTotAmount
                    SLSV.T_T_ADD = 0
                    SLSV.T_T_LESS = getTotDiscount
                    SLSV.T_ROUND_OFF = 0
                    SLSV.T_LR_NO = ""
                    SLSV.T_WEIGHT = 0
                    SLSV.T_FREIGHT = 0
                    SLSV.T_DUE_DAYS = 0
                    ' The remarks carry the online user's mobile and id, joined as "mobile - id",
                    ' plus the online creation time. This lets the imported bill be traced to the
                    ' online entry.
                    SLSV.T_REMARK_1 = UserMo & " - " & UserId
                    SLSV.T_REMARK_2 = CreatedAt
                    SLSV.T_REMARK_3 = ""
                    SLSV.T_LOT_NO = ""
                    SLSV.T_PER_1 = 0
                    SLSV.T_PER_2 = 0
                    SLSV.T_PER_3 = 0
                    SLSV.T_PER_4 = 0
                    SLSV.T_PER_5 = 0
                    SLSV.T_PER_6 = 0
                    SLSV.T_PER_7 = 0
                    SLSV.T_PM_1 = "-"
                    SLSV.T_PM_2 = "-"
                    SLSV.T_PM_3 = "+"
                    SLSV.T_PM_4 = "+"
                    SLSV.T_PM_5 = "+"
                    SLSV.T_PM_6 = "+"
                    SLSV.T_PM_7 = "+"
                    SLSV.T_AMT_1 = getTotDiscount
                    SLSV.T_AMT_2 = 0
                    SLSV.T_AMT_3 = 0
                    SLSV.T_AMT_4 = 0
                    SLSV.T_AMT_5 = 0
                    SLSV.T_AMT_6 = 0
                    SLSV.T_AMT_7 = 0
                    SLSV.T_PRINT_COPY = 0
                    ' The bill-level quantity goes into exactly one of pieces, metres or
                    ' kilograms, according to combounit. If none of the three is selected, none of
                    ' these fields is assigned here.
                    If combounit.SelectedItem = "Pcs" Then
                        SLSV.T_TO_PCS = qtyN
                        SLSV.T_TO_QTY = 0
                        SLSV.T_TO_KGS = 0
                    ElseIf combounit.SelectedItem = "Mtrs" Then
                        SLSV.T_TO_PCS = 0
                        SLSV.T_TO_QTY = qtyN
                        SLSV.T_TO_KGS = 0
                    ElseIf combounit.SelectedItem = "Kgs" Then
                        SLSV.T_TO_PCS = 0
                        SLSV.T_TO_QTY = 0
                        SLSV.T_TO_KGS = qtyN
                    End If
                    SLSV.T_TO_QTY1 = 0
                    ' Header GST amounts: SGST and CGST take the halves of the bill's GST amount.
                    ' IGST multiplies the per-product share back up, so with GstAmt 180 over three
                    ' products, F=60 and T_IGST_AMT=180. The unused pair stays 0 in each case.
                    SLSV.T_SGST_AMT = B1
                    SLSV.T_CGST_AMT = D
                    SLSV.T_IGST_AMT = F * allProducts.Count
                    SLSV.T_CESS_AMT = 0
                    SLSV.T_TCS_PER = 0
                    SLSV.T_TCS_AMT = 0
                    SLSV.T_TDS_PER = 0
                    SLSV.T_TDS_AMT = 0
                    SLSV.T_SGST_PER = a
                    SLSV.T_CGST_PER = C
                    SLSV.T_IGST_PER = E1
                    SLSV.T_CESS_PER = 0
                    SLSV.T_TXA_GST_AMT = 0
                    SLSV.T_TAXABLE_AMT = getSubTotal
                    SLSV.T_RD_AMT1 = 0
                    SLSV.T_ADD_AMT1 = 0
                    SLSV.T_ADD_AMT1_HEAD = ""
                    SLSV.T_ADD_AMT3_HEAD = ""
                    SLSV.T_AL_HEAD1 = "" 'Additionla value of GSt 'Dt Val
                    SLSV.T_AL_HEAD2 = "" 'Additionla value of Gst 'oth Val
                    ' Sales bills are marked "P", whereas the Sales Order path writes Open_Close
                    ' "O". E-way, IRN and acknowledgement fields start empty.
                    SLSV.T_OPEN_CLOSE = "P"
                    SLSV.T_EWAY_NO = ""
                    SLSV.T_EWAY_DATE = ""
                    SLSV.T_EWAY_DATE_UPTO = ""
                    SLSV.T_IRN = ""
                    SLSV.T_ACK_NO = ""
                    SLSV.T_ACK_DATE = ""
                    SLSV.T_BALE_NO_INT = 0
                    SLSV.T_DL_NAME = ""
                    SLSV.T_TDS_PER = 0
                    SLSV.T_TDS_AMT = 0
                    SLSV.T_BOOK_NAME = combobook.Text
                    ' The creation stamp uses the local clock, formatted by DateTime.ToString in
                    ' the current culture. T_CREATED_BY takes the form's mono value, trimmed.
                    Dim time = DateTime.Now
                    SLSV.T_CREATED_BY = mono.ToString.Trim
                    SLSV.T_CREATED_TIME = time.ToString
                    time = Nothing

                    ' ADD ROW TO DGV1
                    Dgv1.Rows.Clear()
                    ' Dgv1 was cleared just before this, so the grid passed with this bill holds
                    ' only its own lines. u is the grid row index and follows each product's
                    ' position in allProducts.
                    Dim getItemCode As String = Nothing
                    Dim u As Integer = 0
                    For Each product As Product In allProducts
                        Dim itemName = product.product
                        ' Each product name is matched to an item code within the company. An
                        ' unknown name gives item code 0; the line is still added, not skipped.
                        dt = QueryToDataTable("SELECT ITEM_CODE FROM MST_IT_MAST WHERE CO_PATH = '" & Co_Path & "' AND ITEM_NAME='" & Replace(itemName, "'", "''") & "'")
                        If dt.Rows.Count > 0 Then
                            getItemCode = Val(dt.Rows(0).Item("ITEM_CODE").ToString)
                        Else
                            getItemCode = 0
                        End If
                        '-----------------------------------------------------------------------------------------------------------------------
                        Dgv1.Rows.Add()
                        Dgv1("col_item_cd", u).Value = getItemCode
                        Dgv1("col_rem1", u).Value = ""
                        Dgv1("col_rem2", u).Value = ""
                        Dgv1("col_rem3", u).Value = ""
                        Dgv1("col_rem4", u).Value = ""
                        Dgv1("col_rem5", u).Value = ""
                        Dgv1("col_fold", u).Value = 0
                        Dgv1("col_cut", u).Value = 0

                        If combounit.SelectedItem = "Pcs" Then
                            Dgv1("col_pcs", u).Value = product.quantities
                            Dgv1("col_qty", u).Value = 0
                            Dgv1("col_kgs", u).Value = 0
                        ElseIf combounit.SelectedItem = "Mtrs" Then
                            Dgv1("col_pcs", u).Value = 0
                            Dgv1("col_qty", u).Value = product.quantities
                            Dgv1("col_kgs", u).Value = 0
                        ElseIf combounit.SelectedItem = "Kgs" Then
                            Dgv1("col_pcs", u).Value = 0
                            Dgv1("col_qty", u).Value = 0
                            Dgv1("col_kgs", u).Value = product.quantities
                        End If

                        Dgv1("col_qty1", u).Value = 0

                        Dgv1("col_rate", u).Value = product.price
                        ' The line amount is the product's lossProfit value, not price times
                        ' quantity. The same value is the base for the GST amounts computed below.
                        Dgv1("col_amt", u).Value = product.lossProfit
                        ' The unit codes are 1 for Pcs, 2 for Mtrs and 3 for Kgs, the same mapping
                        ' the Sales Order path writes as UNIT_CODE. With no unit selected, the
                        ' cell stays empty.
                        If combounit.SelectedItem = "Pcs" Then
                            Dgv1("col_unit_cd", u).Value = 1  'Nos = Pcs
                        ElseIf combounit.SelectedItem = "Mtrs" Then
                            Dgv1("col_unit_cd", u).Value = 2  'Mtrs
                        ElseIf combounit.SelectedItem = "Kgs" Then
                            Dgv1("col_unit_cd", u).Value = 3  'Kgs
                        End If
                        Dgv1("col_adls_p1", u).Value = 0
                        Dgv1("col_adls_a1", u).Value = 0
                        Dgv1("col_adls_p2", u).Value = 0
                        Dgv1("col_adls_a2", u).Value = 0
                        Dgv1("col_vat_p1", u).Value = 0
                        Dgv1("col_vat_a1", u).Value = 0
                        Dgv1("col_vat_p2", u).Value = 0
                        Dgv1("col_vat_a2", u).Value = 0
                        Dgv1("col_rem6", u).Value = ""
                        Dgv1("Col_entno", u).Value = Nothing
                        Dgv1("Col_ent_srno", u).Value = Nothing
                        Dgv1("col_stk_cp", u).Value = ""
                        ' Same-state lines compute SGST and CGST from the line amount at half the
                        ' rate each: lossProfit 1000 at GstPer 18 gives 90 + 90, a total of 180.
                        ' IGST lines take the even share F instead, so their tax does not depend
                        ' on the line amount.
                        If Co_State_Code = gstatecode Then

                            Dgv1("col_sgst_p", u).Value = a
                            Dgv1("col_sgst_a", u).Value = product.lossProfit * a / 100
                            Dgv1("col_cgst_p", u).Value = C
                            Dgv1("col_cgst_a", u).Value = product.lossProfit * C / 100
                            Dgv1("col_igst_p", u).Value = 0
                            Dgv1("col_igst_a", u).Value = 0
                            Dgv1("col_tot_gst_p", u).Value = a + C
                            Dgv1("col_tot_gst_a", u).Value = product.lossProfit * getGstPer / 100
                        Else
                            Dgv1("col_sgst_p", u).Value = 0
                            Dgv1("col_sgst_a", u).Value = 0
                            Dgv1("col_cgst_p", u).Value = 0
                            Dgv1("col_cgst_a", u).Value = 0
                            Dgv1("col_igst_p", u).Value = E1
                            Dgv1("col_igst_a", u).Value = F
                            Dgv1("col_tot_gst_p", u).Value = E1
                            Dgv1("col_tot_gst_a", u).Value = F
                        End If
                        ' The discount cells are set to empty strings, not 0.
                        Dgv1("col_dis_per1", u).Value = ""
                        Dgv1("col_dis_amt1", u).Value = ""
                        Dgv1("col_dis_amt2", u).Value = ""
                        Dgv1("col_dis_per2", u).Value = ""
                        u = u + 1
                    Next

                    'SAVE TO DATABASE
                    Dim save = SaveData_ROLL_SALESEntry(SLSV, Dgv1)                    'Save Data
                    SLSV = Nothing
                    ' A result of 0 from SaveData_ROLL_SALESEntry means failure. It clears
                    ' allSaved and skips the online status update, so the online record stays
                    ' unexported and can be picked again.
                    If save = 0 Then
                        MsgBox("SomeThing Went Wrong In Bill No." & getOrderno)
                        allSaved = False
                    Else
                        'If save then update status to exported
                        Dim request As HttpWebRequest = WebRequest.Create(If(ConfigurationManager.AppSettings("SetStatusUrl"), "https://apps.service.example/applogin/setStatusAsExported.php"))
                        request.Method = "POST"
                        request.ContentType = "application/x-www-form-urlencoded"

                        Dim postData As String = "dbid=" + CStr(R.Cells("DbId").Value)
                        Dim byteData() As Byte = Encoding.ASCII.GetBytes(postData)

                        ' BeginInvoke queues the label change on the label's UI thread instead of
                        ' setting it inline.
                        lbl_Status.BeginInvoke(Sub()
                                                   lbl_Status.Text = "Updating Status Online.."
                                               End Sub)
                        ' Failures of the status call are caught here and only reported. The bill
                        ' is already saved locally, so allSaved stays unchanged.
                        Try
                            Using requestStream As Stream = request.GetRequestStream()
                                'Send the Data.
                                requestStream.Write(byteData, 0, byteData.Length)
                            End Using

                            ' GetResponse waits for the server's reply. The body is read in full
                            ' as text before the response is closed.
                            Dim response As HttpWebResponse = request.GetResponse()
                            Dim myJsonresponse As String = New StreamReader(response.GetResponseStream()).ReadToEnd()
                            response.Close()

                            ' Parse the JSON response
                            Dim statusResponse As JObject = JObject.Parse(myJsonresponse)
                            ' Check if the status was updated
                            Dim status As String = statusResponse("status")
                            ' The reply must be JSON with a "status" field, and only the exact
                            ' text "success" counts. Anything else is reported as unchanged, while
                            ' the local save stands.
                            If status = "success" Then
                                Console.WriteLine("success")
                            Else
                                MsgBox("Data ImportStatus Not Changed.")
                            End If
                        Catch ex As Exception
                            MsgBox(ex.Message & ex.StackTrace)
                        End Try
                    End If
                Next
                ' The success message appears only when no ticked row failed. Each failed bill was
                ' already reported in its own message box.
                If allSaved Then MsgBox("Data Updated Sucessfully.", vbInformation)

                'DGV1 FILLED WITH DATA SELECTED FROM ONLINE DGV
                'GET THE CO_PATH (CO_CODE) AND SAVE TO SOFTWARE SELECTED/SPECIFIC COMPANY

                'CREATE OBJECT SET Obj_T_Sales FROM CHEKED/SELECTED ROW IN grdOnline
                'USE SaveData_ROLL_SALESEntry FOR SAVING INTO SOFTWARE

                '-----------------------------------Sales Order Import 
            ElseIf ComboType.SelectedItem = "Sales Order" Then
                ' TableName and TABLE_NAME_DTL are form-level fields. TableName is passed to
                ' GetMaxID below to pick the next ENT_NO in I_SL_ORDER.
                TableName = "I_SL_ORDER"
                TABLE_NAME_DTL = "I_SL_ORD_IT"

                ' Dgv1 gets the same layout as on the Sales path. This path writes its rows with
                ' SQL directly, though, and does not fill Dgv1.
                Dim columns As List(Of DataGridViewColumn) = New List(Of DataGridViewColumn)()
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_item_cd", .HeaderText = "Item Code", .Width = 100})        'Item_Code
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_rem1", .HeaderText = "Remark 1", .Width = 100})            'Item_Remark
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_rem2", .HeaderText = "Remark 2", .Width = 100})            'Item_Remark
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_rem3", .HeaderText = "Remark 3", .Width = 100})            'Item_Remark
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_rem4", .HeaderText = "Remark 4", .Width = 100})            'Item_Remark
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_rem5", .HeaderText = "Remark 5", .Width = 100})            'Item_Remark
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_fold", .HeaderText = "Fold", .Width = 50})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_cut", .HeaderText = "Cut", .Width = 50})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_pcs", .HeaderText = "PCS", .Width = 50})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_qty", .HeaderText = "Quantity", .Width = 75})            'Item_Qty
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_qty1", .HeaderText = "Quantity 1", .Width = 75})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_kgs", .HeaderText = "KGS", .Width = 50})               'Item_Kgs
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_rate", .HeaderText = "Rate", .Width = 75})               'Item_Rate
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_amt", .HeaderText = "Amount", .Width = 100})              'Item_Amt
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_unit_cd", .HeaderText = "Unit Code", .Width = 75})                'Item_Unit
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_adls_p1", .HeaderText = "ADLS P1", .Width = 75})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_adls_a1", .HeaderText = "ADLS A1", .Width = 75})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_adls_p2", .HeaderText = "ADLS P2", .Width = 75})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_adls_a2", .HeaderText = "ADLS A2", .Width = 75})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_vat_p1", .HeaderText = "VAT P1", .Width = 75})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_vat_a1", .HeaderText = "VAT A1", .Width = 75})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_vat_p2", .HeaderText = "VAT P2", .Width = 75})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_vat_a2", .HeaderText = "VAT A2", .Width = 75})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_rem6", .HeaderText = "Remark 6", .Width = 100})            'Item_Remark
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "Col_entno", .HeaderText = "Entry No", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "Col_ent_srno", .HeaderText = "Entry SR No", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_stk_cp", .HeaderText = "STOCK_CP", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_chadti", .HeaderText = "Chadti", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_mrp", .HeaderText = "Mrp", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_xx_ent_no", .HeaderText = "xx Ent No", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_xx_sr_no", .HeaderText = "xx Sr No", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_net_amt", .HeaderText = "Net.Amt", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_rt_pcs", .HeaderText = "Rt.Pcs", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_bl_pcs", .HeaderText = "Bl.Pcs", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_fold_per", .HeaderText = "Fold.Per", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_fold_amt", .HeaderText = "Fold.Amt", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_stock_cp", .HeaderText = "Stock.CP", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_pu_code", .HeaderText = "PU_CODE", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_pu_billno", .HeaderText = "PU_BILLNO", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_pu_sralno", .HeaderText = "PU_SRALNO", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_pu_lessper1", .HeaderText = "PU_LESSPER1", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_pu_lessamt1", .HeaderText = "PU_LESSAMT1", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_sgst_p", .HeaderText = "SGST_P", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_sgst_a", .HeaderText = "SGST_A", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_cgst_p", .HeaderText = "CGST_P", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_cgst_a", .HeaderText = "CGST_A", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_igst_p", .HeaderText = "IGST_P", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_igst_a", .HeaderText = "IGST_A", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_tot_gst_p", .HeaderText = "TOT_GST_P", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_tot_gst_a", .HeaderText = "TOT_GST_A", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_dis_per1", .HeaderText = "DIS_PER1", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_dis_amt1", .HeaderText = "DIS_AMT1", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_dis_per2", .HeaderText = "DIS_PER2", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_dis_amt2", .HeaderText = "DIS_AMT2", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_rd_rate1", .HeaderText = "RD_RATE1", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_rd_amt1", .HeaderText = "RD_AMT1", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_add_per1", .HeaderText = "RD_AMT1", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_add_amt1", .HeaderText = "col_add_amt1", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_net_mrp", .HeaderText = "col_net_mrp", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_ref_chlnno", .HeaderText = "col_ref_chlnno", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_net_mrp", .HeaderText = "col_net_mrp", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_ref_ordno", .HeaderText = "col_ref_ordno", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_it_bale", .HeaderText = "col_it_bale", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_hsnCd", .HeaderText = "col_hsnCd", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_cess_p", .HeaderText = "col_cess_p", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_cess_a", .HeaderText = "col_cess_a", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_amt", .HeaderText = "col_amt", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_tot_gst_a", .HeaderText = "col_tot_gst_a", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_GRS_PCS", .HeaderText = "col_GRS_PCS", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_GRS_KGS", .HeaderText = "col_GRS_KGS", .Width = 100})
                columns.Add(New DataGridViewTextBoxColumn With {.Name = "col_LESS_KGS", .HeaderText = "col_LESS_KGS", .Width = 100})
                For Each column As DataGridViewColumn In columns
                    Dgv1.Columns.Add(column)
                Next


                ' As in Sales, a failing row clears allSaved and the loop moves on. Here, a
                ' failure inside the transaction also rolls back everything written for that
                ' order.
                Dim allSaved As Boolean = True
                For Each R As DataGridViewRow In DataGridView1.Rows
                    If R.IsNewRow Then Continue For

                    'Check if checkbox is checked
                    Dim chk = TryCast(R.Cells("Select"), DataGridViewCheckBoxCell)
                    If (chk Is Nothing OrElse Not CBool(chk.Value)) Then
                        Continue For
                    End If

                    'Fields From OnlineAssist DB

                    Dim getOrderno As String = R.Cells("Ord No").Value
                    Dim getBillDate As String = R.Cells("Bill Date").Value
                    Dim getCompany As String = R.Cells("Company").Value
                    Dim getPartyName As String = R.Cells("Party").Value
                    Dim getBrokerName As String = R.Cells("Broker").Value
                    Dim getSubTotal As String = R.Cells("SubTotal").Value
                    Dim getGstPer As String = R.Cells("GstPer").Value
                    Dim getGstAmt As String = R.Cells("GstAmt").Value
                    Dim getTotDiscount As String = R.Cells("TotDiscount").Value
                    Dim getTotAmount As String = R.Cells("TotAmount").Value
                    Dim getRemark As String = R.Cells("Remark").Value
                    Dim getDetailJson As String = R.Cells("Products").Value
                    Dim UserId As String = R.Cells("User Id").Value
                    Dim UserMo As String = R.Cells("User Mo").Value
                    Dim CreatedAt As String = R.Cells("Created Time").Value
                    Dim ImportStatus As String = R.Cells("ImportStatus").Value


                    Dim json As String = getDetailJson
                    ' The order lines come from the Products JSON in the same way as on the Sales
                    ' path.
                    Dim allProducts As List(Of Product) = JsonConvert.DeserializeObject(Of List(Of Product))(json)
                    '-------------------------------------------------------------------------------------------------------------------------------------
                    Dim dt As Object = Nothing
                    ' The company lookup matches the Sales path. A missing company reports the
                    ' order number and skips the row before any connection is opened.
                    dt = QueryToDataTable("SELECT CO_STATE_CODE,CO_PATH,CO_CODE,CO_NW_GST_NO from J_COMPANY WHERE FROM_YEAR_INT= '" & ccc_from_year & "' AND CO_NAME = '" & Replace(getCompany, "'", "''") & "'")
                    If dt.Rows.Count > 0 Then
                        Co_State_Code = dt.Rows(0).Item("CO_STATE_CODE").ToString
                        Co_Gst_No = dt.Rows(0).Item("CO_NW_GST_NO").ToString
                        Co_Path = dt.Rows(0).Item("CO_PATH").ToString
                        Co_Code = dt.Rows(0).Item("CO_CODE").ToString
                    Else
                        MsgBox("SomeThing Went Wrong In Bill No." & getOrderno)
                        allSaved = False
                        Continue For
                    End If


                    '----------------------------------Bottom Section
                    dt = Nothing
                    Dim getPartyAcName As String = R.Cells("Party").Value


                    ' The party's account, state and type codes are taken together, with 0 for all
                    ' three when the party is missing. gstatecode drives the tax split below.
                    dt = QueryToDataTable("SELECT AC_CODE,STATE_CODE,TY_CODE FROM MST_AC_MAST WHERE CO_PATH = '" & Co_Path & "' AND AC_NAME='" & Replace(getPartyAcName, "'", "''") & "'")
                    Dim gstatecode As String
                    Dim b As String
                    Dim S As String
                    If dt.Rows.Count > 0 Then
                        b = Val(dt.Rows(0).Item("AC_CODE").ToString)
                        gstatecode = Val(dt.Rows(0).Item("STATE_CODE").ToString)
                        S = Val(dt.Rows(0).Item("TY_CODE").ToString)
                    Else
                        b = 0
                        gstatecode = 0
                        S = 0
                    End If

                    Dim getBrokerAcName As String = R.Cells("Broker").Value

                    Dim dt1 As Object = Nothing
                    ' A broker who is not found in the company gives BR_CODE 0 on the order
                    ' header.
                    dt1 = QueryToDataTable("SELECT AC_CODE FROM MST_AC_MAST WHERE CO_PATH = '" & Co_Path & "' AND AC_NAME='" & Replace(getBrokerAcName, "'", "''") & "'")
                    Dim BR_CODE As String

                    If dt1.Rows.Count > 0 Then
                        BR_CODE = Val(dt1.Rows(0).Item("AC_CODE").ToString)
                    Else
                        BR_CODE = 0
                    End If

                    ' Sums the order's total quantity. It starts as Nothing and late-bound
                    ' addition treats that as zero, so quantities 4 and 6 give 10.
                    Dim qtyN As Object = Nothing
                    For Each product As Product In allProducts
                        qtyN += product.quantities
                    Next

                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                    Dim a As Decimal = 0
                    Dim B1 As Decimal = 0
                    Dim C As Decimal = 0
                    Dim D As Decimal = 0
                    Dim E1 As Decimal = 0
                    Dim F As Decimal = 0

                    ' Rates split as on the Sales path. Here B1 and D are also divided by the
                    ' product count, so GstAmt 180 over three products gives 30 each. F is the
                    ' per-product IGST share, as before.
                    If Co_State_Code = gstatecode Then
                        a = getGstPer / 2 'SGST PER
                        B1 = (getGstAmt / 2) / allProducts.Count 'SGST AMT
                        C = getGstPer / 2 'CGST PER
                        D = (getGstAmt / 2) / allProducts.Count 'CGST AMT
                    Else
                        E1 = getGstPer 'IGST PER
                        F = getGstAmt / allProducts.Count 'IGST AMT
                    End If

                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                    Dim getNtNo As Integer = GetMaxID(TableName, "ENT_NO") + 1
                    ' getNtNo, computed just above as one more than the highest ENT_NO that
                    ' GetMaxID reports for I_SL_ORDER (57 gives 58), is the entry number shared by
                    ' the header and all its item rows. The connection string is built from the
                    ' form's server, database and login fields.
                    Dim constr As String
                    constr = "Data Source=" & server & ";Initial Catalog=" & dbname & ";User ID=" & user & ";Password=" & pass & ";Connect Timeout=30"
                    Dim cn As New SqlConnection(constr)
                    Dim sda As New SqlDataAdapter
                    Dim sdc As New SqlCommandBuilder
                    Dim cmd As SqlCommand = cn.CreateCommand
                    ' Each order gets its own connection and transaction. The header insert, the
                    ' due-date update and every item insert either all commit or all roll back.
                    cn.Open()
                    Dim tran As SqlTransaction
                    tran = cn.BeginTransaction()

                    Try
                        Dim sql As String
                        cmd.Transaction = tran
                        cmd.CommandType = CommandType.Text
                        Dim colit_qty As String
                        Dim colit_pcs As String
                        Dim colit_kgs As String

                        colit_qty = 0
                        colit_pcs = 0
                        colit_kgs = 0


                        ' Puts the order's total quantity into pieces, metres or kilograms,
                        ' according to combounit. With no match, all three stay 0.
                        If combounit.SelectedItem = "Pcs" Then
                            colit_pcs = qtyN
                        ElseIf combounit.SelectedItem = "Mtrs" Then
                            colit_qty = qtyN
                        ElseIf combounit.SelectedItem = "Kgs" Then
                            colit_kgs = qtyN
                        End If

                        ' The header insert passes text values as parameters (@co_path,
                        ' @ncbill_no, @bill_date) and concatenates numbers in through Val. ord_no
                        ' repeats the order number, ord_date repeats the bill date, Open_Close is
                        ' "O", and amt_1 holds the total discount in the first "-" slot.
                        sql = "insert into I_SL_ORDER "
                        sql += vbLf & "       (co_path              ,ent_no               ,tr_code                   ,ncbill_no,haste,dl_code      ,ac_code    ,br_code  ,trns_code   ,st_code    ,ty_code       ,to_pcs,      to_qty  ,to_qty1 ,to_kgs          ,sub_tot          ,net_tot          ,round_off   ,due_days  ,remark_1  ,remark_2               ,per_1    ,per_2  ,per_3 ,per_4  ,per_5             ,per_6      ,pm_1 ,pm_2 ,pm_3,pm_4 ,pm_5,pm_6,amt_1           ,amt_2        ,amt_3          ,amt_4 ,         amt_5         ,amt_6        ,t_add          ,t_less  ,sgc ,bill_date ,Open_Close,lot_no,ord_no ,ord_date           ) "
                        sql += vbLf & " values(@co_path," & getNtNo & ",0,@ncbill_no,'',0," & b & "," & BR_CODE & ",0,0," & Val(S) & "," & colit_pcs & "," & colit_qty & ",0," & colit_kgs & "," & Val(getSubTotal) & "," & Val(getTotAmount) & "," & Val(0) & "," & Val(0) & ",'','',"
                        sql += Val(0) & "," & Val(0) & "," & Val(0) & "," & Val(0) & "," & Val(0) & "," & Val(0) & ",'-','-','+','+','+','+',"
                        sql += Val(getTotDiscount) & "," & Val(0) & "," & Val(0) & "," & Val(0) & "," & Val(0) & "," & Val(0) & "," & Val(0) & "," & Val(0) & ",'',@bill_date,'O','',@ncbill_no,@bill_date) "
                        cmd.Parameters.AddWithValue("@co_path", If(Co_Path, ""))
                        cmd.Parameters.AddWithValue("@ncbill_no", If(getOrderno, ""))
                        cmd.Parameters.AddWithValue("@bill_date", If(getBillDate, ""))
                        ' @it_disc1 is added now with an empty value so the same command can reuse
                        ' it for each item insert below, where its value is replaced for each
                        ' product. The header SQL does not reference it.
                        cmd.Parameters.AddWithValue("@it_disc1", "")
                        cmd.CommandText = sql
                        cmd.ExecuteNonQuery()

                        ' Sets due_date to the bill date in a separate statement, storing NULL
                        ' only when the bill-date text is literally "NULL". It targets the row
                        ' just inserted, by CO_PATH and ENT_NO.
                        cmd.CommandText = "update I_SL_ORDER set " &
                                          "due_date=case when @bill_date='NULL' then null " &
                                          "else @bill_date " &
                                          "end where " &
                                          "CO_PATH = @co_path " &
                                          "And ent_no = " & getNtNo & ""

                        cmd.ExecuteNonQuery()

                        Dim getItemCode As String = Nothing
                        Dim i2 As Integer = 0
                        For Each Product As Product In allProducts
                            Dim itemName = Product.product
                            ' Each product name is matched to an item code within the company. An
                            ' unknown name gives item code 0 and still inserts the line.
                            dt = QueryToDataTable("SELECT ITEM_CODE FROM MST_IT_MAST WHERE CO_PATH = '" & Co_Path & "' AND ITEM_NAME='" & Replace(itemName, "'", "''") & "'")
                            If dt.Rows.Count > 0 Then
                                getItemCode = Val(dt.Rows(0).Item("ITEM_CODE").ToString)
                            Else
                                getItemCode = 0
                            End If
                            Dim getItemQty As String = 0
                            Dim getItemKgs As String = 0
                            Dim getItemPcs As String = 0

                            Dim getsgst_p As String = 0
                            Dim getsgst_a As String = 0
                            Dim getcgst_p As String = 0

                            Dim getcgst_a As String = 0
                            Dim getigst_p As String = 0
                            Dim getigst_a As String = 0
                            Dim gettot_gst_p As String = 0

                            Dim gettot_gst_a As String = 0

                            Dim UNIT_CODE As Integer
                            ' The variable names are crossed with their columns. For Pcs, the
                            ' quantity is held in getItemQty, which the insert writes to it_pcs
                            ' and stk_pcs. For Mtrs, it is held in getItemPcs, written to it_qty
                            ' and stk_qty. Kgs goes to it_kgs. With no unit selected, UNIT_CODE
                            ' stays 0 and all quantities stay 0.
                            If combounit.SelectedItem = "Pcs" Then
                                getItemQty = Product.quantities
                                UNIT_CODE = 1
                            ElseIf combounit.SelectedItem = "Mtrs" Then
                                getItemPcs = Product.quantities
                                UNIT_CODE = 2
                            ElseIf combounit.SelectedItem = "Kgs" Then
                                getItemKgs = Product.quantities
                                UNIT_CODE = 3
                            End If
                            ' Line GST mirrors the Sales grid. Same-state lines take half the rate
                            ' each on lossProfit, so 1000 at 18 gives 90 SGST, 90 CGST and 180 in
                            ' total. Other lines take the full rate as IGST, with the even share F
                            ' as the amount.
                            If Co_State_Code = gstatecode Then
                                getsgst_p = a
                                getsgst_a = Product.lossProfit * a / 100
                                getcgst_p = C
                                getcgst_a = Product.lossProfit * C / 100
                                getigst_p = 0
                                getigst_a = 0
                                gettot_gst_p = a + C
                                gettot_gst_a = Product.lossProfit * getGstPer / 100
                            Else
                                getsgst_p = 0
                                getsgst_a = 0
                                getcgst_p = 0
                                getcgst_a = 0
                                getigst_p = E1
                                getigst_a = F
                                gettot_gst_a = F
                                gettot_gst_p = E1
                            End If
                            '-----------------------------------------------------------------------------------------------------------------------
                            Dim sql1 As String
                            ' sr_no numbers the lines from 1 in product order. Each line carries
                            ' the order's ENT_NO and tr_type "SL", takes the product price as its
                            ' rate, and uses lossProfit as both it_amount and IT_TAXABLE. Stock
                            ' quantities equal the line quantities, and STOCK_CP is "P".
                            sql1 = "insert into I_SL_ORD_IT "
                            sql1 += vbLf & "       (co_path              ,ent_no   ,tr_code                     ,tr_type,sr_no      ,ncbill_no    ,bill_date        ,item_code              ,it_disc1     ,it_disc2,it_disc3,it_disc4,it_disc5,it_disc6,it_fld,it_cut ,it_pcs       ,it_qty      ,it_qty1          ,it_kgs     ,it_rate                   ,it_mrp      ,unit_code            ,it_amount                   ,disc_per1           ,disc_amt1      ,disc_per2    ,disc_amt2  ,vat_per1 ,vat_amt1      ,sgc        ,iss_pcs  ,iss_qty     ,stk_pcs                   ,stk_qty             ,STOCK_CP  ,RD_RATE1   ,RD_AMT1       ,DIS_PER1       ,DIS_AMT1        ,DIS_PER2         ,DIS_AMT2  ,ADD_PER1  ,ADD_AMT1,SGST_P                       ,SGST_A           ,CGST_P           ,CGST_A            ,IGST_P         ,IGST_A         ,TOT_GST_P        ,TOT_GST_A             ,IT_ADLS       ,IT_TAXABLE                                ,IT_ROUND         ,IT_FINAL                                            ,it_bale          )"
                            sql1 += vbLf & " values(@co_path," & getNtNo & ",0,'SL'" & "    ," & i2 + 1 & ",@ncbill_no,@bill_date," & Val(getItemCode) & ",@it_disc1,'','','','','',"
                            sql1 += Val(0) & "," & Val(0) & "," & Val(getItemQty) & "," & Val(getItemPcs) & "," & Val(0) & "," & Val(getItemKgs) & "," & Val(Product.price) & "," & Val(0) & "," & Val(UNIT_CODE) & "," & Val(Product.lossProfit) & "," & Val(0) & "," & Val(0) & ","
                            sql1 += Val(0) & "," & Val(0) & "," & Val(0) & "," & Val(0) & ",'',"
                            sql1 += Val(0) & "," & Val(0) & "," & Val(getItemQty) - Val(0) & "," & Val(getItemPcs) - Val(0) & ",'P'," & Val(0) & "," & Val(0) & "," & Val(0) & "," & Val(0) & "," & Val(0) & "," & Val(0) & "," & Val(0) & "," & Val(0) & "," & Val(getsgst_p) & "," & Val(getsgst_a) & "," & Val(getcgst_p) & "," & Val(getcgst_a) & "," & Val(getigst_p) & "," & Val(getigst_a) & "," & Val(gettot_gst_p) & "," & Val(gettot_gst_a) & "," & Val(0) & "," & Val(Product.lossProfit) & "," & Val(0) & "," & Val(0) & "," & Val(0) & ")"
                            ' Reuses the parameter added before the header insert. The description
                            ' falls back to an empty string when productdesc is null.
                            cmd.Parameters("@it_disc1").Value = If(Product.productdesc, "")
                            cmd.CommandText = sql1
                            cmd.ExecuteNonQuery()
                            i2 += 1
                        Next
                        ' The commit happens before the online status call, so a failing status
                        ' update never undoes the saved order.
                        tran.Commit()

                        ' The same status POST as on the Sales path, carrying this row's DbId. It
                        ' runs only once the order has committed.
                        Dim request As HttpWebRequest = WebRequest.Create(If(ConfigurationManager.AppSettings("SetStatusUrl"), "https://apps.service.example/applogin/setStatusAsExported.php"))
                        request.Method = "POST"
                        request.ContentType = "application/x-www-form-urlencoded"

                        Dim postData As String = "dbid=" + CStr(R.Cells("DbId").Value)
                        Dim byteData() As Byte = Encoding.ASCII.GetBytes(postData)

                        lbl_Status.BeginInvoke(Sub()
                                                   lbl_Status.Text = "Updating Status Online.."
                                               End Sub)
                        ' Errors in the status call are caught here, so they do not reach the
                        ' outer Catch and its Rollback.
                        Try
                            Using requestStream As Stream = request.GetRequestStream()
                                'Send the Data.
                                requestStream.Write(byteData, 0, byteData.Length)
                            End Using

                            Dim response As HttpWebResponse = request.GetResponse()
                            Dim myJsonresponse As String = New StreamReader(response.GetResponseStream()).ReadToEnd()
                            response.Close()

                            ' Parse the JSON response
                            Dim statusResponse As JObject = JObject.Parse(myJsonresponse)
                            ' Check if the status was updated
                            Dim status As String = statusResponse("status")
                            ' Only "success" counts. Otherwise the saved order stays in place and
                            ' the user is told the online status did not change.
                            If status = "success" Then
                                Console.WriteLine("success")
                            Else
                                MsgBox("Data ImportStatus Not Changed.")
                            End If
                        Catch ex As Exception
                            MsgBox(ex.Message & ex.StackTrace)
                        End Try

                    Catch ex As Exception
                        ' Any error in the inserts undoes this order's header and items, marks the
                        ' run as not fully saved, and shows the order number with the error. The
                        ' loop then continues with the next row.
                        tran.Rollback()
                        allSaved = False
                        MsgBox("SomeThing Went Wrong In Bill No." & getOrderno & vbNewLine & ex.Message & ex.StackTrace)
                    Finally
                        ' Closes this order's connection whether it committed or rolled back,
                        ' since a new connection is opened for every row.
                        If Not cn Is Nothing Then
                            cn.Close()
                            cn = Nothing
                        End If
                    End Try
                Next
                ' Success is announced only when every ticked order was saved.
                If allSaved Then MsgBox("Data Updated Sucessfully.", vbInformation)

            End If
        End If
    End Sub
End Class
