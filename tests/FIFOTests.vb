''' <summary>
''' The tests check the ring buffer's contents from oldest to newest through Contents, after Add
''' overflows, indexed writes, Replace, Remove, Reset and a change of Size. They also check the
''' exception texts for empty or out-of-range reads and writes, and that one snapshot can be
''' restored repeatedly.
''' </summary>
Public Class FIFOTests
    ''' <summary>
    ''' Index 0 is read as the oldest member and Length − 1 as the newest, which gives the order the
    ''' asserts compare against.
    ''' </summary>
    Private Shared Function Contents(f As clsFIFO(Of Integer)) As Integer()
        Dim r(f.Length - 1) As Integer
        For i As Integer = 0 To f.Length - 1
            r(i) = f.Item(i)
        Next
        Return r
    End Function

    <Fact>
    Public Sub Job1_KeepsTheNewestSizeMembersAndReadsByAge()
        Dim f As New clsFIFO(Of Integer) With {.Size = 3}
        For v As Integer = 1 To 5
            f.Add(v)
        Next
        ' Adding 1 to 5 into a size of 3 keeps only the newest three, and Item(-1) reads the
        ' newest of them.
        Assert.Equal({3, 4, 5}, Contents(f))
        Assert.Equal(5, f.Item(-1))
        Assert.Equal(3, f.Item(2, 1))
        f.Item(0) = 30
        ' The indexed write changes the oldest member, while Replace overwrites only the newest.
        f.Replace(50)
        Assert.Equal({30, 4, 50}, Contents(f))
        ' Remove drops the newest member, and the following Add fills that slot again.
        f.Remove()
        Assert.Equal({30, 4}, Contents(f))
        f.Add(6)
        Assert.Equal({30, 4, 6}, Contents(f))
        f.Reset()
        Assert.Equal(0, f.Length)
        f.Add(7)
        ' Setting Size empties the buffer even though it already holds 7.
        f.Size = 4
        Assert.Equal(0, f.Length)
    End Sub

    <Fact>
    Public Sub Job1_ItemThrowsWhenEmptyOrOutOfRange()
        Dim f As New clsFIFOUnsafe(Of Integer)(2)
        Dim e = Assert.Throws(Of Exception)(Function() f.Item(-1))
        Assert.Equal("FIFO current has no elements, unable to return any items.", e.Message)
        f.Add(1)
        e = Assert.Throws(Of Exception)(Function() f.Item(2))
        Assert.Equal("FIFO Index 2 out of range. Valid Range is 0 to 1", e.Message)
        ' An index of -1 is accepted as the newest member, but -2 is rejected for both reads and
        ' writes.
        e = Assert.Throws(Of Exception)(Sub() f.Item(-2) = 0)
        Assert.Equal("FIFO Index -2 out of range. Valid Range is 0 to 1", e.Message)
    End Sub

    <Fact>
    Public Sub Job2_SnapshotRestoresTheStateMoreThanOnce()
        Dim f As New clsFIFO(Of Integer) With {.Size = 3}
        f.Add(1)
        f.Add(2)
        f.SnapshotCreate()
        f.Add(3)
        f.Add(4)
        f.SnapshotRestore()
        Assert.Equal({1, 2}, Contents(f))
        f.Add(9)
        f.Add(8)
        ' The snapshot survives a restore, so a second restore after more Adds still gives back 1,
        ' 2.
        f.SnapshotRestore()
        Assert.Equal({1, 2}, Contents(f))
    End Sub
End Class
