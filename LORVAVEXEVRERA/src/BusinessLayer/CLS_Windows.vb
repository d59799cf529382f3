Namespace BusinessLayer

    Public Class CLS_Windows

        ''' <summary>
        ''' Indica si el sistema operativo es Windows 8 o posterior
        ''' </summary>
        Public Shared Function IsWindows8OrNewer() As Boolean
            Dim os As OperatingSystem = Environment.OSVersion
            ' Windows 8 is NT 6.2, so this passes for major above 6, or major 6 with minor 2 or
            ' more.
            Return os.Platform = PlatformID.Win32NT AndAlso (os.Version.Major > 6 OrElse (os.Version.Major = 6 AndAlso Not os.Version.Minor < 2))
        End Function

    End Class

End Namespace
