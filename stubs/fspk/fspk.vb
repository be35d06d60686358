' Stand-in for fspk.exe, the grammar converter that Form2xx's xml2 menu runs as "fspk.exe xml aa1".
' It turns aa1\o-index.tmp into aa1\o-index.xml: each line loses the quotes that Write put round
' it (and the doubling of the quotes inside, where Write doubled them), and the result is written
' as Unicode text.
Module fspk
    Function Main(ByVal args As String()) As Integer
        If args.Length < 2 OrElse args(0) <> "xml" Then
            Console.Error.WriteLine("usage: fspk xml folder")
            Return 1
        End If
        Dim folder As String = args(1)
        Dim lines As New List(Of String)
        For Each line As String In IO.File.ReadAllLines(IO.Path.Combine(folder, "o-index.tmp"), Text.Encoding.Default)
            If line.Length >= 2 AndAlso line.StartsWith("""") AndAlso line.EndsWith("""") Then line = line.Substring(1, line.Length - 2).Replace("""""", """")
            lines.Add(line)
        Next
        IO.File.WriteAllLines(IO.Path.Combine(folder, "o-index.xml"), lines, Text.Encoding.Unicode)
        Return 0
    End Function
End Module
