''' <summary>
''' Reads a file into a string in which each character holds one byte, then pulls text, dates and
''' times out of that buffer by character position. GetFileContents builds the buffer, and GetText
''' reads it with Mid. ConvertDate and ConvertTime decode a field in the same way: the last four
''' characters form a little-endian number, plus a fraction taken from the field's fourth character.
''' No state is kept between calls, and FileSize needs no instance.
''' </summary>
Public Class ExtractHelper

    Public Function GetFileContents(ByVal FullPath As String, _
          Optional ByRef ErrInfo As String = "") As String

        ' Cleared first so that a caller sees an empty ErrInfo on success; on failure it holds the
        ' exception message and the function returns Nothing.
        ErrInfo = ""
        Try
            Dim strContents As String
            Dim objReader As IO.StreamReader
            ' Each byte becomes the character of the same code, so offsets in the text are offsets in the file.
            objReader = New IO.StreamReader(FullPath, System.Text.Encoding.GetEncoding("iso-8859-1"))

            strContents = objReader.ReadToEnd()
            objReader.Close()
            Return strContents
        Catch Ex As Exception
            ErrInfo = Ex.Message
            Return Nothing
        End Try
    End Function
    Public Shared Function FileSize(ByVal path As String) As Integer
        Dim fi As System.IO.FileInfo
        fi = New System.IO.FileInfo(path)
        ' CInt raises OverflowException when the length exceeds the Integer range.
        Return CInt(fi.Length)
    End Function

    ''' <summary>
    ''' For "F", the TextLen argument is used as given and text starts at Mid position SectionOS+1.
    ''' For other types, a 16-bit little-endian length is read from positions ofset and ofset+1 and
    ''' replaces TextLen; for example, characters of code 5 and 1 give 5 + 1*256 = 261.
    ''' </summary>
    Function GetText(ByVal filebuffer As String, ByVal SectionOS As Long, ByVal sType As String, ByVal TextLen As Long, ByVal crVersion As String) As String

        Dim p As Integer

        Dim v1 As Object, v2 As Object

        Dim sValue As String = ""

        p = 0

        Dim ofset As Integer = SectionOS

        If sType = "F" Then
            sValue = Mid(filebuffer, ofset + 1, TextLen)
        Else
            v1 = Mid(filebuffer, ofset, 1)
            v2 = Mid(filebuffer, ofset + 1, 1)

            If IsNumeric(Asc(v1)) Then
                TextLen = Asc(v1) + (Asc(v2) * 256)

                ' A zero length leaves the result empty.
                If TextLen > 0 Then
                    Select Case sType
                        Case "RH"
                            ' Text begins three characters after the second length byte, and the
                            ' stored length counts one more character than is returned.
                            sValue = Mid(filebuffer, ofset + 4, TextLen - 1)
                        Case "RHU"
                            sValue = ""
                            If crVersion = "9.0" Then
                                For p = 1 To TextLen - 1
                                    ' Keeps the first character of each two-character unit,
                                    ' reading TextLen-1 units; for TextLen 4 it takes positions
                                    ' ofset+4, ofset+6 and ofset+8.
                                    sValue = sValue & Mid(filebuffer, ofset + 4 + (p - 1) * 2, 1)
                                Next
                            Else
                                For p = 1 To TextLen - 1
                                    sValue = sValue & Mid(filebuffer, ofset + 4 + (p - 1) * 2, 1)
                                Next
                            End If
                        Case "F"
                            sValue = Mid(filebuffer, ofset + 1, TextLen)
                    End Select
                End If
            Else
                sValue = ""
            End If
        End If

        Return sValue


    End Function

    Function ConvertDate(ByVal inField As String, ByVal sType As String) As Date
        Dim TimePart As Double

        Dim FullDate As Date
        Dim outDur As Long

        If Len(inField) < 4 Then
            FullDate = "1/1/1970"
            Return FullDate
        End If

        ' The fraction comes from the fourth character before Right trims the field, so a
        ' six-character field takes its fraction from character 4 and its number from characters 3
        ' to 6.
        TimePart = Asc(Mid(inField, 4, 1)) / 256
        inField = Right(inField, 4)

        If Asc(Mid(inField, 1, 1)) = 0 And Asc(Mid(inField, 2, 1)) = 0 And Asc(Mid(inField, 3, 1)) = 0 And Asc(Mid(inField, 4, 1)) = 0 And TimePart = 0 Then
            FullDate = "1/1/1970"
            Return FullDate
        End If

        Dim DatePart As Double
        Dim fullNumber As Double

        ' The first character is the lowest byte, so codes 1,0,0,0 give 1 and codes 0,1,0,0 give
        ' 256.
        DatePart = CLng(Asc(Left(inField, 1))) + CLng(Asc(Mid(inField, 2, 1))) * &H100 + CLng(Asc(Mid(inField, 3, 1))) * &H10000 + CLng(Asc(Mid(inField, 4, 1))) * &H1000000
        fullNumber = DatePart + TimePart

        ' Only "D" computes a date; any other sType returns FullDate unassigned, which is Date's
        ' default value.
        If sType = "D" Then
            Dim aSeconds As Double

            outDur = CLng((fullNumber - 2.7111945E+07))
            ' Int(x + 0.5) rounds the scaled value half up to whole seconds.
            aSeconds = Int(outDur * 7.1582788228988 * 60 + 0.5)
            FullDate = DateAdd("s", aSeconds, CStr(DateSerial(1970, 1, 1)) + " 00:06:05")

            ConvertDate = FullDate

        End If

        Return FullDate

    End Function

    Function ConvertTime(ByVal inField As String, ByVal sType As String) As String
        Dim sHours As String
        Dim TimePart As Double

        Dim FullDate As Date
        Dim outDur, outMin, outSec As Long
        Dim outHour As Long

        ' A field shorter than four characters holds no time.
        If Len(inField) < 4 Then Return ""
        TimePart = Asc(Mid(inField, 4, 1)) / 256
        inField = Right(inField, 4)
        If Asc(Mid(inField, 1, 1)) = 0 And _
           Asc(Mid(inField, 2, 1)) = 0 And _
           Asc(Mid(inField, 3, 1)) = 0 And _
           Asc(Mid(inField, 4, 1)) = 0 And TimePart = 0 Then
            Return ""
        End If

        Dim DatePart As Double
        Dim fullNumber As Double

        DatePart = CLng(Asc(Left(inField, 1))) + CLng(Asc(Mid(inField, 2, 1))) * &H100 + CLng(Asc(Mid(inField, 3, 1))) * &H10000 + CLng(Asc(Mid(inField, 4, 1))) * &H1000000

        fullNumber = DatePart + TimePart

        If sType = "D" Then
        Else
            FullDate = Date.FromOADate(fullNumber * 7.1582788228988 / 1440)
            outMin = Minute(FullDate)
            outSec = Second(FullDate)

            ' Hours come from DatePart alone and are not wrapped at 24, so "###00" pads 5 to "05"
            ' and leaves 130 as "130".
            outHour = Int(DatePart * 7.1582788228988 / 60)

            sHours = Format(outHour, "###00") + ":" + Format(FullDate, "mm:ss")

            outDur = outHour * 60 + outMin

        End If

        Return (sHours)
    End Function
End Class
