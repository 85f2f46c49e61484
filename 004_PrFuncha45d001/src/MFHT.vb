' Fixed-point spectrum routines on Integer arrays, processed in place. Window scales a signal with
' a 512-entry Q15 table. FHT applies the Reverse permutation and then in-place Hartley
' butterflies. Powerspectrum turns that output into one-sided power by pairing bins k and N-k.
' SpectCorrInternal then subtracts a gain-aligned correction spectrum, weakening the correction
' next to a strong peak.
Option Explicit On

Friend Module MFHT

    '' <summary>
    '' 	shifts x by y bit positions to the right
    '' </summary>
    '' <seealso cref="Window">
    '' <seealso cref="FHT">
    '' <seealso cref="Powerspectrum">
    '' <seealso cref="SpectCorrInternal">
    Public Function RSh(ByVal a_X As Integer, ByVal a_Y As Integer) As Integer
        Return a_X >> a_Y
    End Function


    ''' <summary>
    ''' returns the log2 of value x
    ''' </summary>
    Public Function Ld(ByVal a_X As Integer) As Integer
        ' Counts halvings, giving floor(log2): 512 gives 9, 600 gives 9, and 0 or 1 give 0.
        Dim k As Integer = 0
        While (a_X > 1)
            a_X = a_X \ 2
            k = k + 1
        End While
        Return k
    End Function


    ''' <summary>
    ''' 	multiplies signal with window array
    ''' </summary>
    Public Sub Window(ByRef a_X() As Integer, ByVal a_Window() As Integer, ByVal a_N As Integer)
        Dim j As Integer
        Dim k As Integer
        Dim m As Integer
        ' The table is strided by 512/N, and only its first half is read, mirrored onto both ends.
        ' For N=128 the stride is 4, reading indices 0, 4, ..., 252.
        m = 512 \ a_N
        j = 0
        For k = 0 To a_N \ 2 - 1
            ' Q15 product: a table value of 32768 leaves the sample unchanged.
            a_X(k) = RSh(a_X(k) * a_Window(j), 15)
            a_X(a_N - k - 1) = RSh(a_X(a_N - k - 1) * a_Window(j), 15)
            j = j + m
        Next 'k
    End Sub


    ''' <summary>
    ''' reverses samples
    ''' </summary>
    Public Sub Reverse(ByRef a_X() As Integer, ByVal a_N As Integer)
        Dim r As Integer
        Dim s As Integer
        Dim t As Integer
        Dim j As Integer

        ' r tracks the bit-reversed index of j, so a_N must be a power of two. Swapping only when
        ' j < r exchanges each pair once. The last index maps to itself, so the loop stops at
        ' a_N-2.
        r = 0
        For j = 0 To a_N - 2
            If j < r Then
                t = a_X(r)
                a_X(r) = a_X(j)
                a_X(j) = t
            End If

            ' Adds one to r in reversed bit order: clears high bits while they are set, then sets
            ' the first clear one.
            s = a_N \ 2
            While s <= r
                r = r - s
                s = s \ 2
            End While

            r = r + s
        Next 'j
    End Sub


    ''' <summary>
    ''' a_N-point FHT with integer data type
    ''' </summary>
    Public Sub FHT(ByRef a_X() As Integer, ByVal a_N As Integer)
        Dim j, k, l, l1, m As Integer
        Dim cs As Integer
        Dim sn As Integer
        Dim t As Integer
        Dim c1 As Integer
        Dim x1, x2 As Integer

        Call Reverse(a_X, a_N)
        ' Danielson-Lanczos-loop
        l = 2
        l1 = 1
        While l <= a_N
            ' Each stage works on blocks of size l with half size l1. Offsets 0 and c1 need no
            ' twiddle factor, so they are combined directly.
            c1 = l1 \ 2

            ' Halving every value once midway through a 512-point transform keeps sums within
            ' Integer range.
            If (l = 64 And a_N = 512) Then
                For k = 0 To a_N - 1
                    a_X(k) = a_X(k) \ 2
                Next 'k
            End If

            For k = 0 To a_N - 1 Step l
                t = a_X(k)
                a_X(k) = t + a_X(k + l1)
                a_X(k + l1) = t - a_X(k + l1)

                If c1 Then
                    t = a_X(k + c1)
                    a_X(k + c1) = t + a_X(k + l1 + c1)
                    a_X(k + l1 + c1) = t - a_X(k + l1 + c1)
                End If
            Next 'k

            ' Offsets j and m = l1-j are rotated together with Q15 sine and cosine. &H4000 rounds
            ' before the 15-bit shift. For l1 <= 2 this loop does nothing.
            j = 1
            m = l1 - 1
            While j < m
                sn = CInt(System.Math.Sin(Math.PI / l1 * j) * 32767.0)
                cs = CInt(System.Math.Cos(Math.PI / l1 * j) * 32767.0)

                For k = 0 To a_N - 1 Step l
                    x1 = a_X(k + l1 + j)
                    x2 = a_X(k + l1 + m)

                    a_X(k + l1 + j) = RSh(x1 * cs + x2 * sn + &H4000, 15)
                    a_X(k + l1 + m) = RSh(x1 * sn - x2 * cs + &H4000, 15)

                    t = a_X(k + j)
                    a_X(k + j) = t + a_X(k + l1 + j)
                    a_X(k + l1 + j) = t - a_X(k + l1 + j)
                    t = a_X(k + m)
                    a_X(k + m) = t + a_X(k + l1 + m)
                    a_X(k + l1 + m) = t - a_X(k + l1 + m)
                Next 'k

                j = j + 1
                m = m - 1
            End While
            ' end Danielson-Lanczos-loop

            l = l * 2
            l1 = l1 * 2
        End While
    End Sub


    ''' <summary>
    ''' produces the power spectrum from the FHT data in a_X holding results (one-sided)
    ''' </summary>
    Public Sub Powerspectrum(ByRef a_X() As Integer, ByVal a_N As Integer, ByVal a_s As Integer)
        Dim j, k As Integer
        ' The DC term has no partner bin, so it is squared and then doubled. Like the other bins,
        ' it is shifted down by 10+a_s.
        a_X(0) = RSh(a_X(0) * a_X(0), 10 + a_s)
        a_X(0) = 2 * a_X(0)

        ' In Hartley output the power at k is X(k)^2 + X(N-k)^2. At k = N/2 both indices coincide,
        ' giving twice its square.
        For k = 1 To a_N / 2
            j = a_N - k
            a_X(k) = RSh(a_X(k) * a_X(k) + a_X(j) * a_X(j), 10 + a_s)
        Next 'k
    End Sub


    ''' <summary>
    ''' subtracts the scaled correction spectrum from the spectrum. Near a strong peak the influence of the correction is changed, this is needed to do corrections without producing new signal of wrong shape
    ''' </summary>
    Public Sub SpectCorrInternal(ByRef a_X() As Integer, ByVal a_XGain As Integer, ByVal a_Esp() As Integer, ByVal a_EspGain As Integer, ByVal a_Sta As Integer, ByVal a_Sto As Integer, ByVal a_Cpl As Boolean, ByVal a_nDftVal As Integer, ByVal a_RealHeightIndex As Integer, ByVal a_RealHeightAmp As Integer, ByVal a_minPeakReq As Integer)
        Dim k As Integer
        Dim i, j As Integer
        Dim tempSpecShifter As Integer


        ' Twice the gain difference sets the alignment shift: XGain 3 and EspGain 1 give 4.
        tempSpecShifter = Math.Abs(a_XGain - a_EspGain)
        tempSpecShifter = tempSpecShifter << 1  'Multiply by 2

        For k = a_Sta To a_Sto
            ' Within one bin of a peak stronger than twice a_minPeakReq, j=2 makes the correction
            ' four times weaker in either branch.
            If (Math.Abs(k - a_RealHeightIndex) <= 1) And a_RealHeightAmp > a_minPeakReq << 1 Then
                j = 2
            Else
                j = 0
            End If

            If (a_XGain > a_EspGain) Then
                j = Math.Min(tempSpecShifter - j, 15)
                ' Lowers the left shift until |Esp| < 2^(15-j). For example, j=4 and Esp=3000 ends
                ' at j=3, subtracting 24000.
                While ((Math.Abs(a_Esp(k)) >= (1 << (15 - j))) And (j > 0))
                    j -= 1
                End While
                a_X(k) -= (a_Esp(k) << j)
            Else
                j = Math.Min(tempSpecShifter + j, 15)
                a_X(k) -= a_Esp(k) >> j
            End If
        Next 'k

        If (a_Cpl = True) Then
            ' Applies the same rule to the mirrored bins a_nDftVal-k. Bin 0 is skipped because its
            ' mirror would be a_nDftVal itself.
            For i = a_nDftVal - Math.Max(a_Sta, 1) To a_nDftVal - a_Sto Step -1
                If (Math.Abs((a_nDftVal - i) - a_RealHeightIndex) <= 1) And a_RealHeightAmp > a_minPeakReq << 1 Then
                    j = 2
                Else
                    j = 0
                End If

                If (a_XGain > a_EspGain) Then
                    j = Math.Min(tempSpecShifter - j, 15)
                    While ((Math.Abs(a_Esp(i)) >= (1 << (15 - j))) And (j > 0))
                        j -= 1
                    End While
                    a_X(i) -= (a_Esp(i) << j)
                Else    ' Esp Gain > XGain
                    j = Math.Min(tempSpecShifter + j, 15)
                    a_X(i) -= a_Esp(i) >> j
                End If
            Next 'i
        End If
    End Sub
End Module
