Imports System.Drawing
Imports System.Drawing.Printing

''' <summary>
''' A print controller that draws each page of a PrintDocument into a bitmap, one pixel to a point
''' at 72 dpi, instead of sending it to a printer. A page laid out in hundredths of an inch lands
''' out of place here, as it does on the printer.
''' </summary>
Friend Class PageImages
    Inherits PrintController
    Public ReadOnly Pages As New List(Of Bitmap)

    Public Overrides Function OnStartPage(ByVal document As PrintDocument, ByVal e As PrintPageEventArgs) As Graphics
        Pages.Add(New Bitmap(CInt(e.PageBounds.Width * 0.72), CInt(e.PageBounds.Height * 0.72)))
        Pages.Last.SetResolution(72, 72)
        Dim g As Graphics = Graphics.FromImage(Pages.Last)
        g.Clear(Color.White)
        Return g
    End Function

    ''' <summary>Whether anything is drawn inside the rectangle.</summary>
    Public Shared Function Inked(ByVal page As Bitmap, ByVal area As RectangleF) As Boolean
        For x As Integer = CInt(area.Left) + 1 To CInt(area.Right) - 2
            For y As Integer = CInt(area.Top) + 1 To CInt(area.Bottom) - 2
                If page.GetPixel(x, y).R < 128 Then Return True
            Next
        Next
        Return False
    End Function
End Class
