Imports System.Math

<DebuggerNonUserCode()> _
Public Class clsAverage : Inherits clsFIFO(Of Double)
    Private StringArray As String()

    Public Sub New()
        'Creates a First In First Out Buffer the length of Measurement Points - the 0th Index value when added the latest value in the FIFO and drops of the last member.
    End Sub
    Public Sub New(ByVal NewSize As Integer)
        'Creates a First In First Out Buffer the length of NewSize 
        Size = NewSize
    End Sub
    ''' <summary>
    ''' Plain mean of the stored values; an empty buffer gives 0 rather than dividing by zero.
    ''' </summary>
    Public Overridable ReadOnly Property Average() As Double
        Get
            Dim Total As Double
            Dim Loopindex As Integer

            If Length = 0 Then Return 0
            For Loopindex = 0 To Length - 1
                Total += Me.Item(Loopindex)
            Next
            Average = Total / Length
        End Get
    End Property
    ''' <summary>
    ''' Population deviation, so the squared distances are divided by Length, not Length - 1. For 2,
    ''' 4, 4, 4, 5, 5, 7, 9 the mean is 5, the variance 32 / 8 = 4 and the result 2. An empty
    ''' buffer gives 0, as Average does.
    ''' </summary>
    Public Overridable ReadOnly Property StandardDeviation() As Decimal
        Get
            Dim Value, TempTotal As Decimal, LoopVariable%
            ' Average is overridable, so in the derived classes the distances are measured from
            ' their weighted average.
            Dim AverageValue As Decimal = Average

            TempTotal = 0
            If Length = 0 Then Return 0
            For LoopVariable = 0 To Length - 1
                Value = Me.Item(LoopVariable) - AverageValue
                TempTotal += Value * Value 'The Square of the formula
            Next
            Value = TempTotal / Length
            Return Sqrt(Value)
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when empty; every entry ends with CrLf.
    ''' </summary>
    Public ReadOnly Property ToStringArray() As String()
        Get
            Dim loop_var As Integer
            If Length = 0 Then Return Nothing
            ReDim StringArray(Length - 1)

            For loop_var = 0 To Length - 1
                StringArray(loop_var) = CStr(Item(loop_var)) & ControlChars.CrLf
            Next loop_var
            Return Me.StringArray

        End Get
    End Property

    ''' <summary>
    ''' Joins the values into one string, each followed by CrLf. An empty buffer gives an empty
    ''' string.
    ''' </summary>
    Public ReadOnly Property ToOutput() As String
        Get
            Dim loop_var As Integer
            Dim Temp_String As String = ""
            If Length = 0 Then Return ""
            ReDim StringArray(Length - 1)
            For loop_var = 0 To Length - 1
                StringArray(loop_var) = CStr(Item(loop_var))
                Temp_String &= StringArray(loop_var) & ControlChars.CrLf
            Next loop_var
            Return Temp_String
        End Get
    End Property

End Class
