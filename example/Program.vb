Imports System.Windows.Forms

''' <summary>
''' Example "20,80" 10 40 70: hosts plgPluginTemplate with lines at the levels of the first
''' argument, then prints the averages of the prices that follow.
''' </summary>
Public Module Program
    Private Const AverageSize As Integer = 3

    Public Sub Main(ByVal args As String())
        Dim prices = args.Skip(1).Select(Function(a) Val(a)).ToArray()
        Dim host As New clsHost(prices.Length, Console.Out)
        Dim plugin As IScript = New plgPluginTemplate

        plugin.Initialize(host)
        Console.WriteLine("Title {0}, IsReady {1}", plugin.Title, plugin.IsReady)
        ' A host sets a plug-in's own properties by name, as its property grid does.
        If args.Length > 0 Then CallByName(plugin, "HorizontalLinesAt", CallType.Let, args(0))
        Using g = Graphics.FromImage(host.Bitmap)
            plugin.RecalculateDrawing(New PaintEventArgs(g, New Rectangle(Point.Empty, host.Bitmap.Size)))
        End Using
        Console.WriteLine("AllowHeightResize {0}, HeightRow {1}", plugin.AllowHeightResize, host.HeightRow)
        plugin.Dispose()

        Dim averages As clsAverage() = {New clsAverage(AverageSize), New clsAverageExponential(AverageSize),
                                        New clsAverageWeighted(AverageSize), New clsSMA(AverageSize)}
        For Each price In prices
            Console.Write("Price {0}:", price)
            For Each a In averages
                a.Add(price)
                Console.Write(" {0} {1}", a.GetType.Name, a.Average)
            Next
            Console.WriteLine()
        Next
        Console.WriteLine("StandardDeviation {0}", averages(0).StandardDeviation)
    End Sub
End Module
