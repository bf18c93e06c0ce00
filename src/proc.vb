Imports System.Runtime.InteropServices

''' <summary>
''' Turns the decimated samples in buf2048 into columns of 300 magnitudes for the horizontal and
''' vertical waterfalls. The transform is FFTW's single precision one (fftw3.dll; app.config maps
''' it to libfftw3f.so.3 under Mono).
''' </summary>
Module proc

    Friend buf2048(2047) As Single
    Friend rate As Integer
    Friend fastV, slowH, filt_h, filt_v, ave_h, ave_v, vis5, his5 As Boolean
    Friend horiz_off, vert_off As Integer
    Friend start_h, start_v As Integer
    Friend step_h, step_v As Single
    Friend magcol_H As New Collection
    Friend magcol_V As New Collection

    Const FFTW_ESTIMATE As UInteger = 64
    Dim w(2047) As Single
    Dim fin, fout, plan2048, plan4096 As IntPtr
    Dim prev_h(), prev_v(), held_h(), held_v() As Single

    <DllImport("fftw3.dll", CallingConvention:=CallingConvention.Cdecl)>
    Private Function fftwf_malloc(ByVal n As IntPtr) As IntPtr
    End Function

    <DllImport("fftw3.dll", CallingConvention:=CallingConvention.Cdecl)>
    Private Sub fftwf_free(ByVal p As IntPtr)
    End Sub

    <DllImport("fftw3.dll", CallingConvention:=CallingConvention.Cdecl)>
    Private Function fftwf_plan_dft_r2c_1d(ByVal n As Integer, ByVal pin As IntPtr, ByVal pout As IntPtr, ByVal flags As UInteger) As IntPtr
    End Function

    <DllImport("fftw3.dll", CallingConvention:=CallingConvention.Cdecl)>
    Private Sub fftwf_execute(ByVal plan As IntPtr)
    End Sub

    <DllImport("fftw3.dll", CallingConvention:=CallingConvention.Cdecl)>
    Private Sub fftwf_destroy_plan(ByVal plan As IntPtr)
    End Sub

    ''' <summary>
    ''' Hann window over the 2048 samples.
    ''' </summary>
    Friend Sub createw()
        For i As Integer = 0 To 2047
            w(i) = 0.5 - 0.5 * Math.Cos(2 * Math.PI * i / 2048)
        Next i
    End Sub

    ''' <summary>
    ''' One plan for the 2048-point transform and one for the same samples zero-padded to 4096
    ''' (Expand), sharing the input and output buffers.
    ''' </summary>
    Friend Sub create_plans()
        fin = fftwf_malloc(New IntPtr(4096 * 4))
        fout = fftwf_malloc(New IntPtr(2049 * 8))
        plan2048 = fftwf_plan_dft_r2c_1d(2048, fin, fout, FFTW_ESTIMATE)
        plan4096 = fftwf_plan_dft_r2c_1d(4096, fin, fout, FFTW_ESTIMATE)
    End Sub

    Friend Sub destroy_plans()
        If plan2048 = IntPtr.Zero Then Exit Sub
        fftwf_destroy_plan(plan2048)
        fftwf_destroy_plan(plan4096)
        fftwf_free(fin)
        fftwf_free(fout)
        plan2048 = IntPtr.Zero
    End Sub

    ''' <summary>
    ''' Transforms the last block and the new one (half overlapping), adds a column to each
    ''' display's collection, then moves the new block down for the next call.
    ''' </summary>
    Friend Sub u()
        Dim x(4095) As Single
        For i As Integer = 0 To 2047
            x(i) = buf2048(i) * w(i)
        Next i
        Dim m2048(), m4096() As Single
        If his5 Or vis5 Then m2048 = spectrum(plan2048, x, 2048)
        If Not (his5 And vis5) Then m4096 = spectrum(plan4096, x, 4096)

        addcol(magcol_H, If(his5, m2048, m4096), filt_h, ave_h, slowH, horiz_off, start_h, step_h, prev_h, held_h)
        addcol(magcol_V, If(vis5, m2048, m4096), filt_v, ave_v, Not fastV, vert_off, start_v, step_v, prev_v, held_v)

        Array.Copy(buf2048, 1024, buf2048, 0, 1024)
    End Sub

    ''' <summary>
    ''' Magnitudes of bins 0 to n/2. The Hann window sums to 1024, so a sine of amplitude 1
    ''' peaks near 1.0.
    ''' </summary>
    Function spectrum(ByVal plan As IntPtr, ByVal x() As Single, ByVal n As Integer) As Single()
        Dim c(n + 1) As Single
        Dim m(n \ 2) As Single
        Marshal.Copy(x, 0, fin, n)
        fftwf_execute(plan)
        Marshal.Copy(fout, c, 0, n + 2)
        For k As Integer = 0 To n \ 2
            m(k) = Math.Sqrt(c(2 * k) * c(2 * k) + c(2 * k + 1) * c(2 * k + 1)) / 512
        Next k
        Return m
    End Function

    ''' <summary>
    ''' Picks 300 bins with 1500 Hz in the middle, moved by the offset, then filters (1/4, 1/2,
    ''' 1/4), averages with the display's previous array, and with slow adds one mean array for
    ''' every two calls.
    ''' </summary>
    Sub addcol(ByVal col As Collection, ByVal m() As Single, ByVal filt As Boolean, ByVal ave As Boolean, ByVal slow As Boolean, ByVal off As Integer, ByRef start As Integer, ByRef stp As Single, ByRef prev() As Single, ByRef held() As Single)
        Dim last As Integer = m.Length - 1
        Dim a(299) As Single
        stp = rate / 4 / (last * 2)
        start = CInt(1500 / stp) - 150 - off
        If start > last - 299 Then start = last - 299
        If start < 0 Then start = 0

        For i As Integer = 0 To 299
            Dim k As Integer = start + i
            If filt Then
                a(i) = 0.25 * m(Math.Max(k - 1, 0)) + 0.5 * m(k) + 0.25 * m(Math.Min(k + 1, last))
            Else
                a(i) = m(k)
            End If
            If ave AndAlso prev IsNot Nothing Then a(i) = (a(i) + prev(i)) / 2
        Next i
        prev = a

        If slow AndAlso held Is Nothing Then
            held = a
            Exit Sub
        End If
        If slow Then
            Dim s(299) As Single
            For i As Integer = 0 To 299
                s(i) = (a(i) + held(i)) / 2
            Next i
            a = s
        End If
        held = Nothing
        col.Add(a)
    End Sub

End Module
