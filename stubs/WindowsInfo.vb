' Stand-in for the Windows host's My.Computer.Info.OSFullName, which is "Unix" under Mono. Built
' into the program only off Windows (see src/AutoBackup.vbproj); StartUP's version check is unchanged.
Namespace My

    Partial Friend Class MyComputer
        Public Shadows ReadOnly Property Info As New WindowsInfo
    End Class

    Friend Class WindowsInfo
        Public ReadOnly Property OSFullName As String = "Microsoft Windows 7 Professional"
    End Class

End Namespace
