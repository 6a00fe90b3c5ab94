' Defines data-holder classes nested inside the FormSync form. IT_Detail keeps three strings in
' explicit backing fields. ITLEDGER, LEDGER, Det and BLS each pair string header fields with a
' billDetails list of a matching row class. The file contains no logic, and every value is a
' String, so nothing is parsed, converted or validated when it is assigned. Because the classes
' are nested, outside code refers to them through the form, for example FormSync.LEDGER.
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Partial Public Class FormSync
    Inherits System.Windows.Forms.Form

    Partial Public Class IT_Detail
        ''' <summary>
        ''' The fields start as Nothing, and the properties below return them unchanged until
        ''' something is assigned.
        ''' </summary>
        Private _JISK As String
        Private _JREK As String
        Private _CLK As String

        ''' <summary>
        ''' The getter and setter pass the value straight through, so Nothing or an empty string is
        ''' stored as given.
        ''' </summary>
        Public Property JISK As String
            Get
                Return _JISK
            End Get
            Set(value As String)
                _JISK = value
            End Set
        End Property
        Public Property JREK As String
            Get
                Return _JREK
            End Get
            Set(value As String)
                _JREK = value
            End Set
        End Property
        Public Property CLK As String
            Get
                Return _CLK
            End Get
            Set(value As String)
                _CLK = value
            End Set
        End Property
    End Class


    'ITSERIES
    Public Class ITLEDGER
        Public Property IT As String
        ''' <summary>
        ''' A property with no access modifier in a VB class is Public. The list is never created
        ''' here, so it is Nothing until a caller assigns one, and callers must check for that
        ''' before iterating.
        ''' </summary>
        Property billDetails As List(Of ITLEDGER_BillDetail)
    End Class
    'ITSERIES BILL
    Public Class ITLEDGER_BillDetail
        ''' <summary>
        ''' Every row field is a String. Amounts, quantities and dates stay as text, and any
        ''' conversion happens wherever they are used.
        ''' </summary>
        Public Property ACD As String
        Public Property PARTY As String
        Public Property ENT As String
        Public Property YR As String
        Public Property COP As String
        Public Property RFN As String
        Public Property BLL As String
        Public Property DT As String
        Public Property ITC As String
        Public Property HSN As String
        Public Property CAT As String
        Public Property AP As String
        Public Property LP As String
        Public Property AQ As String
        Public Property LQ As String
        Public Property JI As String
        Public Property JR As String
        Public Property MR As String
        Public Property JIP As String
        Public Property JRP As String
        Public Property MRP As String
        Public Property RT As String
        Public Property BT As String
    End Class

    'ACSERIES
    Public Class LEDGER
        Public Property PARTY As String
        ''' <summary>
        ''' This list is also uninitialised, so a LEDGER built with only PARTY set has billDetails
        ''' equal to Nothing.
        ''' </summary>
        Property billDetails As List(Of LEDGER_BillDetail)
    End Class
    'ACSERIES BILL
    Public Class LEDGER_BillDetail
        Public Property ENT As String
        Public Property YR As String
        Public Property COP As String
        Public Property FRM As String
        Public Property RFN As String
        Public Property BLL As String
        Public Property RMK1 As String
        Public Property DRA As String
        Public Property CRA As String
        Public Property PD As String
        Public Property DT As String
        Public Property TRT As String
        Public Property ACB As String
        Public Property TRC As String
        Public Property CHQ As String
    End Class


    ''' <summary>
    ''' Unlike the other header classes, Det carries several identifying fields on the header
    ''' itself, alongside its row list.
    ''' </summary>
    Public Class Det
        Public Property ENT As String
        Public Property COP As String
        Public Property BLL As String
        Public Property YR As String
        Public Property TRC As String
        ''' <summary>
        ''' This list starts as Nothing until a caller assigns it.
        ''' </summary>
        Property billDetails As List(Of Det_BillDetail)
    End Class
    ''' <summary>
    ''' Each Det row is a flat set of strings. Totals such as TXAMT, TOTLESS and TOTADD are stored
    ''' as given and are not computed from the other fields.
    ''' </summary>
    Public Class Det_BillDetail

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
        Public Property TXAMT As String
        Public Property TOTLESS As String
        Public Property TOTADD As String

    End Class
    Public Class BLS
        Public Property PARTY As String
        ''' <summary>
        ''' The header is keyed by a single PARTY string, like LEDGER, and its list likewise starts
        ''' as Nothing.
        ''' </summary>
        Property billDetails As List(Of BLS_BillDetail)
    End Class
    Partial Public Class BLS_BillDetail

        ''' <summary>
        ''' The class is declared Partial, so its members may be split across declarations. The
        ''' members here are all String auto-properties with no defaults.
        ''' </summary>
        Public Property ENT As String
        Public Property YR As String
        Public Property COP As String
        Public Property FRM As String
        Public Property ACD As String
        Public Property DT As String
        Public Property BLL As String
        Public Property TPS As String
        Public Property TQ As String
        Public Property TAA As String
        Public Property SGA As String
        Public Property CGA As String
        Public Property IGA As String
        Public Property TA As String
        Public Property NA As String
        Public Property BCD As String
        Public Property DLV As String
        Public Property FLDA As String
        Public Property DCR As String
        Public Property DCA As String
        Public Property LSR As String
        Public Property LSA As String
        Public Property TAD As String
        Public Property TXA As String
        Public Property IGSR As String


    End Class


End Class
