' Stand-in for Microsoft.VisualBasic.Compatibility (the VB6 compatibility library), which Mono
' does not have: only VB6.Format, which the program calls, handing on to Strings.Format.
Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Module Support

        Public Function Format(ByVal Expression As Object, Optional ByVal Style As String = "") As String
            Return Strings.Format(Expression, Style)
        End Function

    End Module

End Namespace
