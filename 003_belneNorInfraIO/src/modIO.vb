Module modIO
    ''' <summary>
    ''' One Ini instance, created once and shared across this assembly.
    ''' </summary>
    Friend gINI As New Ini()
End Module
