' Declares plain record types nested inside the FormSync form. Each type holds a flat set of
' properties with no logic, checks or defaults beyond the language's own. CHLTRN, JOBWORK and Mill
' act as headers that own a list of line records in their billDetails property, so a header and
' its lines move together as one object graph. BALANCESHEET and MILL_BillDetail spell out get/set
' pairs that pass straight through to private fields, and behave the same as the auto-properties
' used by the other types. No property depends on another, so they can be set in any order.
Imports System.Security.Cryptography
Imports System.Net.Http
Imports System.Web.Script.Serialization
Imports System.Data.SqlClient
Imports Newtonsoft.Json


Partial Public Class FormSync
    Inherits System.Windows.Forms.Form

    Partial Public Class BALANCESHEET

        ''' <summary>
        ''' Each accessor in this class reads or writes its matching underscore field unchanged.
        ''' Assigning Nothing stores Nothing, and an unset property reads as Nothing because string
        ''' fields start that way.
        ''' </summary>
        Public Property FRM As String
            Get
                Return _FRM
            End Get
            Set(value As String)
                _FRM = value
            End Set
        End Property

        Public Property COP As String
            Get
                Return _COP
            End Get
            Set(value As String)
                _COP = value
            End Set
        End Property

        Public Property ACC As String
            Get
                Return _ACC
            End Get
            Set(value As String)
                _ACC = value
            End Set
        End Property

        Public Property A_L As String
            Get
                Return _A_L
            End Get
            Set(value As String)
                _A_L = value
            End Set
        End Property

        Public Property GH As String
            Get
                Return _GH
            End Get
            Set(value As String)
                _GH = value
            End Set
        End Property

        Public Property ACN As String
            Get
                Return _ACN
            End Get
            Set(value As String)
                _ACN = value
            End Set
        End Property

        Public Property BLA As String
            Get
                Return _BLA
            End Get
            Set(value As String)
                _BLA = value
            End Set
        End Property

        Public Property LIA As String
            Get
                Return _LIA
            End Get
            Set(value As String)
                _LIA = value
            End Set
        End Property

        Public Property ASA As String
            Get
                Return _ASA
            End Get
            Set(value As String)
                _ASA = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Its first six property names match BALANCESHEET's, but it ends with EXA and INA instead of
    ''' BLA, LIA and ASA, so only those six line up between the two types.
    ''' </summary>
    Public Class PROFITLOSS
        Public Property FRM As String
        Public Property COP As String
        Public Property ACC As String
        Public Property A_L As String
        Public Property GH As String
        Public Property ACN As String
        Public Property EXA As String
        Public Property INA As String
    End Class

    ''' <summary>
    ''' Every property is a string, so coded or numeric values kept here get no type checking, and
    ''' any conversion falls to the code that fills or reads them. With the imported Json.NET's
    ''' default settings, names serialize exactly as cased, so value and partyname stay lower-case
    ''' keys.
    ''' </summary>
    Public Class MST
        Public Property YR As String
        Public Property value As String
        Public Property partyname As String
        Public Property CT As String
        Public Property COP As String
        Public Property B_NAME As String
        Public Property GRAC_CODE As String
        Public Property ADD_1 As String
        Public Property ADD_2 As String
        Public Property STATE_CODE As String
        Public Property PO As String
        Public Property PR As String
        Public Property MO As String
        Public Property PIN As String
        Public Property GST As String
        Public Property PNO As String
        Public Property EML As String
        Public Property TRN As String
    End Class

    ''' <summary>
    ''' Holds 21 string properties, none required. A new instance has every one set to Nothing until
    ''' it is assigned.
    ''' </summary>
    Public Class COMP_MAST
        Public Property COD As String
        Public Property COP As String
        Public Property YR As String
        Public Property FRM As String
        Public Property NAME As String
        Public Property DSG As String
        Public Property WRK As String
        Public Property AD1 As String
        Public Property AD2 As String
        Public Property CT As String
        Public Property P1 As String
        Public Property P2 As String
        Public Property P3 As String
        Public Property M1 As String
        Public Property EML As String
        Public Property SITE As String
        Public Property PNO As String
        Public Property PNC As String
        Public Property GST As String
        Public Property ADR As String
        Public Property CBD As String
    End Class

    ''' <summary>
    ''' ENT is the only Integer in this file, so it defaults to 0 rather than Nothing, and a 0 can't
    ''' be told apart from an unset value. billDetails also starts as Nothing, so a caller must
    ''' assign a List before calling Add or a NullReferenceException follows.
    ''' </summary>
    Public Class CHLTRN
        Public Property COP As String
        Public Property ENT As Integer
        Public Property billDetails As List(Of CHLTRN_BillDetail)
    End Class

    ''' <summary>
    ''' One line under a CHLTRN header. It carries no COP or ENT of its own, so it links back to its
    ''' header only by being in that header's billDetails list.
    ''' </summary>
    Public Class CHLTRN_BillDetail
        Public Property SR As String
        Public Property IP As String
        Public Property IQ As String
        Public Property RQ As String
    End Class

    ''' <summary>
    ''' Unlike CHLTRN, each JOBWORK_BillDetail line repeats COP, YR and ENT itself, with ENT as a
    ''' String here. Lines therefore keep those values even when taken out of the header, and PARTY
    ''' is the header's only own field.
    ''' </summary>
    Public Class JOBWORK
        Public Property PARTY As String
        Public Property billDetails As List(Of JOBWORK_BillDetail)
    End Class

    Public Class JOBWORK_BillDetail
        Public Property ENT As String
        Public Property CH As String
        Public Property IT As String
        Public Property DT As String
        Public Property IP As String
        Public Property COP As String
        Public Property YR As String
        Public Property IQ As String
        Public Property SR As String
        Public Property JRT As String
        Public Property IC As String
        Public Property BLL As String
        Public Property BDT As String
        Public Property BCD As String
        Public Property TRC As String
        Public Property RP As String
        Public Property SHP As String
        Public Property CNP As String
        Public Property PLP As String
        Public Property BP As String
        Public Property BA As String
    End Class

    ''' <summary>
    ''' Has the same header-plus-lines shape as JOBWORK, with MLN as the single header field and
    ''' billDetails as Nothing until a list is assigned.
    ''' </summary>
    Public Class Mill
        Public Property MLN As String
        Public Property billDetails As List(Of MILL_BillDetail)
    End Class

    Partial Public Class MILL_BillDetail
        ''' <summary>
        ''' These are the backing fields for the properties below. Each setter writes its value here
        ''' unchanged and each getter returns it, so setting CH to "A1" and reading it back yields
        ''' "A1" with no trimming or parsing.
        ''' </summary>
        Private _ENT As String
        Private _CH As String
        Private _LT As String
        Private _IT As String
        Private _DT As String
        Private _PP As String
        Private _FRM As String

        Public Property ENT As String
            Get
                Return _ENT
            End Get
            Set(value As String)
                _ENT = value
            End Set
        End Property

        Public Property CH As String
            Get
                Return _CH
            End Get
            Set(value As String)
                _CH = value
            End Set
        End Property

        Public Property LT As String
            Get
                Return _LT
            End Get
            Set(value As String)
                _LT = value
            End Set
        End Property

        Public Property IT As String
            Get
                Return _IT
            End Get
            Set(value As String)
                _IT = value
            End Set
        End Property

        Public Property DT As String
            Get
                Return _DT
            End Get
            Set(value As String)
                _DT = value
            End Set
        End Property

        Public Property PP As String
            Get
                Return _PP
            End Get
            Set(value As String)
                _PP = value
            End Set
        End Property

        Public Property FRM As String
            Get
                Return _FRM
            End Get
            Set(value As String)
                _FRM = value
            End Set
        End Property
    End Class

End Class
