' Stand-in for DotNetBarcode, a barcode drawing library that cannot be had here. It has the one
' member the add-in calls: WriteBar draws a real QR code of the text, encoded by the QRCoder
' package, into the given rectangle of a Graphics.
Imports QRCoder

Public Class DotNetBarcode
    Public Sub WriteBar(ByVal Text As String, ByVal X As Single, ByVal Y As Single, ByVal Width As Single, ByVal Height As Single, ByVal g As Graphics)
        Using Generator As New QRCodeGenerator, Data As QRCodeData = Generator.CreateQrCode(Text, QRCodeGenerator.ECCLevel.M)
            Dim Count As Integer = Data.ModuleMatrix.Count
            Dim Cell As Single = Math.Min(Width, Height) / Count
            g.FillRectangle(Brushes.White, X, Y, Cell * Count, Cell * Count)
            For Row As Integer = 0 To Count - 1
                For Col As Integer = 0 To Count - 1
                    If Data.ModuleMatrix(Row)(Col) Then
                        g.FillRectangle(Brushes.Black, X + Col * Cell, Y + Row * Cell, Cell, Cell)
                    End If
                Next
            Next
        End Using
    End Sub
End Class
