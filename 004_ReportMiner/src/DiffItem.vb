' Holds one entry of a report comparison: the compared object, its report number, a diffState, a
' reference id, type and text strings, optional nested DiffItems children and a written flag. It
' is a plain property bag with no logic of its own. DiffItems.Add builds each instance, fills
' every field from its arguments, and sets Children only when it is given a value.
Option Explicit On
Option Strict On

Public Class DiffItem
#Region "enums"
    ''' <summary>
    ''' The values match DiffItems.diffState number for number, because DiffItems.Add converts
    ''' between the two enums by underlying value; renumbering one without the other changes the
    ''' recorded state.
    ''' </summary>
    Public Enum diffState
        diffAdded = 0
        diffDeleted = 1
        diffSame = 2
        diffModified = 3
        diffNA = 4
    End Enum
#End Region
#Region "member vars"
    Private _rmObject As Object
    Private _rptNum As Integer
    Private _state As diffState
    Private _sameRefId As Integer
    Private _rmObjectType As String
    Private _rmObjectText As String
    ''' <summary>
    ''' Stays Nothing unless a children argument was passed to DiffItems.Add or the setter is
    ''' called, so readers must check for Nothing.
    ''' </summary>
    Private _children As DiffItems
    Private _wasWritten As Boolean
#End Region
#Region "constructors"
    ''' <summary>
    ''' Leaves every field at its default: Nothing references, zero numbers, state diffAdded (0) and
    ''' wasWritten False.
    ''' </summary>
    Public Sub New()
    End Sub
#End Region

    Public Overrides Function Equals(ByVal obj As Object) As Boolean

    End Function

    Public Property Children() As DiffItems
        Get
            Children = Me._children
        End Get
        Set(ByVal Value As DiffItems)
            Me._children = Value
        End Set
    End Property
    Public Property wasWritten() As Boolean
        Get
            wasWritten = Me._wasWritten
        End Get
        Set(ByVal Value As Boolean)
            Me._wasWritten = Value
        End Set
    End Property

    Public Property rmObjectText() As String
        Get
            rmObjectText = Me._rmObjectText
        End Get
        Set(ByVal Value As String)
            Me._rmObjectText = Value
        End Set
    End Property
    Public Property rmObjectType() As String
        Get
            rmObjectType = Me._rmObjectType
        End Get
        Set(ByVal Value As String)
            Me._rmObjectType = Value
        End Set
    End Property
    Public Property sameRefId() As Integer
        Get
            sameRefId = Me._sameRefId
        End Get
        Set(ByVal Value As Integer)
            Me._sameRefId = Value
        End Set
    End Property
    Public Property state() As diffState
        Get
            state = Me._state
        End Get
        Set(ByVal Value As diffState)
            Me._state = Value
        End Set
    End Property
    Public Property rptNum() As Integer
        Get
            rptNum = Me._rptNum
        End Get
        Set(ByVal Value As Integer)
            Me._rptNum = Value
        End Set
    End Property
    Public Property rmObject() As Object
        Get
            rmObject = Me._rmObject
        End Get
        Set(ByVal Value As Object)
            Me._rmObject = Value
        End Set
    End Property
End Class
