' Stand-in for the shared Office library (Microsoft.Office.Core), part of the Office host that is
' not rebuilt here: a plain replacement holding only what 002 and 003 and the host's part call.
Namespace Microsoft.Office.Core

    Public Enum MsoTriState
        msoFalse
        msoTrue
    End Enum

End Namespace
