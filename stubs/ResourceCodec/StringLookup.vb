' Stand-in for ResourceCodec.StringLookup. The real one decodes strings that the program hides
' from readers. This stand-in decodes nothing and puts no plain text in their place: GetString
' returns the id itself as text, so a caller shows e.g. "11085" where the hidden string would be.

Namespace ResourceCodec

    Public Class StringLookup
        Public Shared Function GetString(id As Integer) As String
            Return id.ToString()
        End Function
    End Class

End Namespace
