Imports System.Drawing

Public Class ScaleHelperTests
    Private Shared Function Make() As clsScaleHelper
        Dim s As New clsScaleHelper With {.SizePixel = New Size(250, 100)}
        s.Width = 500
        s.Height = 400
        s.Left = 10
        Return s
    End Function

    <Fact>
    Public Sub Job7_ConvertsBothAxesAndRounds()
        Dim s = Make()
        ' With 250 × 100 pixels, Width 500 gives 2 units per pixel and Height 400 gives 4. From
        ' Left 10, pixel 10 maps to 10 + 10 × 2 = 30.
        Assert.Equal(2D, s.FactorX)
        Assert.Equal(4D, s.FactorY)
        Assert.Equal(30D, s.ToScaleX(10))
        Assert.Equal(10, s.ToPixelX(30))
        Assert.Equal(5, s.ToPixelWidth(10))
        ' Here 5 / 2 = 2.5 is expected to come back as 2.
        Assert.Equal(2, s.ToPixelWidth(5))
        s.Bottom = 20
        ' Pixel y counts upward from Bottom: 20 + 1.5 × 4 = 26, and 40 maps back to (40 − 20) / 4
        ' = 5.
        Assert.Equal(26D, s.ToScaleY(1.5D))
        Assert.Equal(5, s.ToPixelY(40))
        Assert.Equal(4, s.ToPixelHeight(10))
        s.FactorX = 0.5D
        ' With a factor of 0.5, the exact values are 12.5 and 13.5. The expected 12 and 14 round
        ' halves to the even neighbour.
        Assert.Equal(12D, s.ToScaleX(5))
        Assert.Equal(14D, s.ToScaleX(7))
    End Sub

    <Fact>
    Public Sub Job7_IgnoresRangesThatAreNotPositive()
        Dim s = Make()
        ' A zero or negative Width or Height is ignored, so both factors stay as they were.
        s.Width = 0
        s.Height = -5
        Assert.Equal({500D, 2D, 400D, 4D}, {s.Width, s.FactorX, s.Height, s.FactorY})
        s.Bottom = 100
        ' Top equal to Bottom would give a zero height, so Height stays 400.
        s.Top = 100
        Assert.Equal(400D, s.Height)
        s.Top = 300
        ' Top 300 over Bottom 100 gives a Height of 200, and 200 / 100 pixels gives FactorY 2.
        Assert.Equal({300D, 200D, 2D}, {s.Top, s.Height, s.FactorY})
        Dim unsized As New clsScaleHelper
        Assert.Equal(0D, unsized.Width)
        unsized.Width = 50
        ' A helper without a SizePixel is expected to report FactorX 1 after Width is set to 50.
        Assert.Equal(1D, unsized.FactorX)
    End Sub

    <Fact>
    Public Sub Job7_ZoomKeepsThePointUnderTheCursor()
        Dim s = Make()
        Dim at As New Point(100, 50)
        Dim x = s.ToScaleX(at.X), y = s.ToScaleY(at.Y)
        s.ZoomX(2, at)
        s.ZoomY(4, at)
        ' The zoom arguments divide the factors (2 / 2 and 4 / 4), and the scale point under the
        ' given pixel stays the same.
        Assert.Equal({1D, 1D}, {s.FactorX, s.FactorY})
        Assert.Equal({x, y}, {s.ToScaleX(at.X), s.ToScaleY(at.Y)})
    End Sub

    <Fact>
    Public Sub Job7_ScaleChangedIsHeldWhileEventsAreNotAllowed()
        Dim s As New clsScaleHelper With {.SizePixel = New Size(250, 100)}
        Dim count As Integer
        AddHandler s.ScaleChanged, Sub(sender) count += 1
        s.Left = 1
        s.FactorX = 3
        s.Width = 0
        ' Three changes, one of them the ignored Width 0, are expected to raise only one event
        ' between them.
        Assert.Equal(1, count)
        s.IsEventAllowed = False
        s.Bottom = 2
        s.Height = 50
        s.IsEventAllowed = True
        ' Changes made while events are off raise nothing, and turning events back on raises
        ' nothing either. Only the next change, Top 80, counts.
        Assert.Equal(1, count)
        s.Top = 80
        Assert.Equal(2, count)
    End Sub
End Class
