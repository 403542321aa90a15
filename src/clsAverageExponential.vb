''' <summary>
''' Keeps an exponential moving average over the FIFO. Add folds each value into a running average,
''' Replace redoes only the latest step, and Average returns that running value instead of the plain
''' mean. The snapshot pair saves and restores the running state along with the base state.
''' </summary>
<DebuggerNonUserCode()> _
Public Class clsAverageExponential : Inherits clsAverage
    Private m_Exponent As Double
    Private m_ExponentialAverage As Double
    Private m_PrevAverage As Double

    Private CSm_ExponentialAverage As Double
    Private CSm_PrevAverage As Double

    Public Sub New(ByVal TotalMemberCount As Integer)
        'Creates a Exponentially Decreasing Weighted Average the length of TotalMemberCount
        Size = TotalMemberCount
    End Sub

    Public Overrides Sub Reset()
        MyBase.Reset()
        ' The smoothing factor is assigned only here in this class; Size 9 gives 2 / 10 = 0.2.
        m_Exponent = 2 / (Size + 1)
        m_ExponentialAverage = 0
        m_PrevAverage = 0
    End Sub

    Public Overrides Sub SnapshotCreate()
        MyBase.SnapshotCreate()
        CSm_ExponentialAverage = m_ExponentialAverage
        CSm_PrevAverage = m_PrevAverage
    End Sub
    Public Overrides Sub SnapshotRestore()
        MyBase.SnapshotRestore()
        m_ExponentialAverage = CSm_ExponentialAverage
        m_PrevAverage = CSm_PrevAverage
    End Sub


    Public Overrides Sub Add(ByVal Value As Double)
        MyBase.Add(Value)
        Me.m_PrevAverage = Me.m_ExponentialAverage
        ' With factor 0.2, previous average 10 and Value 15, the result is (15 - 10) * 0.2 + 10 =
        ' 11.
        Me.m_ExponentialAverage = ((Value - Me.m_PrevAverage) * Me.m_Exponent) + Me.m_PrevAverage
    End Sub
    Public Overrides Sub Replace(ByVal Value As Double)
        MyBase.Replace(Value)
        ' The step starts from m_PrevAverage, so the replaced value takes the latest value's place
        ' in the average.
        Me.m_ExponentialAverage = ((Value - Me.m_PrevAverage) * Me.m_Exponent) + Me.m_PrevAverage
        'No need to update the Previous Average because it is the same as in the Add function. 
    End Sub

    Public Overrides ReadOnly Property Average() As Double
        Get
            Return Me.m_ExponentialAverage
        End Get
    End Property

End Class
