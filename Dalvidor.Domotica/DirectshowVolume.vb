Public Class DirectShowVolume
    ' DirectShow basic audio deals with values between
    ' -10,000 (DirectShowLib.VOLUME_MIN) and 0 (DirectShowLib.VOLUME_MAX).
    ' These are not percentages, but rather are measured in
    ' 100ths of decibels with 0 defined as DirectShowLib.VOLUME_MAX.
    ' In addition to being represented in a much larger range
    ' than percentages, these are logarithmic values.
    Public Const VOLUME_MAX As Integer = 0
    Public Const VOLUME_MIN As Integer = -10000
End Class
