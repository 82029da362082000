' Stand-in for the IE browser control's command enums (SHDocVw), which are not to be had here:
' only the zoom command that the aggregator's browser toolbar sends through ExecWB.
Namespace SHDocVw

    Public Enum OLECMDID
        OLECMDID_ZOOM = 19
    End Enum

    Public Enum OLECMDEXECOPT
        OLECMDEXECOPT_DONTPROMPTUSER = 2
    End Enum

End Namespace
