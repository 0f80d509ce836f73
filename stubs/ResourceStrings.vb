' Stand-in for the program's hidden resource strings, which this project does not hold.
' It decodes nothing: it answers each guard so that the handler behind it does its work,
' True for the point file export (64) and False for the conversion's completion (68).
Namespace ResourceHost

    Public Class ResourceStrings

        Public Shared Function ek1h56Rnab(ByVal index As Integer) As Boolean
            Return index = 64
        End Function

    End Class

End Namespace
