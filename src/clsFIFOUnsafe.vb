Option Explicit On
Option Strict On
''' <summary>
''' Just another FIFO, but without Bounds Checking for faster performance.
''' </summary>
''' <remarks>Unsafe meaning no locks etc and no bound checking too</remarks>
Public Class clsFIFOUnsafe(Of t)
    Implements IDisposable

#Region " My Data "
    Private _ReadOnly As New Object
    Private _ReadWrite As New Object
    Private _Debug As Boolean = False
#End Region


#Region " Constructor "
    ''' <summary>
    ''' Create a FIFO with 100 members, use size to change
    ''' </summary>
    Public Sub New()
        ' Setting Size runs Reset, which allocates the buffer; without this the buffer stays
        ' Nothing and Add fails.
        Size = 100
    End Sub
    ''' <summary>
    ''' Create a FIFO with a default size
    ''' </summary>
    ''' <param name="NewSize"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal NewSize As Integer)
        ' NewSize must be at least 1, because every pointer calculation takes Mod Size.
        Size = NewSize
    End Sub

#End Region

#Region "interface"
    Private m_Size As Integer
    ''' <summary>
    ''' Get \ Set the number of members in the FIFO(0 based)
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Size() As Integer
        Get
            Return m_Size
        End Get
        Set(ByVal value As Integer)
            ' Any change of Size discards all stored members, since Reset reallocates without
            ' preserving.
            m_Size = value
            Me.Reset()
        End Set
    End Property
    ''' <summary>
    ''' Make this FIFO White as is
    ''' </summary>
    ''' <remarks></remarks>
    Overridable Sub Reset()
        If _Debug Then Console.Write("1")
        ' ReDim without Preserve leaves every slot at the default of t and the FIFO empty.
        m_StartPointer = 0
        m_Length = 0
        ReDim m_OriginalBuffer(m_Size - 1)
        If _Debug Then Console.Write("1")
    End Sub

    Private m_Length As Integer
    Protected m_StartPointer As Integer
    Protected m_OriginalBuffer() As t

    Private CSm_Length As Integer
    Private CSm_StartPointer As Integer
    Private CSm_OriginalBuffer() As t


    ''' <summary>
    ''' Get \ Set  a member from the FIFO
    ''' </summary>
    ''' <param name="Index"> Number of element to access 0...'Length-1'</param>
    ''' <param name="Offset">'Getting element at an offset to the starting point</param>
    ''' <value>Value at position</value>
    ''' <remarks>Release</remarks>
    Property Item(ByVal Index As Integer, Optional ByVal Offset As Integer = 0) As t
        Get
            If _Debug Then Console.Write("R")
            ' Index -1 means the newest member; on an empty FIFO it stays -1 and the "no elements"
            ' message is thrown.
            If Index = -1 Then Index = Math.Min(m_Length - 1, m_Size - 1)
            ' Index is checked against Size, not Length, and Offset is not checked at all; it
            ' wraps around the ring.
            If Index < 0 Or Index >= m_Size Then
                If m_Length = 0 Then Throw New Exception("FIFO current has no elements, unable to return any items.")
                Throw New Exception("FIFO Index " & CStr(Index) & " out of range. Valid Range is 0 to " & CStr(m_Size - 1))

            End If
            ' Index 0 is the oldest member. With Size 5, start 3 and Index 4: (3 + 4) Mod 5 = 2.
            m_Pointer = CalculateRequestedPointer(Index, Offset)
            If _Debug Then Console.Write("R")
            Return m_OriginalBuffer(m_Pointer)
        End Get
        Set(ByVal Value As t)
            If _Debug Then Console.Write("2")
            If Index = -1 Then Index = Math.Min(m_Length - 1, m_Size - 1)
            If Index < 0 Or Index >= m_Size Then
                If m_Length = 0 Then Throw New Exception("FIFO current has no elements, unable to write any items.")
                Throw New Exception("FIFO Index " & CStr(Index) & " out of range. Valid Range is 0 to " & CStr(m_Size - 1))
            End If
            m_Pointer = CalculateRequestedPointer(Index, Offset)
            m_OriginalBuffer(m_Pointer) = Value
            If _Debug Then Console.Write("2")
        End Set
    End Property


    ''' <summary>
    ''' Add a member to the FIFO
    ''' </summary>
    ''' <param name="Value">Value to insert</param>
    ''' <remarks>Release</remarks>
    Overridable Sub Add(ByVal Value As t)
        '========================2
        If _Debug Then Console.Write("+")
        '==============================
        m_Pointer = CalculateRequestedPointer(m_Length)
        ' The write goes to slot start + Length; when full, that slot holds the oldest member, so
        ' it is overwritten.
        m_OriginalBuffer(m_Pointer) = Value
        If m_Length = m_Size Then
            ' When full, moving the start drops the overwritten oldest member and Length stays at
            ' Size. With Size 3 and start 0, slot 0 is overwritten and start becomes 1.
            m_StartPointer += 1
        Else
            m_Length += 1
        End If
        '========================2
        If _Debug Then Console.Write("+")
        '==============================
    End Sub

    ''' <summary>
    ''' Delete a member from the FIFO (Drop the last put member)
    ''' </summary>
    ''' <remarks>Release</remarks>
    Overridable Sub Remove()
        '========================4
        If _Debug Then Console.Write("4")
        '==============================
        If m_Length > 0 Then m_Length -= 1
        '========================4
        If _Debug Then Console.Write("4")
        '==============================
    End Sub
    ''' <summary>
    ''' Replace the value in the FIFO
    ''' </summary>
    ''' <param name="Value">Value to retain</param>
    ''' <remarks>Release</remarks>
    Overridable Sub Replace(ByVal Value As t)
        '======================5
        If _Debug Then Console.Write("5")
        '==============================
        Me.Item(-1, 0) = Value

        '======================5
        If _Debug Then Console.Write("5")
        '==============================
    End Sub
    ''' <summary>
    ''' FIFO Length readonly property
    ''' </summary>
    ''' <value>Return the number of members currently on the FIFO</value>
    ''' <remarks>Release</remarks>
    ReadOnly Property Length() As Integer
        Get
            If _Debug Then Console.Write("*")
            Return m_Length
        End Get
    End Property
    ''' <summary>
    ''' Backup needed stuff's status
    ''' </summary>
    ''' <remarks>Release</remarks>
    Overridable Sub SnapshotCreate()
        ' Only one snapshot level is kept; a new SnapshotCreate overwrites the previous one.
        CSm_StartPointer = m_StartPointer
        CSm_Length = m_Length
        ' The buffer is cloned so later Adds do not change the snapshot.
        CSm_OriginalBuffer = CType(m_OriginalBuffer.Clone, t())
    End Sub

    ''' <summary>
    ''' Restore Needed stuff's previus status
    ''' </summary>
    ''' <remarks>Release</remarks>
    Overridable Sub SnapshotRestore()
        ' SnapshotCreate must have run first, and Size must not have changed since then.
        m_StartPointer = CSm_StartPointer
        m_Length = CSm_Length
        ' It clones again so the same snapshot can be restored more than once.
        m_OriginalBuffer = CType(CSm_OriginalBuffer.Clone, t())
    End Sub
#End Region

#Region "Protected"
    ''' <summary>
    ''' Every Item access and Add overwrites m_Pointer; derived classes read it right after a base
    ''' call to find the slot just touched.
    ''' </summary>
    Protected m_Pointer As Integer

    Protected Function CalculateRequestedPointer(ByVal Index As Integer, Optional ByVal Offset As Integer = 0) As Integer
        Dim myIndex As Integer = m_StartPointer + Index + Offset
        ' VB Mod keeps the sign of the dividend, so negative sums are brought into range first.
        ' With Size 5, start 0 and Offset -2: -2 becomes 3.
        Do While myIndex < 0
            myIndex += m_Size
        Loop
        myIndex = myIndex Mod m_Size
        Return myIndex
    End Function
#End Region

#Region " Clean Up "
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Clearing releases references held in the slots; after Dispose the buffer is
                ' Nothing and Add or Item throws.
                If m_OriginalBuffer IsNot Nothing Then
                    Array.Clear(m_OriginalBuffer, 0, m_OriginalBuffer.Length)
                End If
                m_OriginalBuffer = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region
#End Region

End Class
