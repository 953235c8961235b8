Option Compare Text
Option Explicit On
Public Class WordHelper


    ''' <summary>
    ''' Names not listed return 0, the same as black, so a misspelt colour gives black rather than
    ''' an error. Example of the order below: Navy is 128 * 65536 = 8388608, Red is 255.
    ''' </summary>
    Friend Shared Function getWordColorValue(ByVal color As String) As Long
        'Colors are passed back as Long values
        'that have first the blue component, then the green then the red
        'Colors for the font, border, and shading
        'can be specified using such a constant. See Visual Basic Help
        'for Color Constants.

        Dim returnColor As Long

        ' Nothing and an empty string both fall back to black.
        If color = Nothing Or color = "" Then
            'default black
            color = "Black"
        End If

        ' Option Compare Text at the top of this file makes these cases ignore letter case, so
        ' "navy" matches Navy.
        Select Case color
            Case "Black"
                returnColor = 0
            Case "Maroon"
                returnColor = 128
            Case "Green"
                returnColor = 32768
            Case "Olive"
                returnColor = 13107
            Case "Navy"
                returnColor = 8388608
            Case "Teal"
                returnColor = 8421376
            Case "Gray"
                returnColor = 15987699
            Case "Red"
                returnColor = 255
            Case "Lime"
                returnColor = 52377
            Case "Yellow"
                returnColor = 65535
            Case "Blue"
                returnColor = 16711680
            Case "Aqua"
                returnColor = 13421619
            Case "White"
                returnColor = 16777215
            Case Else
                returnColor = 0 'default black
        End Select

        getWordColorValue = returnColor
    End Function

End Class
