Imports System.Reflection
Imports System.Windows.Forms

' Reads and closes the message boxes a job shows, so that no test hangs: while it lives, a timer on
' the test's thread records each open box's text and answers it (Yes where a box asks, else OK).
' Other modal windows are handed to onDialog, which must close them.
Public Class MessageBoxes
    Implements IDisposable

    Public ReadOnly Texts As New List(Of String)
    Public Answer As DialogResult = DialogResult.Yes
    Private ReadOnly onDialog As Action(Of Form)
    Private WithEvents timer As New Timer With {.Interval = 50}

    Public Sub New(Optional onDialog As Action(Of Form) = Nothing)
        Me.onDialog = onDialog
        timer.Start()
    End Sub

    Private Sub timer_Tick(sender As Object, e As EventArgs) Handles timer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType().Name = "MessageBoxForm" Then
                Texts.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                Dim buttons = CType(f.GetType().GetField("msgbox_buttons", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), MessageBoxButtons)
                f.DialogResult = If(buttons = MessageBoxButtons.OK, DialogResult.OK, Answer)
            ElseIf f.Modal AndAlso onDialog IsNot Nothing Then
                onDialog(f)
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
    End Sub
End Class
