Option Explicit On
Option Strict On

''' <summary>
''' Ordered list of DiffItem entries for a report comparison. The entries live in the inherited
''' list, which mCol names from the first Add.
''' </summary>
Public Class DiffItems
    Inherits System.Collections.ArrayList
    Private mCol As ArrayList
    Public Enum diffState
        diffAdded = 0
        diffDeleted = 1
        diffSame = 2
        diffModified = 3
        diffNA = 4
    End Enum
    ''' <summary>
    ''' Builds a DiffItem from the arguments, appends it and returns it. Children, when given, must
    ''' be a DiffItems or the cast fails.
    ''' </summary>
    Public Function Add(ByVal rmObject As Object, ByVal rptNum As Integer, ByVal state As diffState, ByVal sameRefId As Integer, ByVal rmObjectType As String, ByVal rmObjectText As String, Optional ByVal children As Object = Nothing, Optional ByVal sKey As String = "") As DiffItem
        'create a new object
        Dim objNewMember As DiffItem
        objNewMember = New DiffItem
        'set the properties passed into the method
        If rmObject Is Nothing Then
            objNewMember.rmObject = rmObject
        Else
            objNewMember.rmObject = rmObject
        End If
        objNewMember.rptNum = rptNum
        ' Both diffState enums use the same values 0 to 4, so the conversion keeps the member,
        ' e.g. diffModified stays 3.
        objNewMember.state = CType(state, DiffItem.diffState)
        objNewMember.sameRefId = sameRefId
        objNewMember.rmObjectType = rmObjectType
        objNewMember.rmObjectText = rmObjectText
        If Not (children Is Nothing) Then
            objNewMember.Children = CType(children, DiffItems)
        End If
        If mCol Is Nothing Then
            mCol = Me
        End If
        mCol.Add(objNewMember)
        'return the object created
        Add = objNewMember
        objNewMember = Nothing
    End Function
    Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As DiffItem
        Get
            Item = CType(mCol.Item(CType(vntIndexKey, Integer)), DiffItem)
        End Get
    End Property
    Public ReadOnly Property Count() As Long
        Get
            ' Gives 0 before the first Add has named the list.
            If mCol Is Nothing Then
                Count = 0
            Else
                Count = mCol.Count
            End If
        End Get
    End Property
    Public Class DiffItemCollection
        Private mCol As Object
        Sub New()
            mCol = New ArrayList
        End Sub
    End Class
End Class
