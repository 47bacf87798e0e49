' Stands in for the CodeMeter runtime (the WIBU licence dongle, WibuCmNET) that basProtect.PF_CODEMETERCHECK asks
' for a licence. No dongle can be had here, so it always refuses: CmAccess finds no licence for any firm or product
' code and gives back no entry (Nothing), as the caller reads a failed access.
Namespace CodeMeter

    Public Enum CmAccessOption
        LocalLan = 1
    End Enum

    Public Class CmAccess
        Public Enum [Option] As UInteger
            NoUserLimit = 1
        End Enum
        Public Ctrl As [Option]
        Public FirmCode As UInteger
        Public ProductCode As UInteger
    End Class

    Public Class CmBoxInfo
    End Class

    Public Class HCMSysEntry
    End Class

    Public Class Api
        ' No licence entry exists for any FirmCode/ProductCode.
        Public Function CmAccess(ByVal ctrl As CmAccessOption, ByVal access As Global.CodeMeter.CmAccess) As HCMSysEntry
            Return Nothing
        End Function

        ' Nothing was taken, so nothing is released.
        Public Function CmRelease(ByVal entry As HCMSysEntry) As Boolean
            Return False
        End Function
    End Class

End Namespace
