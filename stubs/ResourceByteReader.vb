' Stand-in: the reader of the program's protected string resource. The protected strings are not
' decoded here, so every call throws and any path that reaches Data.StringResources stops there.
Namespace Data
    Public Class ResourceByteReader
        Public Shared Function ReadBytes(ByVal key As Long, ByVal stream As System.IO.Stream) As Byte()
            Throw New NotSupportedException("The protected strings of this program are not decoded here.")
        End Function
    End Class
End Namespace
