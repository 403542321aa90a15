Option Strict On

Imports System.ComponentModel

''' <summary>
''' This interface is used by the host and by the plugins.
''' </summary>
''' <remarks></remarks>
<TypeConverter(GetType(ExpandableObjectConverter))> _
Public Interface IScript
    ''' <summary>
    ''' Browsable(False) keeps these read-only members out of a property browser, even though the
    ''' ExpandableObjectConverter lets the rest of the object expand there.
    ''' </summary>
    <Browsable(False)> ReadOnly Property this() As IHost
    <Browsable(False)> ReadOnly Property IsReady() As Boolean
    <Browsable(False)> ReadOnly Property HasData() As Boolean
    <Browsable(False)> ReadOnly Property AllowHeightResize() As Boolean
    <Browsable(False)> ReadOnly Property AllowMouseCrossbar() As Boolean
    <Browsable(False)> ReadOnly Property Title() As String
    ''' <summary>
    ''' Dispose is a plain Sub and the interface does not inherit IDisposable, so a Using block
    ''' cannot call it.
    ''' </summary>
    Sub Dispose()
    ''' <summary>
    ''' Title above is read-only, so SetTitle is the only member here that changes it.
    ''' </summary>
    Sub SetTitle(ByVal Title As String)
    Sub Initialize(ByVal Host As IHost)
    Sub RepaintDrawing(ByVal pe As System.Windows.Forms.PaintEventArgs)
    Sub PaintBelowBar(ByVal Sender As Object)    'Chart graphics  
    ''' <summary>
    ''' Append and Replace take identical parameters: a Decimal price, an Integer size and a Long
    ''' timestamp.
    ''' </summary>
    Sub Append(ByVal Price As Decimal, ByVal size As Integer, ByVal timestamp As Long)
    Sub Replace(ByVal Price As Decimal, ByVal size As Integer, ByVal timestamp As Long)
    Sub RecalculateDrawing(ByVal e As System.Windows.Forms.PaintEventArgs)
    Sub RecalculateIndicator()
    ''' <summary>
    ''' Both parameters are optional, so callers may pass no Graphics (Nothing) and no CalledBy
    ''' value (-1).
    ''' </summary>
    Sub MouseDrawCursor(Optional ByVal g As Drawing.Graphics = Nothing, Optional ByVal CalledBy As Integer = -1)
End Interface
