Module GlobalVars

    'caliper informations shown in Help/About, set by File/Connect
    Public CaliperInfo As String = "Caliper not connected"

End Module
