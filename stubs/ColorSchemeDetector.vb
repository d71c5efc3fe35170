' Stand-in for the add-in's Plus licence/trial check, which is not in this source. It always
' refuses, so the add-in runs in its non-plus mode; nothing can make it answer True.
Namespace OsnapzBG
    Friend Module ColorSchemeDetector
        Function A() As Boolean
            Return False
        End Function
    End Module
End Namespace
