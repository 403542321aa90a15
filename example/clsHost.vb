Imports System.IO

''' <summary>
''' Does the charting program's part for the example: a chart of TotalBars bars on a 200 x 100
''' Bitmap, 0 to 100 high, that draws what a plug-in hands it and prints one line a call.
''' </summary>
Public Class clsHost
    Implements IHost

    Public ReadOnly Property Bitmap As New Bitmap(200, 100)
    Private ReadOnly m_Out As TextWriter

    Public Sub New(ByVal Bars As Integer, ByVal Out As TextWriter)
        m_Out = Out
        TotalBars = Bars
        EndBar = Bars
        VisibleBarCount = Bars
        Scaled = New clsScaleHelper With {.SizePixel = Bitmap.Size}
        Scaled.Width = Bars
        Scaled.Height = 100
    End Sub

#Region "IHost"
    Public Property Scaled As clsScaleHelper Implements IHost.Scaled
    Public Property HeightRow As Integer Implements IHost.HeightRow
    Public ReadOnly Property TotalBars As Integer Implements IHost.TotalBars
    Public ReadOnly Property StartBar As Integer Implements IHost.StartBar
    Public ReadOnly Property EndBar As Integer Implements IHost.EndBar
    Public ReadOnly Property VisibleBarCount As Integer Implements IHost.VisibleBarCount
    Public Property ForeColor As Color Implements IHost.ForeColor
    Public Property BackColor As Color Implements IHost.BackColor
    Public ReadOnly Property Font As Font Implements IHost.Font
    Public ReadOnly Property MainChart As Object Implements IHost.MainChart

    ''' <summary>
    ''' Converts the scale coordinates to pixels, draws the line on the Bitmap and prints it.
    ''' </summary>
    Public Sub DrawLine(ByVal pp As Pen, ByVal x1 As Decimal, ByVal y1 As Decimal, ByVal x2 As Decimal, ByVal y2 As Decimal) Implements IHost.DrawLine
        Dim p1 As New Point(Scaled.ToPixelX(x1), Scaled.ToPixelY(y1))
        Dim p2 As New Point(Scaled.ToPixelX(x2), Scaled.ToPixelY(y2))
        Using g = Graphics.FromImage(Bitmap)
            g.DrawLine(pp, p1, p2)
        End Using
        m_Out.WriteLine("DrawLine {0} {1} ({2}, {3})-({4}, {5}) pixels ({6}, {7})-({8}, {9})",
                        pp.Color.Name, pp.DashStyle, x1, y1, x2, y2, p1.X, p1.Y, p2.X, p2.Y)
    End Sub

    Public Sub RecalculateIndicator() Implements IHost.RecalculateIndicator
    End Sub
    Public Sub DrawBars(ByVal cc As Color, ByVal BarIndex As Integer, ByVal Open As Decimal, ByVal High As Decimal, ByVal Low As Decimal, ByVal Close As Decimal) Implements IHost.DrawBars
    End Sub
    Public Sub DrawLineMainChart(ByVal pp As Pen, ByVal x1 As Decimal, ByVal y1 As Decimal, ByVal x2 As Decimal, ByVal y2 As Decimal) Implements IHost.DrawLineMainChart
    End Sub
#End Region
End Class
