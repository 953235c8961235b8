' Holds a string field's indent and line-spacing settings from Crystal Reports as text. The
' spacing type is mapped by LookupHelper.getLineSpacingType and the other values are copied in.
' ToString joins the indents and spacing into one line for display.
Option Explicit On
Imports CrystalDecisions.ReportAppServer

Public Class RMIndentAndSpacingFormat
  Private _ClassName As String
  Private _FirstLineIndent As String
  Private _LeftIndent As String
  Private _LineSpacing As String
  Private _LineSpacingType As String
  Private _RightIndent As String

  ''' <summary>
  ''' Option Strict is off in this file. Any source value that is not already a String is therefore
  ''' converted implicitly when it is assigned to these String fields.
  ''' </summary>
  Public Sub New(ByVal crIndentAndSpacingFormat As CrystalDecisions.ReportAppServer.ReportDefModel.ISCRIndentAndSpacingFormat)
    With crIndentAndSpacingFormat
      _ClassName = .ClassName
      _FirstLineIndent = .FirstLineIndent
      _LeftIndent = .LeftIndent
      _LineSpacing = .LineSpacing
      _LineSpacingType = LookupHelper.getLineSpacingType(.LineSpacingType)
      _RightIndent = .RightIndent
    End With
  End Sub

  ''' <summary>
  ''' The output order is first-line indent, left, right, spacing, then spacing type. ClassName is
  ''' left out of the text.
  ''' </summary>
  Public Overrides Function ToString() As String
    Return "FirstLineIndent = " & _FirstLineIndent & ", " & _
           "LeftIndent = " & _LeftIndent & ", " & _
           "RightIndent = " & _RightIndent & ", " & _
           "LineSpacing = " & _LineSpacing & ", " & _
           "LineSpacingType = " & _LineSpacingType
  End Function

  Public ReadOnly Property ClassName() As String
    Get
      Return _ClassName
    End Get
  End Property

  Public ReadOnly Property FirstLineIndent() As String
    Get
      Return _FirstLineIndent
    End Get
  End Property

  Public ReadOnly Property LeftIndent() As String
    Get
      Return _LeftIndent
    End Get
  End Property

  Public ReadOnly Property LineSpacing() As String
    Get
      Return _LineSpacing
    End Get
  End Property

  Public ReadOnly Property LineSpacingType() As String
    Get
      Return _LineSpacingType
    End Get
  End Property

  Public ReadOnly Property RightIndent() As String
    Get
      Return _RightIndent
    End Get
  End Property
End Class
