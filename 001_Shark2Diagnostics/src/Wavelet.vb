' Computes a continuous wavelet transform of a sampled signal as a scale-by-position grid of
' absolute correlation values. InitWavelet fills the shared waveData array with a Haar or
' Mexican-hat kernel of the requested length. For each scale step, CWT rebuilds that kernel at a
' larger, even length and slides it across the input. The output column is centred on the kernel's
' midpoint, and the correlation is clipped where the kernel runs past the signal.
Imports System.Math

Public Class Wavelet
    Public Const WAVELET_TYPE_HAAR = 0
    Public Const WAVELET_TYPE_MEXICAN_HAT = 1
    ''' <summary>
    ''' Holds the kernel built by the latest InitWavelet call; CWT reads it right after each
    ''' rebuild.
    ''' </summary>
    Private waveData As Double()

    'Vorbereitung der Wavelet
    Private Function InitWavelet(ByVal _waveletType As Integer, ByVal _scale As Integer) As Boolean
        Dim OK As Boolean = False
        Dim waveSum As Double = 0.0
        If (_scale > 1) Then
            ReDim waveData(_scale)
            If _waveletType = WAVELET_TYPE_HAAR Then
                'Haar Wavelets
                'ACHTUNG: _scale soll ein gerade Zahl sein, fals ungrade, wird der Mittelpunkt auch auf Null gesetzt
                Dim _scale2 As Integer = (_scale And 2147483646)
                ' The mask clears the lowest bit, so the amplitude uses the even part of the
                ' length: a length of 5 gives 0.25 and a length of 6 gives 1/6.
                Dim haarFactor As Double = 1.0 / _scale2
                For n As Integer = 0 To _scale - 1
                    If (n < _scale / 2.0) Then
                        waveData(n) = haarFactor
                    Else
                        waveData(n) = -haarFactor
                    End If
                Next
                ' For a length of 5, samples 0 to 2 are positive and 3 to 4 negative, then index 2
                ' is zeroed so the two halves balance.
                If ((_scale And 1) = 1) Then
                    waveData(_scale / 2) = 0.0 'wenn ungrade, dann Mittelpunkt Null
                End If
            ElseIf _waveletType = WAVELET_TYPE_MEXICAN_HAT Then
                'Mexican hat (respectively Marr) wavelet
                Dim tempFactor As Double = _scale / 8.0
                ' Samples span plus and minus four widths, where the width is the length divided
                ' by 8.
                Dim txFrom As Double = -4.0 * tempFactor
                Dim txTo As Double = 4.0 * tempFactor
                Dim stepX As Double = (txTo - txFrom) / (_scale - 1)
                Dim txValue As Double = txFrom
                ' Standard Ricker amplitude for the given width.
                Dim scaleFactor As Double = 2.0 / (Sqrt(3.0 * tempFactor) * Pow(PI, 0.25))
                For n As Integer = 0 To _scale - 1
                    waveData(n) = scaleFactor * (1 - txValue * txValue / (tempFactor * tempFactor)) * Exp(-txValue * txValue / (2 * tempFactor * tempFactor))
                    waveSum += waveData(n)
                    txValue += stepX
                Next
            End If
            ' Returns True for any type once the length is above 1; an unknown type leaves the
            ' kernel at zeros.
            OK = True
        End If
        Return OK
    End Function

    Public Function CWT(ByRef input As Double(), ByVal scaleSteps As Integer, ByVal waveletType As Integer) As Double(,)
        Dim result As Double(,) = Nothing
        If (input.Length > 1) Then
            ReDim result(scaleSteps, input.Length)
            For indScales As Integer = 0 To scaleSteps - 1
                'wavelet size --> follow symmetric equi-spaced scale steps
                Dim waveletSize As Integer = input.Length / scaleSteps * (indScales + 1)
                ' Kernel lengths grow linearly; 100 samples with 10 steps give lengths 10, 20 up
                ' to 100, and odd lengths are reduced to even.
                If ((waveletSize And 1) = 1) Then waveletSize -= 1
                InitWavelet(waveletType, waveletSize)
                ' Starting half a kernel before the signal lets every output column from 0 to the
                ' last sample be filled.
                Dim fromX As Integer = -waveletSize / 2
                Dim toX As Integer = input.Length - (waveletSize / 2 + 1)
                For x As Integer = fromX To toX
                    Dim waveValue As Double = 0.0
                    Dim indexWaveFrom As Integer = If(x < 0, -x, 0)
                    ' Near the right edge the kernel is cut at the last sample; with 100 samples,
                    ' length 10 and x=94, it uses kernel 0 to 5 on input 94 to 99.
                    Dim indexWaveTo As Integer = If(x <= input.Length - waveletSize - 1, waveletSize - 1, input.Length - x - 1)
                    For indWave As Integer = indexWaveFrom To indexWaveTo
                        waveValue += waveData(indWave) * input(x + indWave)
                    Next
                    ' Adding half the length stores the value at the kernel's centre, so x=-5 for
                    ' length 10 lands in column 0.
                    result(indScales, x + waveletSize / 2) = Abs(waveValue)
                Next
            Next
        End If
        Return result
    End Function
End Class
