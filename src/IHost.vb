Imports System.ComponentModel

''' <summary>
''' This interface is used by the host
''' </summary>
''' <remarks></remarks>
<TypeConverter(GetType(ExpandableObjectConverter))> _
Public Interface IHost
    ''' <summary>
    ''' Font is read-only on the host, while ForeColor and BackColor below can also be set through
    ''' this interface.
    ''' </summary>
    ReadOnly Property Font() As Font
    Property ForeColor() As Color
    Property BackColor() As Color
    Property Scaled() As clsScaleHelper
    Property HeightRow() As Integer
    Sub RecalculateIndicator()
    ''' <summary>
    ''' DrawLine and DrawLineMainChart take the same pen and Decimal coordinates, so a caller picks
    ''' the target only by choosing which method to call.
    ''' </summary>
    Sub DrawLine(ByVal pp As Pen, ByVal x1 As Decimal, ByVal y1 As Decimal, ByVal x2 As Decimal, ByVal y2 As Decimal)
    ''' <summary>
    ''' One color applies to the whole bar; the four Decimal prices describe the bar at position
    ''' BarIndex.
    ''' </summary>
    Sub DrawBars(ByVal cc As Color, ByVal BarIndex As Integer, ByVal Open As Decimal, ByVal High As Decimal, ByVal Low As Decimal, ByVal Close As Decimal)
    Sub DrawLineMainChart(ByVal pp As Pen, ByVal x1 As Decimal, ByVal y1 As Decimal, ByVal x2 As Decimal, ByVal y2 As Decimal)
    ReadOnly Property TotalBars() As Integer
    ReadOnly Property StartBar() As Integer
    ReadOnly Property EndBar() As Integer
    ReadOnly Property VisibleBarCount() As Integer
    ''' <summary>
    ''' MainChart is typed as Object, so callers must cast it before using any members.
    ''' </summary>
    ReadOnly Property MainChart() As Object
End Interface
