Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports System.Drawing
Public Class RichTextBoxExtended
    Inherits RichTextBox

    ''' <summary>
    ''' Converts hundredths of an inch to twips (1440 per inch / 100), so bounds are read as
    ''' hundredths of an inch: a 100-unit width becomes 1440 twips.
    ''' </summary>
    Const AnInch As Double = 14.4 ' = 1440 / 100
    Private Const WM_USER = &H400
    Private Const EM_FORMATRANGE = WM_USER + 57

    Private Structure CHARRANGE
        Dim cpMin As Int32 'First character of range (0 for start of doc)
        Dim cpMax As Int32 'Last character of range (-1 for end of doc)
    End Structure

    Private Structure FORMATRANGE
        Dim hdc As IntPtr   'Actual DC to draw on
        Dim hdcTarget As IntPtr 'Target DC for determining text formatting
        Dim rc As RECT     'Region of the DC to draw to (in twips)
        Dim rcPage As RECT  'Region of the whole DC (page size) (in twips)
        Dim chrg As CHARRANGE  'Range of text to draw (see earlier declaration)
    End Structure

    Private Structure RECT
        Dim Left As Integer
        Dim Top As Integer
        Dim Right As Integer
        Dim Bottom As Integer
    End Structure

    Private Declare Ansi Function SendMessage Lib "USER32" Alias "SendMessageA" (ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wp As IntPtr, _
                                        ByVal lp As IntPtr) As IntPtr

    Public Sub New()
        ' Setting BackColor to Transparent is only allowed with this style set.
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
    End Sub

    Public Overloads Function createImage(ByVal graphics As Graphics) As Integer
        Return createImage(0, TextLength, graphics, ClientRectangle)
    End Function

    Public Overloads Function createImage(ByVal charFrom As Integer, _
                                          ByVal charTo As Integer, _
                                          ByVal graphics As Graphics, _
                                          ByVal bounds As Rectangle) As Integer


        Dim cr As CHARRANGE
        cr.cpMin = charFrom
        cr.cpMax = charTo

        Dim fr As FORMATRANGE

        Dim hdc As IntPtr
        Dim lParam As IntPtr
        Dim res As IntPtr

        Dim rc As RECT
        rc.Top = 0
        rc.Bottom = CInt(bounds.Height * AnInch)
        rc.Left = 0
        rc.Right = CInt(bounds.Width * AnInch)

        Dim rcPage As RECT
        rcPage.Top = 0
        rcPage.Bottom = CInt(graphics.ClipBounds.Height * AnInch)
        rcPage.Left = 0
        rcPage.Right = CInt(graphics.ClipBounds.Right * AnInch)

        ' The Graphics cannot be used until ReleaseHdc is called on this handle.
        hdc = graphics.GetHdc
        '    // Fill in the FORMATRANGE structure
        fr.chrg = cr
        fr.hdc = hdc
        ' Formatting is measured on the same device it is drawn on, so line breaks match the
        ' output.
        fr.hdcTarget = hdc
        fr.rc = rc
        fr.rcPage = rcPage

        ' A nonzero wParam makes the control draw the text, not only measure it.
        Dim wParam As IntPtr = New IntPtr(1)

        ' // On "alloue de la mémoire" pour la structure 
        ' // qui sera envoyée par le SendMessage
        lParam = Marshal.AllocCoTaskMem(Marshal.SizeOf(fr))
        ' False because the block is freshly allocated and holds no old structure to free.
        Marshal.StructureToPtr(fr, lParam, False)

        ' The result is the index of the first character that did not fit, so a caller can
        ' pass it back as charFrom to continue on the next page.
        res = SendMessage(Handle, EM_FORMATRANGE, wParam, lParam)

        ' // On libère la mémoire allouée
        Marshal.FreeCoTaskMem(lParam)
        graphics.ReleaseHdc(hdc)
        Return res.ToInt32
    End Function
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim params As CreateParams = MyBase.CreateParams

            If Me.BackColor = Color.Transparent Then
                params.ExStyle = params.ExStyle Or 32
            End If

            Return params
        End Get
    End Property
End Class
