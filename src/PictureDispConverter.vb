Imports System.Drawing
Imports stdole

''' <summary>
''' Hands a ribbon image to Office as an IPictureDisp, without AxHost: a bitmap picture over the
''' image, its size in HIMETRIC (hundredths of a millimetre).
''' </summary>
Public Class PictureDispConverter
    Implements IPictureDisp

    Private ReadOnly image As Image

    ''' <summary>
    ''' The constructor is private, so ToIPictureDisp is the only way to get an instance.
    ''' </summary>
    Private Sub New(ByVal image As Image)
        Me.image = image
    End Sub

    Public Shared Function ToIPictureDisp(ByVal image As Image) As IPictureDisp
        Return New PictureDispConverter(image)
    End Function

    Public ReadOnly Property Handle As Integer Implements IPictureDisp.Handle
        Get
            ' The cast fails with an InvalidCastException for an Image that is not a Bitmap, and
            ' each read of Handle makes a new GDI bitmap handle.
            Return CType(image, Bitmap).GetHbitmap().ToInt32()
        End Get
    End Property

    Public Property hPal As Integer Implements IPictureDisp.hPal

    ''' <summary>PICTYPE_BITMAP</summary>
    Public ReadOnly Property Type As Short Implements IPictureDisp.Type
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property Width As Integer Implements IPictureDisp.Width
        Get
            ' Pixels divided by dots per inch give inches, and times 2540 give HIMETRIC: a
            ' 32-pixel-wide image at 96 dpi gives 32 × 2540 / 96 = 846.67, which CInt rounds to
            ' 847.
            Return CInt(image.Width * 2540.0 / image.HorizontalResolution)
        End Get
    End Property

    Public ReadOnly Property Height As Integer Implements IPictureDisp.Height
        Get
            ' The same conversion uses VerticalResolution, so an image with different horizontal
            ' and vertical dpi still gets the right size.
            Return CInt(image.Height * 2540.0 / image.VerticalResolution)
        End Get
    End Property

    Public Sub Render(ByVal hdc As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer,
                      ByVal xSrc As Integer, ByVal ySrc As Integer, ByVal cxSrc As Integer, ByVal cySrc As Integer,
                      ByVal prcWBounds As IntPtr) Implements IPictureDisp.Render
        Using g As Graphics = Graphics.FromHdc(New IntPtr(hdc))
            ' The source rectangle is read in image pixels and scaled to fill the cx by cy
            ' destination.
            g.DrawImage(image, New Rectangle(x, y, cx, cy), xSrc, ySrc, cxSrc, cySrc, GraphicsUnit.Pixel)
        End Using
    End Sub
End Class
