Imports System.IO

Public Class TemplateTests
    ''' <summary>
    ''' A plug-in as a user derives it from the template.
    ''' </summary>
    Private Class plgResizable : Inherits plgPluginTemplate
        ''' <summary>
        ''' Records the order in which Dispose calls the two overrides.
        ''' </summary>
        Public Freed As New List(Of String)
        Public Sub New()
            ' Setting the backing field in the constructor is enough for Initialize to treat the
            ' plug-in as resizable.
            _AllowHeightResize = True
        End Sub
        Public Overrides Sub FreeManagedResources()
            Freed.Add("managed")
        End Sub
        Public Overrides Sub FreeUnmanagedResources()
            Freed.Add("unmanaged")
        End Sub
        Public Function TryReset(ByVal variable As Object) As Boolean
            Return CannotReset(variable)
        End Function
    End Class

    Private Shared Function Lines(out As StringWriter) As String()
        ' Splits on both CRLF and LF and drops empty entries. Clearing the builder means the next
        ' call returns only output written since.
        Dim r = out.ToString().Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        out.GetStringBuilder().Clear()
        Return r
    End Function

    <Fact>
    Public Sub Job8_HostedTemplateDrawsItsLinesThroughTheHost()
        Dim out As New StringWriter
        Dim host As New clsHost(20, out)
        Dim template As New plgPluginTemplate
        Dim plugin As IScript = template
        plugin.Initialize(host)
        Assert.Equal("PluginTemplate", plugin.Title)
        Assert.True(plugin.IsReady)
        plugin.RecalculateDrawing(Nothing)
        ' The host is 20 bars by 0 to 100 on a 200 × 100 bitmap, so x scales by 10 and y by 1. The
        ' default lines at 10, 50 and 90 keep their y values in pixels.
        Assert.Equal({"DrawLine DimGray Dot (0, 10)-(20, 10) pixels (0, 10)-(200, 10)",
                      "DrawLine DimGray Dot (0, 50)-(20, 50) pixels (0, 50)-(200, 50)",
                      "DrawLine DimGray Dot (0, 90)-(20, 90) pixels (0, 90)-(200, 90)"}, Lines(out))
        template.HorizontalLinesAt = "20,80"
        plugin.RecalculateDrawing(Nothing)
        Assert.Equal(2, Lines(out).Length)
        template.HorizontalLine.Visible = False
        plugin.RecalculateDrawing(Nothing)
        ' Hiding the line setting stops every DrawLine call, not just some of them.
        Assert.Empty(Lines(out))
        plugin.SetTitle("Renamed")
        Assert.Equal("Renamed", plugin.Title)
    End Sub

    <Fact>
    Public Sub Job8_HeightResizeDisposeAndReset()
        Dim host As New clsHost(1, TextWriter.Null) With {.HeightRow = 5}
        Dim plain As IScript = New plgPluginTemplate
        plain.Initialize(host)
        Assert.False(plain.AllowHeightResize)
        Assert.Equal(5, host.HeightRow)
        Dim resizable As New plgResizable
        Dim plugin As IScript = resizable
        plugin.Initialize(host)
        ' The title is expected to be the class name without its plg prefix, as PluginTemplate is
        ' for plgPluginTemplate.
        Assert.Equal("Resizable", plugin.Title)
        Assert.True(plugin.AllowHeightResize)
        ' A plain plug-in leaves HeightRow at 5, while a resizable one sets it to 1 during
        ' Initialize.
        Assert.Equal(1, host.HeightRow)

        Dim fifo As New clsFIFO(Of Integer)
        fifo.Add(1)
        ' For a FIFO, CannotReset empties it and returns False. For Nothing or a plain number it
        ' returns True.
        Assert.False(resizable.TryReset(fifo))
        Assert.Equal(0, fifo.Length)
        Assert.True(resizable.TryReset(Nothing))
        Assert.True(resizable.TryReset(5))

        plugin.Dispose()
        resizable.Dispose()
        ' Two Dispose calls still free each kind of resource once, managed first and then
        ' unmanaged.
        Assert.Equal({"managed", "unmanaged"}, resizable.Freed)
    End Sub

    <Fact>
    Public Sub Job9_ExampleHostsTheTemplateAndPrintsTheAverages()
        Dim out As New StringWriter
        Dim saved = Console.Out
        Console.SetOut(out)
        ' Finally puts the console back even if Main throws, so later tests print normally.
        Try
            Program.Main({"20,80", "10", "40", "70"})
        Finally
            Console.SetOut(saved)
        End Try
        Dim printed = Lines(out)
        Assert.Equal("Title PluginTemplate, IsReady True", printed(0))
        ' Three prices make three bars, so the line at 80 spans x from 0 to 3 and still covers all
        ' 200 pixels.
        Assert.Equal("DrawLine DimGray Dot (0, 80)-(3, 80) pixels (0, 80)-(200, 80)", printed(2))
        ' For 10, 40, 70 with size 3, the mean is 40. The exponential weight is 0.5: 5, then 22.5,
        ' then 46.25. The weighted result is (10 + 80 + 210) / 6 = 50.
        Assert.Equal("Price 70: clsAverage 40 clsAverageExponential 46.25 clsAverageWeighted 50 clsSMA 50", printed(6))
        ' Deviations of −30, 0 and 30 give a variance of 1800 / 3 = 600, whose square root is
        ' about 24.49.
        Assert.StartsWith("StandardDeviation 24.49", printed(7))
    End Sub
End Class
