' Wraps a GDI+ Pen for editing as one expandable property. Color, Width and DashStyle read and
' write the pen itself, while Visible is a separate flag the pen does not hold.
Option Explicit On
Option Strict On
Imports System.ComponentModel
<TypeConverter(GetType(ExpandableObjectConverter))> _
Public Class PixelPen
    Private _Pen As New Drawing.Pen(Drawing.Color.White)
    <Browsable(False)> _
    Public ReadOnly Property Pen() As Drawing.Pen
        Get
            Return _Pen
        End Get
    End Property
    Sub New()

    End Sub
    Sub New(ByVal DefaultColor As Drawing.Color)
        Me.Color = DefaultColor
    End Sub
    Public Property Color() As Drawing.Color
        Get
            Return _Pen.Color
        End Get
        Set(ByVal Value As Drawing.Color)
            _Pen.Color = Value
        End Set
    End Property

    Public Property Width() As Integer
        Get
            ' CInt rounds the pen's Single width to the nearest whole number, halves to even, so a
            ' width of 2.5 set on Pen directly reads back as 2.
            Return CInt(_Pen.Width)
        End Get
        Set(ByVal value As Integer)
            _Pen.Width = value
        End Set
    End Property


    Public Property DashStyle() As Drawing.Drawing2D.DashStyle
        Get
            Return _Pen.DashStyle
        End Get
        Set(ByVal Value As Drawing.Drawing2D.DashStyle)
            _Pen.DashStyle = Value
        End Set
    End Property

    Public Property Visible() As Boolean = True


End Class
