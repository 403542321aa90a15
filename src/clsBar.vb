''' <summary>
''' Holds one bar's prices, volume, timestamps, colors and remarks as public fields.
''' </summary>
Public Class clsBar
#Region "Bars_Data"

    Public Open, High, Low, Close, Volume As Decimal
    Public OpenTimestamp, CloseTimestamp As Long


    Public ForeColor, BackColor, HighLight As Drawing.Color

    Public Remarks As String

#End Region
End Class
