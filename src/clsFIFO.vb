''' <summary>
''' The FIFO that the averages build on: clsFIFOUnsafe's ring buffer under the name they inherit.
''' </summary>
Public Class clsFIFO(Of t) : Inherits clsFIFOUnsafe(Of t)
End Class
