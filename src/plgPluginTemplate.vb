Option Explicit On

Imports System.ComponentModel
Imports System.Drawing.Drawing2D


''' <summary>
''' This is a template class.  Copy contents of this file to a new vb file and modify.
''' </summary>
''' <remarks></remarks>
Public Class plgPluginTemplate
    Implements IScript, IDisposable

    Protected _HorizontalLinesAt As String
    Protected _HorizontalLinesCollection As New ArrayList
    Protected _HorizontalLine As New PixelPen(Color.White)

    Protected _IsReady As Boolean = False
    ''' <summary>
    ''' Handle to the host is stored here by the Initialize method
    ''' </summary>
    ''' <remarks></remarks>
    Protected _host As IHost
    Protected _Title As String
    Protected _AllowHeightResize As Boolean = False
    Protected _AllowMouseCrossbar As Boolean = False

    '/////////////////////////////////// Host  //////////////////////////////////// 
    Public Property aaaName() As String
        Get
            Return _Title
        End Get
        Set(value As String)
            _Title = value
        End Set
    End Property
    <Browsable(False)> _
    Public Overridable ReadOnly Property this() As IHost Implements IScript.this
        Get
            Return _host
        End Get
    End Property
    <Browsable(False)> _
    Public Overridable ReadOnly Property Title() As String Implements IScript.Title
        Get
            Return _Title
        End Get
    End Property
    <Browsable(False)> _
    Private ReadOnly Property IScript_AllowHeightResize() As Boolean Implements IScript.AllowHeightResize
        Get
            Dim result As Boolean = Me.AllowHeightResize
            If (_host IsNot Nothing) Then
                If (result = True) Then
                    _host.HeightRow = 1
                End If
            End If
            Return result
        End Get
    End Property
    <Browsable(False)> _
    Public Overridable ReadOnly Property AllowHeightResize() As Boolean
        Get
            Return _AllowHeightResize
        End Get
    End Property
    <Browsable(False)> _
    Public Overridable ReadOnly Property AllowMouseCrossbar() As Boolean Implements IScript.AllowMouseCrossbar
        Get
            Return _AllowMouseCrossbar
        End Get
    End Property
    <Browsable(False)> _
    Public Overridable ReadOnly Property HasData() As Boolean Implements IScript.HasData
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Method for classes that derive from this template to use. 
    ''' Called by Initialize below before setting a _IsReady = True
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub Initialize()
    End Sub

    ''' <summary>
    ''' This method is required by the interface. This instance will belong to the host.
    ''' </summary>
    ''' <param name="Host"></param>
    ''' <remarks>Setting _IsReady here until copying, compiling and running is confirmed. Then move it to initialize.</remarks>
    <Browsable(False)> _
    Private Sub Initialize(ByVal Host As IHost) Implements IScript.Initialize
        _host = Host
        _Title = Me.GetType.Name
        If _Title.Substring(0, 3) = "plg" Then
            _Title = Me.Title.Substring(3)
        End If
        Me.HorizontalLinesAt = "10,50,90"
        _HorizontalLine.Color = Color.DimGray
        _HorizontalLine.DashStyle = Drawing2D.DashStyle.Dot
        'Do all derived initialization here
        Initialize()
        _IsReady = True
    End Sub

    ''' <summary>
    ''' Indicates that all variables have been initialized.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Browsable(False)> _
    Public Overridable ReadOnly Property IsReady() As Boolean Implements IScript.IsReady
        Get
            Return _IsReady
        End Get
    End Property

    ''' <summary>
    ''' Placeholder method
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub MouseDrawCursor(Optional ByVal g As Drawing.Graphics = Nothing, Optional ByVal CalledBy As Integer = -1) Implements IScript.MouseDrawCursor
    End Sub

    ''' <summary>
    ''' Placeholder method
    ''' </summary>
    ''' <param name="Sender"></param>
    ''' <remarks></remarks>
    Public Overridable Sub PaintBelowBar(ByVal Sender As Object) Implements IScript.PaintBelowBar
    End Sub

    ''' <summary>
    ''' Placeholder method
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Overridable Sub RecalculateDrawing(ByVal e As System.Windows.Forms.PaintEventArgs)
    End Sub

    Private Sub IScript_RecalculateDrawing(ByVal e As System.Windows.Forms.PaintEventArgs) Implements IScript.RecalculateDrawing
        Dim h As Decimal
        With _host
            For Each h In _HorizontalLinesCollection
                If _HorizontalLine.Visible = True Then
                    .DrawLine(_HorizontalLine.Pen, .StartBar, h, .EndBar, h)
                End If
            Next
        End With
        RecalculateDrawing(e)
    End Sub


    ''' <summary>
    ''' Look for D-line, Demand-line, Supply-line
    ''' Format: "0,50"
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Overridable Property HorizontalLinesAt() As String
        Get
            Return _HorizontalLinesAt
        End Get
        Set(ByVal value As String)
            _HorizontalLinesAt = value
            Dim x() As String = _HorizontalLinesAt.Split(","c)
            Dim y As String
            _HorizontalLinesCollection.Clear()
            For Each y In x
                _HorizontalLinesCollection.Add(Val(y))
            Next
        End Set
    End Property

    ''' <summary>
    ''' Pen used by routine to draw horizontal line(s)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' This was changed from a Pen object to a PixelPen object
    ''' </remarks>
    Public Overridable Property HorizontalLine() As PixelPen
        Get
            Return _HorizontalLine
        End Get
        Set(ByVal val As PixelPen)
            _HorizontalLine = val
        End Set
    End Property

    ''' <summary>
    '''  Changing variable to nothing releases it!
    '''  If it does not have a Reset method then it's a simple variable 
    '''  and it does not need to be reset.
    ''' </summary>
    ''' <param name="variable"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function CannotReset(ByVal variable As Object) As Boolean
        If variable Is Nothing Then
            Return True
        End If
        Try
            variable.reset()
        Catch ex As MissingMemberException
            Return True
        End Try
        Return False
    End Function

    Public Overridable Sub RecalculateIndicator() Implements IScript.RecalculateIndicator
    End Sub

    Public Overridable Sub RepaintDrawing(ByVal pe As System.Windows.Forms.PaintEventArgs) Implements IScript.RepaintDrawing
    End Sub

    Public Overridable Sub Append(ByVal Price As Decimal, ByVal size As Integer, ByVal timestamp As Long) Implements IScript.Append
    End Sub

    Public Overridable Sub Replace(ByVal Price As Decimal, ByVal size As Integer, ByVal timestamp As Long) Implements IScript.Replace
    End Sub


#Region " IDisposable Support "
    ' To detect redundant calls
    Private disposedValue As Boolean = False

    ' IDisposable
    Private Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                FreeManagedResources()
            End If
            FreeUnmanagedResources()
        End If
        Me.disposedValue = True
    End Sub


    ''' <summary>
    ''' Derived classes should overide these methods
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub FreeManagedResources()
    End Sub

    Public Overridable Sub FreeUnmanagedResources()
    End Sub
#End Region

    Public Sub Dispose()
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    Private Sub System_IDisposable_Dispose() Implements System.IDisposable.Dispose
        Me.Dispose()
    End Sub
    Private Sub IScript_Dispose() Implements IScript.Dispose
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Set when created by indicator plugin manager.  Used by default value22 when class is created.
    ''' </summary>
    ''' <param name="Title"></param>
    ''' <remarks>Was marked as Private, but that does not seem right for a pulic interface</remarks>
    Public Sub SetTitle(ByVal Title As String) Implements IScript.SetTitle
        _Title = Title
    End Sub

    Public Overridable ReadOnly Property Result(ByVal Index As Integer, Optional ByVal Offset As Integer = 0) As Decimal
        Get
        End Get
    End Property

End Class
