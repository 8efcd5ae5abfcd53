''' <summary>
''' Converts sample rates by band-limited interpolation with a Kaiser-windowed sinc table. All state
''' lives in an rsdata value that the caller keeps and passes ByRef. ResampleOpen creates it,
''' ResampleProcess is called repeatedly, and ResampleClose clears it.
''' </summary>
Friend Class Resampler

    ''' <summary>
    ''' Filter table entries per input sample.
    ''' </summary>
    Private Const Npc As Integer = 128 '* Number of precalculate, Interpolation table */
    Private Const PI As Double = 3.141592653589793#
    Private Const PI2 As Double = (2.0# * PI)
    Private Const D2R As Double = (PI / 180.0#)
    Private Const R2D As Double = (180.0# / PI)
    ''' <summary>
    ''' Izero stops once a series term falls below this fraction of the running sum.
    ''' </summary>
    Private Const IzeroEPSILON As Double = 1E-21 '* Max error acceptable in Izero */

    Structure rsdata
        '* Filter coeffs */
        '* Filer 1/2 length, sampling freq, Infinite-Z gain, Gain scaler */
        Dim Imp() As Single
        ''' <summary>
        ''' ImpD(i) = Imp(i + 1) - Imp(i). The last entry is -Imp(Nwing - 1), as if the table ended
        ''' at zero.
        ''' </summary>
        Dim ImpD() As Single
        Dim LpScl As Single
        Dim nMult As Integer
        ''' <summary>
        ''' Entries in one wing of the symmetric filter: Npc * (nMult - 1) / 2.
        ''' </summary>
        Dim Nwing As Integer
        ' Required sampling rate conversion range */
        Dim minFactor As Double
        Dim maxFactor As Double
        ' Var size for input ring buffer 
        ' Ring buffer for (time domain) input data */
        Dim xSize As Integer
        ''' <summary>
        ''' X has xSize + Xoff entries. Valid input runs up to Xread, and the Xoff slots before Xp
        ''' hold history for the left wing.
        ''' </summary>
        Dim X() As Single
        ' Ptr to next input location in X[] 
        Dim Xp As Integer
        ' Counter of input values */
        Dim Xread As Integer
        ''' <summary>
        ''' Guard width in samples: kept as history before Xp and held back as look-ahead after the
        ''' last converted sample.
        ''' </summary>
        Dim Xoff As Integer
        ' Var size for output ring buffer 
        ' Ring buffer for output data 
        Dim YSize As Integer
        ''' <summary>
        ''' Y(0) to Y(Yp - 1) are converted samples not yet delivered; they always start at index 0.
        ''' </summary>
        Dim Y() As Single
        ' Ptr to next output location in Y[] 
        Dim Yp As Integer
        ' Current pseudotime 
        Dim Time As Double
    End Structure

    ''' <summary>
    ''' Duplicate an instance of the re-sampler
    ''' </summary>
    ''' <param name="handle">Handle to instance of re-sampler</param>
    ''' <returns>duplicated re-sampler instance</returns>
    ''' <remarks></remarks>
    Public Function ResampleDuplicate(ByRef handle As rsdata) As rsdata
        '* Locals */
        Dim dup As rsdata

        '* Copy rsdata into duplicate */
        dup.minFactor = handle.minFactor
        dup.maxFactor = handle.maxFactor
        dup.nMult = handle.nMult
        dup.LpScl = handle.LpScl
        dup.Nwing = handle.Nwing
        ' Arrays are cloned so the copy and the original never share buffers. The handle must come
        ' from a successful ResampleOpen and must not be closed, because Clone on a Nothing array
        ' throws.
        dup.Imp = CType(handle.Imp.Clone, Single())
        dup.ImpD = CType(handle.ImpD.Clone, Single())
        dup.Xoff = handle.Xoff
        dup.xSize = handle.xSize
        dup.X = CType(handle.X.Clone, Single())
        dup.Xp = handle.Xp
        dup.Xread = handle.Xread
        dup.YSize = handle.YSize
        dup.Y = CType(handle.Y.Clone, Single())
        dup.Yp = handle.Yp
        dup.Time = handle.Time

        'Return the duplicated re-sampler
        Return dup

    End Function

    ''' <summary>
    ''' Initialize the re-sampler
    ''' </summary>
    ''' <param name="Quality">Quality of re-sampling: 1 for high, else 0</param>
    ''' <param name="minFactor">Minimum sample rate conversion factor - &lt;1.0 for downsampling</param>
    ''' <param name="maxFactor">Maximum sample rate conversion factor - &lt;1.0 for downsampling</param>
    ''' <returns>Handle to resampling instance</returns>
    ''' <remarks></remarks>
    Public Function ResampleOpen(ByVal Quality As Short, ByVal minFactor As Double, ByVal maxFactor As Double) As rsdata
        ' Locals 
        Dim c As Integer
        Dim Fc As Double
        Dim Beta As Double
        Dim Nwing As Integer
        Dim temp(0) As Double
        Dim xoffMin As Integer
        Dim xoffMax As Integer
        Dim nReturned As rsdata
        Dim Nmult As Integer

        '* Test for unsupported arguments */
        If minFactor < 0.0# Or maxFactor < 0.0# Or maxFactor < minFactor Then
            ' Rejected ranges return a default rsdata whose arrays are Nothing. The caller must
            ' test for that, because ResampleProcess clones Imp and would throw.
            Return nReturned
        End If

        '* Stash the conversion factor range */
        nReturned.minFactor = minFactor
        nReturned.maxFactor = maxFactor

        '* Design upsampling lowpass filter -
        '* From Mathematica: InverseFunction[BesselI[0, # Pi] / 
        '*       BesselI[0, Pi] &, #] & /@
        '*       {4 / 5, 4 / 5 + (1 - 4 / 5) / 3}
        '* yeilds Beta of 2.8006305 to 3.5239400, thus Beta = 3 is bounds
        '* for 16 bit fix point samples
        '* the value Fc-dB should be consistent with Beta
        '* from Mathematica, if alpha = Pi * 10 ^(Fc-dB/20), then Beta is
        '* given by:
        '* InverseFunction[BesselI[0, # Pi] / BesselI[0, Pi] &, alpha]
        '*
        '* SRC Quality Control
        '* Mapping between the quality index and Wing length, resampling
        '* bandwidth, and anti-aliasing stop-band attenuation is  approximately
        '* as follows:
        '*
        '* Quality    | UpDn |    Wing Length     | Fc     | Fc-dB | Beta
        '* Index      | Size |    (zero crossings)|@ -3dB  |       |
        '*------------+------+--------------------+--------+-------+------
        '*           0|  *8  | 4 | 4              | 0.7500 |  33.2 | 2.945
        '*           1| *16  | 8 | 8              | 0.8750 |  54.6 | 4.511
        '*           2| *32  | 16| 16             | 0.9375 |  89.5 | 6.732

        If Quality = 1 Then
            ' Only Quality 1 selects the long filter; every other value gives 11. Nwing is then
            ' 128 * 34 / 2 = 2176 or 128 * 10 / 2 = 640.
            Nmult = 35
        Else
            Nmult = 11
        End If

        nReturned.nMult = Nmult

        '* Design lowpass filter upsampled by Npc (num interp bins) */
        nReturned.LpScl = 1.0!

        Nwing = CInt(Npc * (Nmult - 1) / 2.0#)
        nReturned.Nwing = Nwing

        '* Generate filter coeffs */
        Fc = 0.9
        ' Cutoff and window shape are fixed, so quality changes only the filter length.
        ' lrsLpFilter doubles the frequency, so 0.5 * Fc puts the cutoff at 0.9 of the input
        ' Nyquist frequency.
        Beta = 6.0#
        ' temp holds Nwing + 1 entries. lrsLpFilter fills 0 to Nwing - 1, and only those are
        ' copied.
        ReDim temp(Nwing)
        lrsLpFilter(temp, Nwing, 0.5 * Fc, Beta, Npc)
        '* Use the upsampling filter also for downsampling */
        ReDim nReturned.Imp(Nwing - 1)
        ReDim nReturned.ImpD(Nwing - 1)
        For c = 0 To Nwing - 1
            nReturned.Imp(c) = CType(temp(c), Single)
        Next
        ' After this loop c equals Nwing - 1, which the next line relies on to set the final
        ' slope.
        For c = 0 To Nwing - 2
            '* Derivative of filter coeffs */
            nReturned.ImpD(c) = nReturned.Imp(c + 1) - nReturned.Imp(c)
        Next
        '* Last coeff. not interpolated */
        nReturned.ImpD(c) = -nReturned.Imp(c)

        '* Make Xoff the larger */

        xoffMin = CInt(((nReturned.nMult + 1) / 2.0#) * Math.Max(1.0#, 1.0# / minFactor) + 10)
        xoffMax = CInt(((nReturned.nMult + 1) / 2.0#) * Math.Max(1.0#, 1.0# / maxFactor) + 10)

        ' Each bound is (nMult + 1) / 2 * Max(1, 1 / factor) + 10. For example, nMult 11 with
        ' minFactor 0.5 gives 6 * 2 + 10 = 22. Because minFactor <= maxFactor is enforced, the
        ' minFactor term is never the smaller one. xSize below is then at least 4096.
        nReturned.Xoff = Math.Max(xoffMin, xoffMax)

        '* Choose buffers at least 2 * Xoff + 10 samples big */
        nReturned.xSize = Math.Max(2 * nReturned.Xoff + 10, 4096)

        '* Setup X input buffer */
        '* Make as large as needed */
        ReDim nReturned.X(nReturned.xSize + nReturned.Xoff - 1)
        ' X has Xoff spare slots past xSize, so the Xoff flush zeros fit even when Xread reaches
        ' xSize. Reading starts at Xoff, leaving Xoff zeros as silent history before the first
        ' sample.
        nReturned.Xp = nReturned.Xoff
        nReturned.Xread = nReturned.Xoff
        '* Put nReturned.Xoff zeros before first input sample */
        For c = 0 To nReturned.Xoff - 1
            nReturned.X(c) = 0.0!
        Next

        '* Setup Y output buffer */
        '* Make it big enough to hold a resampled buffer */
        nReturned.YSize = CInt(Int((nReturned.xSize * maxFactor) + 2.0#))
        ' YSize = Int(xSize * maxFactor + 2). For example, 4096 at maxFactor 2 gives 8194, enough
        ' for one full X buffer at the largest factor.
        ReDim nReturned.Y(nReturned.YSize - 1)
        nReturned.Yp = 0

        '* Point at first input */

        nReturned.Time = nReturned.Xoff

        ResampleOpen = nReturned

    End Function

    ''' <summary>
    ''' Get the filter length the re-sampler uses
    ''' </summary>
    ''' <param name="handle">Handle to re-sampling instance</param>
    ''' <returns></returns>
    ''' <remarks>Get the filter width for the re-sampler</remarks>
    Public Function ResampleGetFilterWidth(ByRef handle As rsdata) As Integer
        '* Return the Filter width */
        Return handle.Xoff

    End Function


    ''' <summary>
    ''' Resample a single output data buffer.
    ''' </summary>
    ''' <param name="handle">Handle to re-sampling instance</param>
    ''' <param name="factor">Factor to multiply sampling rate by on this pass - 
    ''' if &lt; 1 then you are downsampling if &gt;1 then you are up sampling.</param>
    ''' <param name="inBuffer">Input data array</param>
    ''' <param name="inBufferLen"> Length of input buffer</param>
    ''' <param name="lastFlag">1 if this is the last input array else 0</param>
    ''' <param name="inBufferUsed">Number of input samples NOT processed 
    ''' This will always be zero at the end of the file</param>
    ''' <param name="outBuffer"> Output data array</param>
    ''' <param name="outBufferLen">Length of output array</param>
    ''' <returns>number of samples in the output buffer, for the re-sampler
    ''' unless there is an error. When there is an error -1 is returned</returns>
    ''' <remarks></remarks>
    Public Function ResampleProcess(ByRef handle As rsdata,
                                    ByVal factor As Double,
                                    ByRef inBuffer() As Single,
                                    ByVal inBufferLen As Integer,
                                    ByVal lastFlag As Integer,
                                    ByRef inBufferUsed As Integer,
                                    ByRef outBuffer() As Single,
                                    ByVal outBufferLen As Integer) As Integer
        ' Locals 
        Dim c As Integer
        Dim Nout As Integer
        Dim nWing As Integer
        Dim Nx As Integer
        ' Sinc filter coeffs (Lp) 
        ' Sinc filter coeffs (Diff) 
        Dim impC() As Single = CType(handle.Imp.Clone, Single())
        ' Filtering reads these per-call copies; handle.Imp and handle.ImpD are not written here.
        Dim impDC() As Single = CType(handle.ImpD.Clone, Single())

        Dim LpScl As Single
        Dim Interp As Boolean

        Dim outSampleCount As Integer

        LpScl = handle.LpScl
        nWing = handle.Nwing
        ' Interp is always False in this method, so ImpD is never consulted during filtering.
        Interp = False

        outSampleCount = 0
        ' inBufferUsed returns how many inBuffer samples were copied into X; the caller passes the
        ' rest on the next call.
        inBufferUsed = 0

        '* Check for valid factor */
        If factor < handle.minFactor Or factor > handle.maxFactor Then
            ' An out-of-range factor consumes nothing and leaves the handle unchanged.
            Return (-1)
        End If

        '* First, copy any samples left in the output buffer from last time */
        '* Copy Min(out_buffer_length - out_buffer_used, Yp) samples
        '*      from Y[] to outBuffer[out_buffer_used] */
        '* move out_buffer_used up by value you moved */
        '* Decrement Yp by same amount.  now actually muve Y up by same 
        '*      amount. */

        If (handle.Yp <> 0 And (outBufferLen - outSampleCount) > 0) Then
            '* Determine what is left in Y[] to copy into the output buffer */
            Nout = Math.Min((outBufferLen - outSampleCount), handle.Yp)

            ' Copy Nout output samples, then advance the output position. 
            For c = 0 To Nout - 1
                ' Samples left in Y by the previous call are delivered before any new input is
                ' taken.
                outBuffer(outSampleCount + c) = handle.Y(c)
            Next
            outSampleCount += Nout

            ' Copy remaining samples (Yp - Nout) in Y to bottom of array
            For c = 0 To (handle.Yp - Nout - 1)
                ' The remaining samples shift to the front so Y keeps starting at index 0.
                handle.Y(c) = handle.Y(c + Nout)
            Next
            handle.Yp -= Nout
        End If

        '* If we still have stuff left in our output buffer,
        '* return to user with full output buffer */
        If handle.Yp <> 0 Then
            ' The output is full while Y still holds samples. No input is consumed, inBufferUsed
            ' stays 0, and the caller must resend the same input.
            Return (outSampleCount)
        End If

        ' Adjust filter coeffs 
        ' if we are down sampling 
        ' - reduce Lp Gain by factor 
        '* Adjust LpScl with decimation */
        If factor < 1.0# Then LpScl = CType(LpScl * factor, Single)

        ' Downsampling widens the filter by 1 / factor (see lrsSrcUD), so LpScl was multiplied by
        ' factor above to keep unity gain. Each pass tops up X, converts what the guard allows,
        ' slides X down and drains Y. It repeats only while Y empties completely.
        Do
            '* Calculate samples used and move X buf ptr up by this amount transfer
            '*      from (time domain) inBuffer to handle.X Calculate number of new
            '*      input samples to fetch to fill up Xwid X buffer */
            Nx = handle.xSize - handle.Xread

            ' Take no more than the free space in X and the unread input.
            If (Nx >= inBufferLen - inBufferUsed) Then Nx = inBufferLen - inBufferUsed

            '* Copy number of samples we need from among unused inBuffer area to
            '*      handle.X buffer*/
            For c = 0 To Nx - 1
                handle.X(handle.Xread + c) = inBuffer(inBufferUsed + c)
            Next
            '* Update number of samples used in extracting from inBuffer */
            inBufferUsed += Nx
            '* move read pointer */
            handle.Xread += Nx

            '* See if the current X input buffer used such that we can no longer
            '*      find enough data to read in Then set flag lrs_lastFlag which will
            '*      allow  the output to flush it self and also return the value Nout
            '*      which will let us know when to stop requesting. */
            Nx = If(lastFlag And (inBufferUsed = inBufferLen), 1, 0)
            ' On the last call, once all input is in X, Xoff zeros follow the data and everything
            ' up to Xread is converted. Otherwise Time runs from Xoff to Xread - Xoff, keeping
            ' Xoff samples as look-ahead. For example, Xread 4096 and Xoff 22 convert 4052.
            If Nx <> 0 Then
                '* make sure there is enough Filter, at the end of the data to
                '*      flush the output */
                Nx = handle.Xread - handle.Xoff
                For c = 0 To handle.Xoff - 1
                    handle.X(handle.Xread + c) = 0
                Next
            Else
                Nx = handle.Xread - (2 * handle.Xoff)
            End If

            '* Loop through the sampled values */
            If (Nx > 0) Then
                '* Resample stuff in input buffer */

                If (factor >= 1.0#) Then
                    ' A factor of exactly 1 also takes this path.
                    Nout = Me.lrsSrcUp(handle.X, handle.Y, factor,
                                       handle.Time, Nx, nWing,
                                       LpScl, impC, impDC, Interp)

                Else
                    Nout = Me.lrsSrcUD(handle.X, handle.Y, factor,
                                       handle.Time, Nx, nWing,
                                       LpScl, impC, impDC, Interp)
                End If

                ' Conversion ends with Time at or past its start + Nx. Subtracting Nx and
                ' advancing Xp keeps the same input position after X is slid down.
                handle.Time = (handle.Time - Nx) '* Move converter Nx samples back in time */
                handle.Xp += Nx

                ' Whole samples beyond Xoff move into Xp, keeping Time in [Xoff, Xoff + 1). For
                ' example, with Xoff 22 and Nx 100, Time 123.3 becomes 23.3, then 22.3, with Xp
                ' advanced by 101 in total.
                Nx = CInt(Int(handle.Time) - handle.Xoff) '* Make sure Time is not too big */
                If (Nx <> 0) Then
                    handle.Time -= Nx
                    handle.Xp += Nx
                End If

                ' Everything from Xp - Xoff onward is kept: Xoff history samples before the new
                ' position plus the unconverted input, moved to index 0.
                c = handle.Xread - (handle.Xp - handle.Xoff)  '* Current number of samples left in inBuffer */
                For Nx = 0 To c - 1
                    handle.X(Nx) = handle.X(Nx + (handle.Xp - handle.Xoff))
                Next
                handle.Xread = c
                handle.Xp = handle.Xoff
                If (Nout > handle.YSize) Then
                    '* Check to see if output buffer length exceeded */
                    Return (-1)
                End If
                ' New output is drained the same way as at the top.
                handle.Yp = Nout
                If (handle.Yp <> 0 And (outBufferLen - outSampleCount) > 0) Then
                    '* WE HAVE MORE STUFF in handle.Y which should be copied before
                    '*  requesting more input. */
                    Nx = Math.Min((outBufferLen - outSampleCount), handle.Yp)
                    For c = 0 To Nx - 1
                        outBuffer(outSampleCount + c) = handle.Y(c)
                    Next
                    outSampleCount += Nx

                    ' Copy remaining samples (Yp - Nx) in Y to bottom of array 
                    For c = 0 To (handle.Yp - Nx - 1)
                        handle.Y(c) = handle.Y(c + Nx)
                    Next
                    handle.Yp -= Nx
                End If

                ' The loop runs again only when Y was fully delivered; otherwise the pending
                ' samples wait for the next call.
                If handle.Yp = 0 Then Continue Do
            End If

            ' Reached when too little input was available for a pass (Nx <= 0), leaving the copied
            ' samples in X for the next call, or when the output filled up.
            Exit Do
        Loop

        ResampleProcess = outSampleCount

    End Function

    ''' <summary>
    ''' Free the memory assocated with this re-sampler instance
    ''' </summary>
    ''' <param name="handle">Pointer to the handle of the resampling instance </param>
    ''' <remarks></remarks>
    Public Sub ResampleClose(ByRef handle As rsdata)
        '* Free everybody... */
        handle.X = Nothing
        handle.Yp = 0
        handle.Imp = Nothing
        handle.ImpD = Nothing

        ' After this the handle equals a failed ResampleOpen result; it must be opened again
        ' before use.
        handle = New rsdata

    End Sub


    ''' <summary>
    ''' Calculate the modified Bessel function of the first kind, order zero. 
    ''' Use a series approximation.
    ''' </summary>
    ''' <param name="x">call with val</param>
    ''' <returns>returns Izero,, return val when completed </returns>
    ''' <remarks></remarks>
    Public Function Izero(ByVal x As Double) As Double
        '* Locals */
        Dim sum As Double, u As Double, halfx As Double, temp As Double
        Dim n As Integer
        sum = 1.0
        u = 1.0
        n = 1
        halfx = x / 2.0

        ' Sum of ((x / 2)^n / n!)^2, where each term is the previous one times (halfx / n)^2. At
        ' least one term is added; Izero(0) = 1.
        Do
            temp = halfx / n
            n += 1
            temp *= temp
            u *= temp
            sum += u
        Loop While (u >= IzeroEPSILON * sum)
        Return (sum)
    End Function

    '*
    '*   Design Kaiser-windowed Lowpass FIR filter:
    '*
    ''' <summary>
    ''' Lowpass filter design, given frequency and beta
    ''' </summary>
    ''' <param name="c">Array for returning filter coefficients</param>
    ''' <param name="N">Filter length - odd!</param>
    ''' <param name="frq"> Cut-off frequency ,1.0 = Fs/2 (Fs = sampling frequency),  0 &lt; frq &lt; 1</param>
    ''' <param name="Beta">Window shape parameter (beta = 0 -> rectangular)</param>
    ''' <param name="Num">No. of filter coeffs. in 1/2 window</param>
    ''' <remarks></remarks>
    Public Sub lrsLpFilter(ByRef c() As Double, ByVal N As Integer, ByVal frq As Double,
                           ByVal Beta As Double, ByVal Num As Integer)
        ' Locals 
        Dim j As Integer
        Dim IBeta As Double
        Dim temp As Double
        Dim temp1 As Double
        Dim temp2 As Double

        ' calculate Ibeta 
        IBeta = 1.0 / Izero(Beta)

        ' Calculate Filter coeffs: 
        ' Ideal Lowpass                           
        ' Calculate and Apply Kaiser window 
        temp1 = 1.0 / (N - 1)
        ' This is the limit of Sin(2 * temp * frq) / temp as temp goes to 0. N must be at least 2,
        ' and c must hold N entries.
        c(0) = 2.0 * frq
        For j = 1 To (N - 1)
            ' j / Num is the distance in input samples. With Num 128 and frq 0.45, the sinc
            ' crosses zero every 128 / 0.9, about 142.2 entries.
            temp = PI * j / Num
            c(j) = Math.Sin(2.0 * temp * frq) / temp

            ' Kaiser window: Izero(Beta * Sqrt(1 - (j / (N - 1))^2)) / Izero(Beta), which is 1 at
            ' the center and 1 / Izero(Beta) at j = N - 1.
            temp2 = (j * temp1)
            temp = 1.0 - (temp2 * temp2)
            ' j * temp1 can round slightly above 1 at j = N - 1; the clamp keeps Sqrt off a
            ' negative value.
            If (temp < 0.0) Then temp = 0.0
            c(j) *= Izero(Beta * Math.Sqrt(temp)) * IBeta
        Next
    End Sub


    ''' <summary>
    ''' Filter an up sampled ratio
    ''' </summary>
    ''' <param name="Imp"> Impulse response</param>
    ''' <param name="ImpD"> Impulse response deltas</param>
    ''' <param name="Nwing">Length (One-sided!) Of Imp[]</param>
    ''' <param name="Interp">Interpolate coefficients with deltas?</param>
    ''' <param name="X">Input samples</param>
    ''' <param name="Xp">Index of the current sample in X</param>
    ''' <param name="Ph">Phase</param>
    ''' <param name="Inc">Increment (In IMP[] Samples Per Output Sample, +1 or -1)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function lrsFilterUp(ByRef Imp() As Single, ByRef ImpD() As Single, ByVal Nwing As Integer,
                     ByVal Interp As Boolean, ByRef X() As Single, ByVal Xp As Integer, ByVal Ph As Double,
                     ByVal Inc As Integer) As Single
        ' Locals 
        Dim a As Single
        Dim v As Single
        Dim Hp As Integer
        Dim Ho As Integer
        Dim WingEnd As Integer
        Dim T As Double

        WingEnd = Nwing - 1
        T = 0
        Ho = 0
        v = 0.0!

        ' Ph -> which filter to use, FRAC(Ph) -> how far 
        '          (in sample) to interpolate */
        Ph *= Npc
        Hp = CInt(Int(Ph))

        '* Calculate the closest filter from Ph. */
        '* Calculate how far we need to interpolate. */
        If (Interp) Then
            ' T is the fraction between table entries used to scale ImpD.
            Ho = CInt(Int(Ph))
            T = Ph - Math.Floor(Ph)
        End If

        ' For the right wing the loop ends one entry earlier. At Ph = 0 its start moves one input
        ' sample (Npc entries), so the center tap already taken by the left wing is not counted
        ' twice.
        If (Inc = 1) Then
            ' If doing right wing...  
            '                              ...drop extra coeff, so when Ph is 
            WingEnd = WingEnd - 1
            If (Ph = 0.0) Then
                '  0.5, we don't do too many multiplies 
                Hp += Npc
                Ho += Npc
            End If
        End If
        If (Interp) Then
            ' Each step moves Npc entries, so a wing has at most (nMult - 1) / 2 taps: 5 for nMult
            ' 11, 17 for 35.
            While (Hp < WingEnd)
                '* get the filter value and interpolate with the filter delta */
                a = Imp(Hp)
                a = CSng(a + ImpD(Ho) * T)
                Ho += Npc
                '* coefficient is multiplied by the input value */
                a *= X(Xp)
                v += a
                Hp += Npc
                Xp = Xp + Inc
            End While
        Else
            While (Hp < WingEnd)
                a = Imp(Hp)
                a *= X(Xp)
                v += a
                Hp += Npc
                Xp = Xp + Inc
            End While
        End If

        Return (v)
    End Function


    ''' <summary>
    ''' Filter an Down sampled ratio
    ''' </summary>
    ''' <param name="Imp">Impulse response</param>
    ''' <param name="ImpD">Impulse response deltas</param>
    ''' <param name="Nwing">Length (One-sided!) Of Imp[]</param>
    ''' <param name="Interp">Use interpolation between Imp[] Values (PH &amp; Phinc form)?</param>
    ''' <param name="X">Input samples</param>
    ''' <param name="Xp">Index of the current sample in X</param>
    ''' <param name="Ph">Phase</param>
    ''' <param name="Inc">Increment (in Imp[] samples per output sample, +1 or -1)</param>
    ''' <param name="dhb">If interpolating, Dhb Is Delta Ph * B (Filter Offset Between Imp[] Entries</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function lrsFilterUD(ByRef Imp() As Single, ByRef ImpD() As Single, ByVal Nwing As Integer, ByVal Interp As Boolean, ByRef X() As Single, ByVal Xp As Integer, ByVal Ph As Double, ByVal Inc As Integer, ByVal dhb As Double) As Single
        ' Locals 
        Dim a As Single
        Dim T As Single
        Dim v As Single
        Dim Ho As Integer
        Dim WingEnd As Integer
        Dim Hp As Double
        Dim Temp As Integer

        WingEnd = Nwing - 1
        Ho = 0
        v = 0.0!

        ' Hp is a fractional table position, with dhb entries between adjacent input samples. With
        ' dhb 64, the 640-entry wing spans 10 input samples instead of 5.
        Hp = Ph * dhb
        If (Inc = 1) Then
            ' If doing right wing... 
            ' Drop extra coeff, so when Ph 
            WingEnd = WingEnd - 1
            ' The same right-wing rules as lrsFilterUp apply, with dhb in place of Npc.
            If (Ph = 0.0) Then Hp += dhb
            '  0.5, we don't do too many muliplies */
        End If

        If (Interp) Then
            Temp = CInt(Int(Hp))
            While (Temp < WingEnd)
                a = Imp(Temp)
                Ho = CInt(Int(Hp))
                ' T scales the slope between Imp(Ho) and Imp(Ho + 1).
                T = CSng(Hp - Math.Floor(Hp))
                a += ImpD(Ho) * T
                a *= X(Xp)
                v += a
                Hp += dhb
                Xp = Xp + Inc
                Temp = CInt(Int(Hp))
            End While
        Else
            '* Get Value to Filter, Make Temp Point To The Current Filter Value*/
            Temp = CInt(Int(Hp))
            While (Temp < WingEnd)
                a = Imp(Temp)
                a *= X(Xp)
                v += a
                Hp += dhb
                Xp = Xp + Inc
                Temp = CInt(Int(Hp))
            End While
        End If

        Return (v)
    End Function


    ''' <summary>
    ''' Sampling rate up-conversion only subroutine 
    '''  Slightly faster than down-conversion;
    ''' </summary>
    ''' <param name="X">Current input sample pointer</param>
    ''' <param name="Y"> Current output Sample Pointer</param>
    ''' <param name="factor"> Sampling Rate increase factor </param>
    ''' <param name="TimePtr">Current Time/input sample increment</param>
    ''' <param name="Nx"> Number of input samples to process</param>
    ''' <param name="Nwing">Number of filter coefficients in 1/2 window</param>
    ''' <param name="LpScl">Filter gain factor</param>
    ''' <param name="Imp">Filter coefficient table</param>
    ''' <param name="ImpD">Filter coefficient slope table</param>
    ''' <param name="Interp">Perform linear interpolation of coeffs if True</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function lrsSrcUp(ByRef X() As Single, ByRef Y() As Single,
                             ByVal factor As Double, ByRef TimePtr As Double, ByVal Nx As Integer,
                             ByVal Nwing As Integer, ByVal LpScl As Single,
                             ByRef Imp() As Single, ByRef ImpD() As Single,
                             ByVal Interp As Boolean) As Integer
        Dim Xp As Integer
        Dim Ycount As Integer
        Dim dt As Double
        Dim Time As Double
        Dim endTime As Double
        Dim v As Single = 0
        Dim XpNext As Integer
        Dim Ph As Double

        Time = TimePtr

        ' Output sample increment in time 
        dt = 1.0 / factor
        Ycount = 0
        ' Outputs are produced for Time from its start up to start + Nx, about Nx * factor of
        ' them. For example, Nx 100 at factor 2 gives 200.
        endTime = Time + Nx
        While (Time < endTime)
            '* Get the "time" offset from last input sample to the output sample */
            '* time step.*/
            Ph = Time - Math.Floor(Time)
            '* Get the index of the input sample at the current time */
            Xp = CInt(Int(Time))

            '* Filter 1 steps before the sample of interest.*/
            v = lrsFilterUp(Imp, ImpD, Nwing, Interp, X, Xp, Ph, -1)    ' Split  filter at Xp-To-output Ph */
            '* Filter 1 steps after the sample of interest */
            XpNext = Xp + 1
            ' The right wing is measured from the following input sample, at distance 1 - Ph.
            v += lrsFilterUp(Imp, ImpD, Nwing, Interp, X, XpNext, (1 - Ph), 1)
            v *= LpScl
            Y(Ycount) = v

            Ycount += 1
            ' For next output sample 
            Time += dt               ' Move to next sample by time increment 
        End While
        ' TimePtr returns the first unproduced time, at or past start + Nx; the caller subtracts
        ' Nx.
        TimePtr = Time
        Return (Ycount)
    End Function


    ''' <summary>
    ''' Sampling rate conversion subroutine 
    ''' </summary>
    ''' <param name="X">Current input sample pointer</param>
    ''' <param name="Y"> Current output Sample Pointer</param>
    ''' <param name="factor"> Sampling Rate increase factor </param>
    ''' <param name="TimePtr">Current Time/input sample increment</param>
    ''' <param name="Nx"> Number of input samples to process</param>
    ''' <param name="Nwing">Number of filter coefficients in 1/2 window</param>
    ''' <param name="LpScl">Filter gain factor</param>
    ''' <param name="Imp">Filter coefficient table</param>
    ''' <param name="ImpD">Filter coefficient slope table</param>
    ''' <param name="Interp">Perform linear interpolation of coeffs if True</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function lrsSrcUD(ByRef X() As Single, ByRef Y() As Single,
                   ByVal factor As Double, ByRef TimePtr As Double, ByVal Nx As Integer,
                   ByVal Nwing As Integer, ByVal LpScl As Single,
                   ByRef Imp() As Single, ByRef ImpD() As Single,
                   ByVal Interp As Boolean) As Integer
        Dim Xp As Integer
        Dim v As Single
        Dim XpNext As Integer
        Dim Time As Double
        ' Current time/pos in input sample */
        Dim Ycount As Integer
        Dim dhb As Double
        Dim endTime As Double
        Dim dt As Double
        Dim Ph As Double

        Time = TimePtr
        ' Filter Lp - change "time" into % of filter and input sample 
        dhb = System.Math.Min(Npc, factor * Npc)

        ' dhb is factor * Npc when factor < 1 (for example 64 at 0.5) and is capped at Npc for
        ' factor >= 1. Spreading the table over more input samples lowers the cutoff by factor.
        dt = 1.0 / factor
        ' Output sample increment in time (inc = 1/factor) 
        Ycount = 0
        endTime = Time + Nx
        While ((Time) < endTime)
            '* Get the "time" offset from last input sample to the output sample */
            Ph = Time - Math.Floor(Time)
            '* Get the index of the input sample at the current time */
            Xp = CInt(Int(Time))

            v = lrsFilterUD(Imp, ImpD, Nwing, Interp, X, Xp, Ph, -1, dhb)
            '* Now take the weighted mean of both points that approximate the input*
            '* time*/
            XpNext = Xp + 1
            v = v + lrsFilterUD(Imp, ImpD, Nwing, Interp, X, XpNext, (1 - Ph), 1, dhb)

            v *= LpScl

            '* Store the value off in the output buffer*/
            Y(Ycount) = v
            Ycount += 1
            '* Move to the next output sample time */
            Time += dt

        End While

        TimePtr = Time                ' Store current time 
        Return (Ycount)
    End Function

End Class
