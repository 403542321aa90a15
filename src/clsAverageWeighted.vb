''' <summary>
''' Keeps a linearly weighted moving average. The newest value weighs Length and each older one
''' weighs one less. m_WeightedBuffer mirrors the ring slots and holds each value times its current
''' weight. Add lowers every weight by one before storing the new value, and Average returns the
''' cached result.
''' </summary>
<DebuggerNonUserCode()> _
Public Class clsAverageWeighted : Inherits clsAverage
    Private m_FirstAdd As Boolean
    Private m_OldLength As Integer
    Private m_Divisor As Double
    Private m_WeightedAverage As Double
    Private m_WeightedBuffer As Double()

    Private CSm_OldLength As Integer
    Private CSm_Divisor As Double
    Private CSm_WeightedAverage As Double
    Private CSm_WeightedBuffer As Double()
    Private CSm_FirstAdd As Boolean

    Public Sub New(ByVal TotalMemberCount As Integer)
        'Creates a Weighted Average the length of TotalMemberCount
        Size = TotalMemberCount
    End Sub

    Public Overrides Sub Reset()
        MyBase.Reset()
        m_WeightedAverage = 0
        ' Sized to Size so it lines up slot for slot with the base ring buffer.
        ReDim m_WeightedBuffer(Size - 1)
    End Sub

    Public Overrides Sub SnapshotCreate()
        MyBase.SnapshotCreate()
        CSm_OldLength = m_OldLength
        CSm_Divisor = m_Divisor
        CSm_WeightedAverage = m_WeightedAverage
        ' Cloned both ways, so later changes to the live array cannot alter the snapshot.
        CSm_WeightedBuffer = CType(m_WeightedBuffer.Clone(), Double())
        CSm_FirstAdd = m_FirstAdd
    End Sub

    Public Overrides Sub SnapshotRestore()
        MyBase.SnapshotRestore()
        m_OldLength = CSm_OldLength
        m_Divisor = CSm_Divisor
        m_WeightedAverage = CSm_WeightedAverage
        m_WeightedBuffer = CType(CSm_WeightedBuffer.Clone(), Double())
        m_FirstAdd = CSm_FirstAdd
    End Sub


    Public Overrides ReadOnly Property Average() As Double
        Get
            Return Me.m_WeightedAverage
        End Get
    End Property

    Public Overrides Sub Replace(ByVal Value As Double)
        ' m_FirstAdd is set after the Add that filled the buffer. Replacing then refills every
        ' slot with the new value.
        If Me.m_FirstAdd = True Then
            'The Weighted Buffer has not been filled up before the Replace function was called on the average.
            Reset()
            Add(Value)
        Else
            MyBase.Replace(Value)
            Me.m_WeightedBuffer(Me.m_Pointer) = Value * Length
            CalculateWeightedAverage()
        End If
    End Sub

    Public Overrides Sub Add(ByVal Value As Double)
        ReduceWeight()
        If Me.m_FirstAdd = True Then Me.m_FirstAdd = False
        ' The flag ends up True only when this Add began with the buffer not yet full.
        If Me.Length <> Me.Size Then Me.m_FirstAdd = True

        ' On the first Add this repeats until the buffer is full. For Size 3 and value v, the
        ' weighted slots hold v, 2v and 3v.
        Do
            MyBase.Add(Value)
            Me.m_WeightedBuffer(Me.m_Pointer) = Value * Length

        Loop Until Me.Length = Me.Size

        CalculateWeightedAverage()
    End Sub

    Private Sub ReduceWeight()
        Dim loopindex As Integer
        ' Subtracting each slot's original value lowers its weight by one, for example from 3v to
        ' 2v.
        If Length = Size Then
            For loopindex = 0 To Length - 1
                m_WeightedBuffer(loopindex) -= m_OriginalBuffer(loopindex)
            Next loopindex
        End If
    End Sub

    Private Sub CalculateWeightedAverage()
        Dim loopindex As Integer
        Dim Total As Double

        For loopindex = 0 To Length - 1
            Total += WeightedItem(loopindex)
        Next
        m_WeightedAverage = Total / Divisor
    End Sub

    Private ReadOnly Property Divisor() As Double
        Get
            If m_OldLength <> Length Then
                ' Sum of weights 1 to Length; Length 4 gives 4 / 2 * 5 = 10.
                m_Divisor = Length / 2 * (Length + 1)
                m_OldLength = Length
            End If

            Divisor = m_Divisor
        End Get
    End Property

    Private ReadOnly Property WeightedItem(Optional ByVal Index As Integer = -1024) As Double
        Get
            ' The sentinel -1024 picks the newest item.
            If Index = -1024 Then Index = Math.Min(Length - 1, Size - 1)

            If (Index < 0) Or (Index >= Size) Then
                If Length = 0 Then
                    Throw New Exception("WeightedItem current has no elements, unable to return any items.")
                Else
                    Throw New Exception("WeightedItem Index " & CStr(Index) & " out of range. Valid " & "Range is 0 to " & CStr(Size - 1))
                End If
            End If

            ' Maps the logical index to a ring slot and leaves m_Pointer on that slot.
            m_Pointer = (m_StartPointer + Index) Mod Size

            WeightedItem = m_WeightedBuffer(m_Pointer)
        End Get
    End Property

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            m_WeightedBuffer = Nothing
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
