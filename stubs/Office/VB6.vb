' Stand-in for Microsoft.VisualBasic.Compatibility.VB6 (the VB6 compatibility library), which is
' not to be had here: the control array component and the twips conversions the add-in uses.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace Microsoft.VisualBasic.Compatibility.VB6

    ''' <summary>The GroupBox control array component the VB6 upgrade left in designer code.</summary>
    Public Class GroupBoxArray
        Inherits Component
        Implements ISupportInitialize

        Public Sub New(ByVal Container As IContainer)
            Container.Add(Me)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Module Support
        Private Function Dpi(ByVal horizontal As Boolean) As Single
            Using g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
                Return If(horizontal, g.DpiX, g.DpiY)
            End Using
        End Function

        Public Function TwipsPerPixelX() As Single
            Return 1440.0F / Dpi(True)
        End Function

        Public Function TwipsPerPixelY() As Single
            Return 1440.0F / Dpi(False)
        End Function

        Public Function PixelsToTwipsX(ByVal X As Double) As Double
            Return X * TwipsPerPixelX()
        End Function

        Public Function PixelsToTwipsY(ByVal Y As Double) As Double
            Return Y * TwipsPerPixelY()
        End Function
    End Module

End Namespace
