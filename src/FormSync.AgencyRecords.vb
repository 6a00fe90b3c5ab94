' Declares, for the sync form, a balloon tooltip on the sync button and a set of nested record
' classes that only hold values. Each record pairs header fields with a billDetails list of row
' objects. Every property is a String, so numbers and dates travel as text, and any parsing is
' left to the code that reads them.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports Newtonsoft.Json

Partial Public Class FormSync
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The handler runs on every hover and sets IsBalloon each time before the text. SetToolTip
    ''' replaces whatever text Btn_Sync had, so repeated hovers keep a single tooltip.
    ''' </summary>
    Private Sub Btn_Sync_MouseHover(sender As Object, e As EventArgs) Handles Btn_Sync.MouseHover
        ToolTip1.IsBalloon = True
        ToolTip1.SetToolTip(Btn_Sync, "Click To Sync Online Server")
    End Sub

    ''' <summary>
    ''' A header record whose rows sit in billDetails. That list is never created here, so it stays
    ''' Nothing until assigned, and callers that loop over it must check for Nothing first.
    ''' </summary>
    Public Class EVRARO_AG_PCORDER
        Public Property IDE As String
        Public Property BUY As String
        Public Property YR As String
        Public Property COP As String
        Public Property ENT As String
        Public Property BCD As String
        Public Property SUP As String
        Public Property DL As String
        Public Property FRM As String
        ''' <summary>
        ''' ON is written in brackets because On is a Visual Basic keyword. The brackets change only
        ''' the syntax, so the property name is still ON.
        ''' </summary>
        Public Property [ON] As String
        Public Property DT As String
        Public Property billDetails As List(Of EVRARO_AG_PCORDER_BillDetail)
    End Class

    ''' <summary>
    ''' This is one row inside EVRARO_AG_PCORDER.billDetails, and each value in it is held as text.
    ''' </summary>
    Public Class EVRARO_AG_PCORDER_BillDetail
        Public Property SR As String
        Public Property IT As String
        Public Property UN As String
        Public Property BP As String
        Public Property BQ As String
        Public Property R1 As String
        Public Property OP As String
        Public Property SQ As String
        Public Property SP As String
        Public Property OPS As String
        Public Property IR As String
        Public Property IA As String
        Public Property SC As String
    End Class

    ''' <summary>
    ''' This record follows the same header-plus-rows shape, and its billDetails list likewise
    ''' starts out as Nothing.
    ''' </summary>
    Public Class EVRARO_AG_BILLREC
        Public Property IDE As String
        Public Property COP As String
        Public Property ENT As String
        Public Property SRNO As String
        Public Property CM As String
        Public Property billDetails As List(Of EVRARO_AG_BILLREC_BillDetail)
    End Class

    Public Class EVRARO_AG_BILLREC_BillDetail
        Public Property YR As String
        Public Property RD As String
        Public Property BD As String
        Public Property RA As String
        Public Property BL As String
        Public Property BA As String
        Public Property AD As String
        Public Property RG As String
        Public Property RTD As String
        Public Property D As String
        Public Property BC As String
        Public Property I As String
        Public Property O As String
        Public Property A As String
    End Class

    ''' <summary>
    ''' This header also carries YR, and its rows are EVRARO_AG_DET_BillDetail objects, each value
    ''' held as text.
    ''' </summary>
    Public Class EVRARO_AG_DET
        Public Property IDE As String
        Public Property COP As String
        Public Property ENT As String
        Public Property YR As String
        Public Property TRC As String
        Public Property billDetails As List(Of EVRARO_AG_DET_BillDetail)
    End Class

    Public Class EVRARO_AG_DET_BillDetail
        Public Property SR As String
        Public Property DES As String
        Public Property IT As String
        Public Property RET As String
        Public Property MTS As String
        Public Property CUT As String
        Public Property PCS As String
        Public Property FLD As String
        Public Property HSN As String
        Public Property NMT As String
        Public Property AMT As String
        Public Property R1 As String
        Public Property R2 As String
        Public Property R3 As String
    End Class

    ''' <summary>
    ''' This header holds only PARTY. COP, ENT and YR are kept on each detail row, so a single party
    ''' can cover rows from different values of them.
    ''' </summary>
    Public Class EVRARO_AG_OUTSTANDING
        Public Property PARTY As String
        Public Property billDetails As List(Of EVRARO_AG_OUTSTANDING_BillDetail)
    End Class

    Public Class EVRARO_AG_OUTSTANDING_BillDetail
        Public Property COP As String
        Public Property ENT As String
        Public Property YR As String
        Public Property SR As String
        Public Property SUP As String
        Public Property BLL As String
        Public Property DT As String
        Public Property LR As String
        Public Property TXA As String
        Public Property NT As String
        Public Property PA As String
        Public Property DA As String
        Public Property RA As String
        Public Property BA As String
        ''' <summary>
        ''' The brackets are needed for the same keyword reason as in EVRARO_AG_PCORDER.
        ''' </summary>
        Public Property [ON] As String
        Public Property BB As String
        Public Property DYS As String
    End Class

    ''' <summary>
    ''' Like EVRARO_AG_OUTSTANDING, this header has only PARTY, and the identifying fields sit on
    ''' each row.
    ''' </summary>
    Public Class EVRARO_AG_LEDGER
        Public Property PARTY As String
        Public Property billDetails As List(Of EVRARO_AG_LEDGER_BillDetail)
    End Class

    Partial Public Class EVRARO_AG_LEDGER_BillDetail
        Public Property ENT As String
        Public Property YR As String
        Public Property COP As String
        Public Property FRM As String
        Public Property RFN As String
        Public Property BLL As String
    End Class

End Class
