' Reads a starting id from a text box when the box loses focus. On each type choice, it loads that
' table's rows from the online MySQL database into a grid, after a check box column, and refills
' the book combo box. The query uses the dbid field as it was last parsed, or 0 if it was never
' set.
Partial Public Class Online_Data_Import_Export
    Inherits System.Windows.Forms.Form

    Friend WithEvents TxtDbId As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Stays 0 until TxtDbId is first left; CInt raises an exception on text it cannot convert,
    ''' leaving the earlier value.
    ''' </summary>
    Dim dbid As Integer
    Private Sub TxtDbId_Leave(sender As Object, e As EventArgs) Handles TxtDbId.Leave
        dbid = CInt(TxtDbId.Text)
    End Sub

    ''' <summary>
    ''' Lists the chosen type's entries of the online database from dbid on, after a Select check
    ''' box, and the Evraro book accounts for combobook.
    ''' </summary>
    Private Sub ComboType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboType.SelectedIndexChanged
        Dim entries As New DataTable
        ' The port falls back to 3306 when OnlineDbPort is not set.
        Using con = MySqlConnFactory.Create(ConfigurationManager.AppSettings("OnlineDbServer"), CInt(If(ConfigurationManager.AppSettings("OnlineDbPort"), "3306")),
                                            ConfigurationManager.AppSettings("OnlineDbName"), ConfigurationManager.AppSettings("OnlineDbUser"), ConfigurationManager.AppSettings("OnlineDbPassword"))
            ' The table name comes from SelectedIndex: 0 gives slip_entry, 1 sales, 2 sales_order.
            Using adapter As New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM " & {"slip_entry", "sales", "sales_order"}(ComboType.SelectedIndex) & " WHERE DbId >= @dbid ORDER BY DbId", con)
                adapter.SelectCommand.Parameters.AddWithValue("@dbid", dbid)
                adapter.Fill(entries)
            End Using
        End Using
        ' Detaching the source first lets Clear remove the old generated columns, so Select is
        ' added again as the first column.
        DataGridView1.DataSource = Nothing
        DataGridView1.Columns.Clear()
        DataGridView1.Columns.Add(New DataGridViewCheckBoxColumn With {.Name = "Select", .HeaderText = "Select"})
        DataGridView1.DataSource = entries
        combobook.DisplayMember = "AC_NAME"
        combobook.ValueMember = "AC_CODE"
        ' Only accounts with a non-empty BOOK_CD are listed, with duplicates removed and sorted by
        ' name.
        combobook.DataSource = QueryToFillComboBox("SELECT DISTINCT AC_CODE, AC_NAME FROM MST_AC_MAST WHERE BOOK_CD <> '' ORDER BY AC_NAME")
    End Sub
End Class
