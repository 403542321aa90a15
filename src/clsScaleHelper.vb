' Converts between pixel positions and scale coordinates through scale = origin + pixel × factor,
' using Left and FactorX for X and Bottom and FactorY for Y. Setting Width or Height derives the
' factor as range ÷ pixels, and setting FactorX or FactorY recomputes the stored range the other
' way. Most setters call Adjust, which raises ScaleChanged unless IsEventAllowed is False;
' FactorX, FactorY and Parent do not. The zoom methods change a factor, then shift the origin so
' the point under the given pixel keeps its scale value.
Option Explicit On
Option Strict On
''' <summary>
''' This class converts 'Pixels' to 'System' and Vice versa.
''' </summary>
''' <remarks>For more info see ToScaleX and ToScaleY and ToPixelX and ToPixelY</remarks>
Public Class clsScaleHelper
#Region " Public Data "
#Region " Scale Event "
    Public Event ScaleChanged(ByVal Sender As clsScaleHelper)
#End Region
#End Region

#Region " Private Data "
    Private m_scalewidth As Decimal = 0, m_scaleheight As Decimal = 0, m_scaletop As Decimal = 0
    Private m_scalefactorx As Decimal = Decimal.One, m_scalefactorY As Decimal = Decimal.One
    Private m_scaleleft As Decimal = 0, m_scalebottom As Decimal = 0
    Private m_SizePixel As Drawing.Size

    ''' <summary>
    ''' When False, Adjust raises nothing, so changes go unannounced until it is True again and
    ''' another setter runs.
    ''' </summary>
    Private _IsEventAllowed As Boolean = True
    Private m_parent As Object
#End Region

#Region " Private Methods"
    Private Sub Adjust()
        If IsEventAllowed Then
            RaiseEvent ScaleChanged(Me)
        End If
    End Sub
#End Region
#Region "Behaviour"
    Public Property IsEventAllowed() As Boolean
        Get
            Return _IsEventAllowed
        End Get
        Set(ByVal value As Boolean)
            _IsEventAllowed = value
        End Set
    End Property
#End Region

#Region "Pixel Affected Properties "
#Region " Basics"
    ''' <summary>
    ''' Gets/Sets Bitmap Size
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property SizePixel() As Drawing.Size
        Get
            Return m_SizePixel
        End Get
        Set(ByVal value As Drawing.Size)
            ' Changing pixel size leaves factors and stored Width and Height untouched; only a
            ' later factor or range assignment recomputes them.
            m_SizePixel = value
            Adjust()
        End Set
    End Property
    Public Property HeightPixel() As Integer
        Get
            Return m_SizePixel.Height
        End Get
        Set(ByVal value As Integer)
            m_SizePixel.Height = value
            Adjust()
        End Set
    End Property
    Public Property WidthPixel() As Integer
        Get
            Return m_SizePixel.Width
        End Get
        Set(ByVal value As Integer)
            m_SizePixel.Width = value
            Adjust()
        End Set
    End Property
#End Region
#Region "Scale Properties Control Top"
    Public Property Top() As Decimal
        Get
            Return m_scaletop
        End Get
        Set(ByVal Value As Decimal)
            ' Values not above Bottom are ignored; otherwise Height becomes Top − Bottom, setting
            ' FactorY and raising ScaleChanged, but with HeightPixel 0 only m_scaletop changes.
            If Value > m_scalebottom Then
                m_scaletop = Value
                Height = m_scaletop - m_scalebottom
            End If
        End Set
    End Property
#End Region
#Region "Scale Properties Control Parent"
    Public Property Parent() As Object
        Get
            Return m_parent
        End Get
        Set(ByVal Value As Object)
            m_parent = Value
        End Set
    End Property
#End Region
#Region "Scale Properties Control Left"
    Public Property Left() As Decimal
        Get
            Return m_scaleleft
        End Get
        Set(ByVal Value As Decimal)
            m_scaleleft = Value
            Adjust()
        End Set
    End Property
#End Region
#Region "Zoom"
    Public Sub ZoomX(ByVal ScaleXDelta As Decimal, ByVal Location As Drawing.Point)
        ' With Left 0, FactorX 2, X 100 and delta 2, the old value is 200, FactorX becomes 1, the
        ' new value 100, and Left moves to 100 so pixel 100 maps to 200 again; a delta of zero
        ' throws DivideByZeroException.
        Dim tmp_oldscale As Decimal = Left + (Location.X * FactorX)


        FactorX /= (ScaleXDelta)
        Dim tmp_newscale As Decimal = Left + (Location.X * FactorX)
        Left += (tmp_oldscale - tmp_newscale)

    End Sub
    Public Sub ZoomY(ByVal ScaleYDelta As Decimal, ByVal Location As Drawing.Point)
        ' Same as ZoomX on the Y axis, shifting Bottom, whose setter raises ScaleChanged while the
        ' FactorY setter does not.
        Dim tmp_oldscale = ToScaleY(Location.Y)
        FactorY /= (ScaleYDelta)
        Dim tmp_newscale = ToScaleY(Location.Y)
        Bottom += (tmp_oldscale - tmp_newscale)
    End Sub
#End Region
#Region "Scale Properties Control Bottom"
    Public Property Bottom() As Decimal
        Get
            Return m_scalebottom
        End Get
        Set(ByVal Value As Decimal)
            m_scalebottom = Value
            Adjust()
        End Set
    End Property
#End Region
#Region "Scale Properties Control Factor(X and Y) "
    Public Property FactorX() As Decimal
        Get
            Return m_scalefactorx
        End Get
        Set(ByVal Value As Decimal)
            m_scalefactorx = Value
            ' Non-positive factors are stored but leave Width unchanged.
            If m_scalefactorx > 0 Then m_scalewidth = WidthPixel * m_scalefactorx
        End Set
    End Property
    Public Property FactorY() As Decimal
        Get
            Return m_scalefactorY
        End Get
        Set(ByVal Value As Decimal)
            m_scalefactorY = Value
            If m_scalefactorY > 0 Then m_scaleheight = HeightPixel * m_scalefactorY
        End Set
    End Property
#End Region
#End Region

#Region "Range Properties (Pixel Affected)"
#Region "Scale Properties Control I.Width"
    ''' <summary>
    ''' Gets/Sets The Scale  Width (the Range)
    ''' </summary>
    ''' <value></value>
    ''' <remarks>Property Affected by 'WidthInPixel' 'FactorX'</remarks>
    Public Property Width() As Decimal
        Get

            ' Defaults to one unit per pixel. The getter mutates state without raising the event,
            ' and with WidthPixel 0 it gives 0, as Height does.
            If m_scalewidth = 0 And WidthPixel > 0 Then
                m_scalewidth = WidthPixel
                m_scalefactorx = m_scalewidth / WidthPixel
            End If
            Return m_scalewidth
        End Get
        Set(ByVal Value As Decimal)
            ' Ignored for non-positive values or a zero pixel width, which would divide by zero;
            ' Width 1000 over 500 pixels gives FactorX 2.
            If Value > 0 And WidthPixel > 0 Then
                m_scalewidth = Value
                m_scalefactorx = m_scalewidth / WidthPixel
                Adjust()
            End If
        End Set
    End Property
#End Region
#Region "Scale Properties Control I.Height"
    ''' <summary>
    ''' Gets/Sets The Scale  Height (the Range)
    ''' </summary>
    ''' <value></value>
    ''' <remarks> Property Affected by 'HeightInPixel' and 'FactorY'</remarks>
    Public Property Height() As Decimal
        Get
            ' A zero stored height reports the pixel height, one unit per pixel, without storing
            ' it.
            If m_scaleheight = 0 Then Return HeightPixel
            Return m_scaleheight
        End Get
        Set(ByVal Value As Decimal)
            If Value > 0 And HeightPixel > 0 Then
                m_scaleheight = Value
                m_scalefactorY = m_scaleheight / HeightPixel
                Adjust()
            End If
        End Set
    End Property
#End Region
#End Region

#Region "Conversion Methods"
#Region "Viewport Pixel to System COORDINATES SYSTEM and Vice versa"
#Region "X"
    'LEFT POINT+Cliented X
    Public Function ToScaleX(ByVal PixelX As Integer) As Decimal
        ' Convert.ToInt32 rounds to a whole number, halves to even, though the return type is
        ' Decimal, unlike ToScaleY.
        Return Convert.ToInt32(Left + (PixelX * FactorX))
    End Function
    'ConverttoPlex X to PIXEL X
    Public Function ToPixelX(ByVal ScaleX As Decimal) As Integer
        ' Inverse of ToScaleX, rounded to the nearest pixel; a FactorX of 0 throws
        ' DivideByZeroException.
        Return Convert.ToInt32((ScaleX - Left) / FactorX)
    End Function
    Public Function ToPixelWidth(ByVal ScaleSourceX As Decimal) As Integer
        ' Converts a length rather than a position, so Left is not subtracted.
        Return Convert.ToInt32((ScaleSourceX) / FactorX)
    End Function
#End Region
#Region "Y"
    'Top point+Cliented Y
    Public Function ToScaleY(ByVal PixelY As Decimal) As Decimal
        Return Bottom + (PixelY * FactorY)
    End Function
    'ConverttoPlex Y to PIXEL Y
    Public Function ToPixelY(ByVal ScaleY As Decimal) As Integer
        Return Convert.ToInt32((ScaleY - Bottom) / FactorY)
    End Function
    Public Function ToPixelHeight(ByVal ScaleSourceY As Decimal) As Integer
        ' Adds one pixel to the converted length, unlike ToPixelWidth.
        Return Convert.ToInt32((ScaleSourceY / FactorY) + 1)
    End Function

#End Region
#End Region


#End Region

End Class
