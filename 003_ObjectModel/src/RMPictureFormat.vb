' Holds a picture's cropping on each side and its class name, copied unchanged from a Crystal
' Reports picture format when constructed. RMBlobObject creates one of these for its PictureFormat
' property. The cropping values are raw integers with no unit conversion. Every property is
' read-only, so the object does not change after construction.
Option Explicit On
Option Strict On
Imports CrystalDecisions.ReportAppServer.ReportDefModel
Imports CrystalDecisions.ReportAppServer.Controllers

Public Class RMPictureFormat
  Private _BottomCropping As Integer
  Private _ClassName As String
  Private _LeftCropping As Integer
  Private _RightCropping As Integer
  Private _TopCropping As Integer

  Public Sub New(ByVal crPictureFormat As CrystalDecisions.ReportAppServer.ReportDefModel.ISCRPictureFormat)
    With crPictureFormat
      _BottomCropping = .BottomCropping
      _ClassName = .ClassName
      _LeftCropping = .LeftCropping
      _RightCropping = .RightCropping
      _TopCropping = .TopCropping
    End With
  End Sub

  Public ReadOnly Property BottomCropping() As Integer
    Get
      Return _BottomCropping
    End Get
  End Property

  Public ReadOnly Property ClassName() As String
    Get
      Return _ClassName
    End Get
  End Property

  Public ReadOnly Property LeftCropping() As Integer
    Get
      Return _LeftCropping
    End Get
  End Property

  Public ReadOnly Property RightCropping() As Integer
    Get
      Return _RightCropping
    End Get
  End Property

  Public ReadOnly Property TopCropping() As Integer
    Get
      Return _TopCropping
    End Get
  End Property

End Class
