' Stand-in for the PC clock: TimeOfDay's setter in Mono's Visual Basic runtime throws
' PlatformNotSupportedException, and this machine's clock is not to be changed. Compiled into
' GetNictTime only where the build is not on Windows, it prints the time asked for and leaves the
' clock as it is.
Public Module PCClock

    Public WriteOnly Property TimeOfDay As DateTime
        Set(value As DateTime)
            Console.WriteLine("PC時刻を設定: " & value.ToString("yyyy/MM/dd HH:mm:ss"))
        End Set
    End Property

End Module
