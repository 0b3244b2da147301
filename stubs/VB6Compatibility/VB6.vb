' Stand-in for the VB6 compatibility library (Microsoft.VisualBasic.Compatibility), which is not to
' be had here. It holds only the members that norneNo calls: twips and pixels at the screen's
' resolution (1440 twips to the inch), FontChangeBold and CopyArray.
Namespace Microsoft.VisualBasic.Compatibility

    Public Module VB6

        Private Function DotsPerInch(ByVal horizontal As Boolean) As Single
            Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromHwnd(System.IntPtr.Zero)
                Return If(horizontal, g.DpiX, g.DpiY)
            End Using
        End Function

        Public Function TwipsPerPixelX() As Single
            Return 1440.0F / DotsPerInch(True)
        End Function

        Public Function TwipsPerPixelY() As Single
            Return 1440.0F / DotsPerInch(False)
        End Function

        Public Function PixelsToTwipsX(ByVal x As Double) As Double
            Return x * TwipsPerPixelX()
        End Function

        Public Function PixelsToTwipsY(ByVal y As Double) As Double
            Return y * TwipsPerPixelY()
        End Function

        Public Function TwipsToPixelsX(ByVal x As Double) As Double
            Return x / TwipsPerPixelX()
        End Function

        Public Function TwipsToPixelsY(ByVal y As Double) As Double
            Return y / TwipsPerPixelY()
        End Function

        Public Function FontChangeBold(ByVal CurrentFont As System.Drawing.Font, ByVal Bold As Boolean) As System.Drawing.Font
            Dim style As System.Drawing.FontStyle = CurrentFont.Style And Not System.Drawing.FontStyle.Bold
            If Bold Then style = style Or System.Drawing.FontStyle.Bold
            Return New System.Drawing.Font(CurrentFont, style)
        End Function

        Public Function CopyArray(ByVal Src As System.Array) As System.Array
            If Src Is Nothing Then Return Nothing
            Return CType(Src.Clone(), System.Array)
        End Function

    End Module

End Namespace
