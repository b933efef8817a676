' Prints the set A, B and C strings for each command-line argument.
Module Example

    Sub Main(args As String())
        Dim coder As New cStrNet128FL()
        For Each text As String In args
            Console.WriteLine(coder.Cod128A(text))
            Console.WriteLine(coder.Cod128B(text))
            Console.WriteLine(coder.Cod128C(text))
        Next
    End Sub

End Module
