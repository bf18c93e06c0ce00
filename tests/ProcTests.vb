''' <summary>
''' The rules of module proc behind both displays: scale, Expand, offsets, Filter, Average and
''' Fast / Slow, on sines written into buf2048 at the decimated rate as the decimators write them.
''' </summary>
Public Class ProcTests
    Implements IDisposable

    ''' <summary>
    ''' Sample counter carried across Frame calls, so each new block continues the sine without a
    ''' phase jump.
    ''' </summary>
    Private phase As Long

    ''' <summary>
    ''' Resets proc's shared module state before each test, since every test reads and changes the
    ''' same fields.
    ''' </summary>
    Public Sub New()
        proc.rate = 48000
        proc.his5 = True : proc.vis5 = True
        proc.filt_h = False : proc.filt_v = False
        proc.ave_h = False : proc.ave_v = False
        proc.slowH = False : proc.fastV = True
        proc.magcol_H.Clear() : proc.magcol_V.Clear()
        proc.createw()
        proc.create_plans()
    End Sub

    ''' <summary>
    ''' Zeroing the offsets keeps a shift set by one test from moving the bins that later tests
    ''' expect.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        proc.destroy_plans()
        proc.horiz_off = 0 : proc.vert_off = 0
    End Sub

    ''' <summary>
    ''' Writes a new block of a sine at hz (12000 Hz decimated rate) and runs u(); returns the newest
    ''' horizontal and vertical columns.
    ''' </summary>
    Private Function Frame(ByVal hz As Double, Optional ByVal amp As Double = 1) As Single()()
        ' Only the upper half, indices 1024 to 2047, gets new samples. At 12000 Hz, a 1500 Hz sine
        ' repeats every 8 samples.
        For i As Integer = 1024 To 2047
            proc.buf2048(i) = amp * Math.Sin(2 * Math.PI * hz * phase / 12000)
            phase += 1
        Next i
        proc.u()
        ' Indexing with Count picks the newest column; an empty list gives Nothing.
        Return {If(proc.magcol_H.Count > 0, proc.magcol_H(proc.magcol_H.Count), Nothing), If(proc.magcol_V.Count > 0, proc.magcol_V(proc.magcol_V.Count), Nothing)}
    End Function

    <Fact>
    Public Sub FullScaleSinePeaksNearOneAtItsBinWithAndWithoutExpand()
        ' The horizontal display runs without his5 and the vertical with vis5, so their steps
        ' should differ by a factor of two. Only the second frame is checked.
        proc.his5 = False
        proc.vert_off = 20
        Frame(1500)
        Dim c As Single()() = Frame(1500)
        Assert.Equal(proc.step_v / 2, proc.step_h, 4)
        Assert.Equal(362, proc.start_h)
        Assert.Equal(86, proc.start_v)
        For Each col As Single() In c
            Dim peak As Integer = Array.IndexOf(col, col.Max())
            Assert.Equal(CInt(1500 / If(col Is c(0), proc.step_h, proc.step_v)), peak + If(col Is c(0), proc.start_h, proc.start_v))
            Assert.InRange(col(peak), 0.97, 1.03)
        Next col
    End Sub

    <Fact>
    Public Sub FilterSmoothsWithNeighboursAndAverageMeansWithThePreviousArray()
        proc.filt_h = True
        Dim c As Single()() = Frame(1003)
        For i As Integer = 1 To 298
            ' With his5 and vis5 both on, the columns share one scale. Each inner filtered
            ' horizontal value is then a 1-2-1 weighting of the unfiltered vertical neighbours.
            Assert.Equal(0.25 * c(1)(i - 1) + 0.5 * c(1)(i) + 0.25 * c(1)(i + 1), c(0)(i), 5)
        Next i
        proc.filt_h = False
        proc.ave_h = True
        Dim a As Single()() = Frame(1200)
        Dim b As Single()() = Frame(1200, 0.2)
        Assert.Equal((a(0)(150) + b(1)(150)) / 2, b(0)(150), 5)
        Assert.NotEqual(b(1)(150), b(0)(150))
    End Sub

    <Fact>
    Public Sub SlowAddsOneMeanArrayForEveryTwoCalls()
        proc.slowH = True
        proc.fastV = True
        Frame(1200)
        Frame(1200, 0.5)
        Frame(1200, 0.25)
        ' Three calls with slowH give one horizontal column, from calls one and two. The third
        ' call is held back as the first of the next pair.
        Assert.Equal(1, proc.magcol_H.Count)
        Assert.Equal(3, proc.magcol_V.Count)
        Dim h() As Single = proc.magcol_H(1)
        Dim v1() As Single = proc.magcol_V(1)
        Dim v2() As Single = proc.magcol_V(2)
        Assert.Equal((v1(150) + v2(150)) / 2, h(150), 5)
        proc.fastV = False
        Frame(1200)
        Assert.Equal(2, proc.magcol_H.Count)
        Assert.Equal(3, proc.magcol_V.Count)
    End Sub

End Class
