' Stand-in for the table behind which the form hides its own strings. The strings are not decoded:
' every text and query read through it is blank.
Namespace Resources

    Public NotInheritable Class StringTable
        Public Shared Function ReadString(numero As Integer) As String
            Return ""
        End Function
    End Class

End Namespace
