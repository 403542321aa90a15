' Keeps a recency-weighted moving average over the values the base class stores. A parallel array
' holds each value times its weight, with the newest at weight Length and the oldest at 1, and the
' average is their sum over Length×(Length+1)/2. The first Add fills every slot with one value.
' Each later Add on a full buffer first lowers every weight by one, then writes the new value at
' full weight. Snapshots save this array and its counters along with the base state.
Option Explicit On
Option Strict On

<System.Diagnostics.DebuggerNonUserCode()> _
Public Class clsSMA
    Inherits PluginInterface.clsAverage
    '============================Initialization
    Sub New(ByVal TotalMemberCount As Integer)
        Size = TotalMemberCount
    End Sub
    Public Overrides Sub Reset()
        '------------------------------
        MyBase.Reset()
        '------------------------------
        m_WeightedAverage = 0
        ' m_WeightedBuffer is allocated only here, so Reset must run before the first Add or
        ' Replace.
        ReDim m_WeightedBuffer(Size - 1)
        '------------------------------        
    End Sub
    '============================Snapshots
    Private CSm_OldLength As Integer
    Private CSm_Divisor As Double
    Private CSm_WeightedAverage As Double
    Private CSm_WeightedBuffer() As Double
    Private CSm_FirstAdd As Boolean
    Public Overrides Sub SnapshotCreate()
        '------------------------------
        MyBase.SnapshotCreate()
        '------------------------------
        CSm_OldLength = m_OldLength
        CSm_Divisor = m_Divisor
        CSm_WeightedAverage = m_WeightedAverage
        CSm_WeightedBuffer = CType(m_WeightedBuffer.Clone, Double())
        CSm_FirstAdd = m_FirstAdd
        '------------------------------
    End Sub

    Public Overrides Sub SnapshotRestore()
        '------------------------------
        MyBase.SnapshotRestore()
        '------------------------------
        m_OldLength = CSm_OldLength
        m_Divisor = CSm_Divisor
        m_WeightedAverage = CSm_WeightedAverage
        ' Cloned again so one snapshot can be restored more than once; without a prior
        ' SnapshotCreate, CSm_WeightedBuffer is Nothing and Clone throws.
        m_WeightedBuffer = CType(CSm_WeightedBuffer.Clone, Double())
        m_FirstAdd = CSm_FirstAdd
        '------------------------------
    End Sub

    '============================Interface
    Public Overrides ReadOnly Property Average() As Double
        Get
            Return m_WeightedAverage
        End Get
    End Property
    ''' <summary>
    ''' The weighted write uses m_Pointer as MyBase.Replace leaves it, so it must come before
    ''' CalculateWeightedAverage, which moves m_Pointer through WeightedItem.
    ''' </summary>
    Public Overrides Sub Replace(ByVal Value As Double)
        ' After only the first Add, every slot holds that one value, so a replacement refills the
        ' whole buffer instead of the newest slot.
        If m_FirstAdd Then
            Me.Reset()
            Me.Add(Value)
        Else


            '-----------------------------------------------------Everytime replace is used to update the last value
            MyBase.Replace(Value)
            '-----------------------------------------------------Needs to replce the weighted value at position of head and substract the old values
            m_WeightedBuffer(m_Pointer) = (Value) * MyBase.Length
            '-----------------------------------------------------Replace the weighted average with same self multiplied and added divided by divisor
            CalculateWeightedAverage()
        End If
    End Sub
    Private m_FirstAdd As Boolean
    Public Overrides Sub Add(ByVal Value As Double)
        '=========================Initial Cycle For Base Class Adding
        ' When full, every older weight drops by one before the oldest slot is overwritten.
        ReduceWeight()
        If m_FirstAdd Then m_FirstAdd = False
        ' True only after an Add that began on a non-full buffer, which the loop below then fills.
        If MyBase.Length <> MyBase.Size Then m_FirstAdd = True
        Do
            MyBase.Add(Value)
            ' Weight equals the current Length, so the fill gives weights 1 to Size; Size 3 and
            ' value 10 give 10, 20, 30, divisor 6, average 10.
            m_WeightedBuffer(m_Pointer) = (Value) * MyBase.Length
        Loop While MyBase.Length <> MyBase.Size
        '=========================Every Time Add is used If a buffer is full by nature because the last value is the oldest so replace it from the Datamember and the weighted buffer.
        CalculateWeightedAverage()
    End Sub
    '=======================================================================================================================================
    '========================================================================Privates

    '===========================Reducing prev values
    Private Sub ReduceWeight()
        ' Subtracting each raw value lowers every weight by one; after Add(10) on Size 3, Add(16)
        ' turns 10, 20, 30 into 0, 10, 20, and 16 at weight 3 replaces the zero slot, giving 78 /
        ' 6 = 13.
        If MyBase.Length = MyBase.Size Then
            For i As Integer = 0 To MyBase.Length - 1
                Me.m_WeightedBuffer(i) -= m_OriginalBuffer(i)
            Next
        End If
    End Sub
    '===========================
    Private Sub CalculateWeightedAverage()
        Dim tmp_divident As Double
        For x As Integer = 0 To MyBase.Length - 1
            '--------------------------------------------------Calculares the average
            tmp_divident += Me.WeightedItem(x)
        Next
        m_WeightedAverage = tmp_divident / Me.Divisor
    End Sub
    Private m_OldLength As Integer
    Private m_Divisor As Double
    Private ReadOnly Property Divisor() As Double
        Get
            If m_OldLength <> MyBase.Length Then
                ' Sum of weights 1 to n; floating division keeps odd lengths exact, e.g. Length 5
                ' gives 2.5 × 6 = 15. Cached until Length changes.
                m_Divisor = ((MyBase.Length / 2) * (MyBase.Length + 1))
                m_OldLength = MyBase.Length
            End If
            Return m_Divisor
        End Get
    End Property
    Private m_WeightedAverage As Double
    Private m_WeightedBuffer() As Double
    Private ReadOnly Property WeightedItem(Optional ByVal Index As Integer = -1024) As Double
        Get
            If Index = -1024 Then Index = Math.Min(MyBase.Length - 1, MyBase.Size - 1)
            If Index < 0 Or Index >= MyBase.Size Then
                If MyBase.Length = 0 Then Throw New Exception("WeightedItem current has no elements, unable to return any items.")
                Throw New Exception("WeightedItem Index " & CStr(Index) & " out of range. Valid Range is 0 to " & CStr(MyBase.Size - 1))
            End If
            ' Maps a position counted from the oldest element to a physical slot and leaves
            ' m_Pointer there, overwriting what callers had in it.
            m_Pointer = (m_StartPointer + Index) Mod MyBase.Size
            Return m_WeightedBuffer(m_Pointer)
        End Get
    End Property


    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            m_WeightedBuffer = Nothing
        End If
        MyBase.Dispose(disposing)

    End Sub
End Class
