''' <summary>
''' Shared conversion helpers for report display values: toInches turns a twip count into inches
''' rounded to two decimals, and getColorName turns a packed color integer into one of sixteen fixed
''' names, "None", or a spelled-out list of its red, green and blue parts.
''' </summary>
Public Class Converter

    ''' <summary>
    ''' converts twips to inches
    ''' </summary>
    ''' <param name="twips"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function toInches(ByVal twips As Long) As Double
        ' The / operator yields a Double, so 2160 twips gives 1.5, and 1000 twips gives 0.6944...,
        ' which rounds to 0.69.
        Return Math.Round(twips / 1440, 2)
    End Function

    Public Shared Function getColorName(ByVal oleColorInt As UInt32) As String

        If oleColorInt = UInt64.MaxValue Or oleColorInt = UInt32.MaxValue Then
            Return "None"
        End If


        ' Red sits in the low byte, green in the next and blue in the third; integer division by
        ' &H10000 or &H100 shifts a byte down before the &HFF mask keeps only that byte.
        Dim oValue As Long = CLng(oleColorInt)
        Dim BGRkey As String
        Dim Red As Long
        Dim Green As Long
        Dim Blue As Long
        ' Decode the red, green, and blue components.
        Blue = oValue \ &H10000 And &HFF&
        Green = oValue \ &H100 And &HFF&
        Red = oValue And &HFF&
        ' The key lists blue first, so a value of 128 (red 128, green and blue 0) builds Chr(0) &
        ' Chr(0) & Chr(128) and matches Maroon.
        BGRkey = Chr(Blue) & Chr(Green) & Chr(Red)
        Select Case BGRkey
            Case Chr(0) & Chr(0) & Chr(0)
                Return "Black"
            Case Chr(0) & Chr(0) & Chr(128)
                Return "Maroon"
            Case Chr(0) & Chr(128) & Chr(0)
                Return "Green"
            Case Chr(0) & Chr(128) & Chr(128)
                Return "Olive"
            Case Chr(128) & Chr(0) & Chr(0)
                Return "Navy"
            Case Chr(128) & Chr(0) & Chr(128)
                Return "Purple"
            Case Chr(128) & Chr(128) & Chr(0)
                Return "Teal"
            Case Chr(128) & Chr(128) & Chr(128)
                Return "Gray"
            Case Chr(192) & Chr(192) & Chr(192)
                Return "Silver"
            Case Chr(0) & Chr(0) & Chr(255)
                Return "Red"
            Case Chr(0) & Chr(255) & Chr(0)
                Return "Lime"
            Case Chr(0) & Chr(255) & Chr(255)
                Return "Yellow"
            Case Chr(255) & Chr(0) & Chr(0)
                Return "Blue"
            Case Chr(255) & Chr(0) & Chr(255)
                Return "Fuchsia"
            Case Chr(255) & Chr(255) & Chr(0)
                Return "Aqua"
            Case Chr(255) & Chr(255) & Chr(255)
                Return "White"
            Case Else
                ' Any other mix, such as &H0080FF, comes back as "Red(255), Green(128), Blue(0)".
                Return "Red(" & Red & "), Green(" & Green & "), Blue(" & Blue & ")"
        End Select
    End Function

End Class
