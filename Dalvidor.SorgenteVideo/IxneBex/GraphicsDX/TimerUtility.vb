' High-resolution timer built on the Windows performance counter. The constructor reads the
' counter frequency and takes a first reading. GetTimeIntervall and GetTime both overwrite the
' same stored reading, so calling GetTime resets the start of the next interval.
Imports Microsoft.VisualBasic
Imports System
Imports System.Security
Imports System.Runtime.InteropServices


Namespace IxneBex.GraphicsDX

Public Class TimerUtility
	Dim lastTick As Long = 0
	Dim actualTick As Long = 0
	Dim freq As Long
	Dim freqF As Single

	''' <summary>
	''' Throws when the hardware has no performance counter. freqF keeps the frequency as a Single
	''' so later divisions happen in floating point.
	''' </summary>
	Public Sub New()
		If QueryPerformanceFrequency(freq) = False Then
			Throw New System.Exception("timer non supported")
		End If
		QueryPerformanceCounter(actualTick)
		freqF = freq
	End Sub

	''' <summary>
	''' Returns the seconds since the previous reading. For example, with freq = 10,000,000 and a
	''' tick gap of 5,000,000, it returns 0.5.
	''' </summary>
	Public Function GetTimeIntervall() As Single
		lastTick = actualTick
		QueryPerformanceCounter(actualTick)
		Return CSng(actualTick - lastTick) / freqF
	End Function

	''' <summary>
	''' Returns the absolute counter value in seconds. It also updates actualTick, so the next
	''' interval is measured from this call.
	''' </summary>
	Public Function GetTime() As Single
		QueryPerformanceCounter(actualTick)
		Return actualTick / freqF
	End Function

	<DllImport("Kernel32.dll", EntryPoint:="QueryPerformanceCounter"), SuppressUnmanagedCodeSecurity()> _
	Private Shared Function QueryPerformanceCounter(ByRef lpPerformanceCount As Long) As Boolean
	End Function
	<DllImport("Kernel32.dll", EntryPoint:="QueryPerformanceFrequency"), SuppressUnmanagedCodeSecurity()> _
	Private Shared Function QueryPerformanceFrequency(ByRef lpFrequency As Long) As Boolean
	End Function

End Class
End Namespace
