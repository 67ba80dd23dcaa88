' Stand-in for the system clock, compiled in place of it when the program is not built on Windows
' (see src/cmdnet.vbproj): Visual Basic's runtime under Mono cannot set the clock, and the host's
' clock is not this program's to move. NetTime's TimeOfDay and Now resolve here ahead of
' Microsoft.VisualBasic.DateAndTime. Setting the time moves this clock for the session only.
Module Clock
    Private Offset As TimeSpan

    Public ReadOnly Property Now As Date
        Get
            Return DateAndTime.Now + Offset
        End Get
    End Property

    Public WriteOnly Property TimeOfDay As Date
        Set(ByVal value As Date)
            Offset += value.TimeOfDay - Now.TimeOfDay
        End Set
    End Property
End Module
