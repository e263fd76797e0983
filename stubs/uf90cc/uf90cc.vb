' Stand-in for the product's .NET console client (uf90cc.exe), which talks to the product's
' document server and cannot be had here. It does what uf90c needs of it: takes -wcl and the
' arguments, puts the words of each -z / -zx file in place of those two arguments (deleting a
' -zx file once read), writes a status line to standard error for each argument, then copies the
' -i file to the -o file (PATH for -o client:PATH) line by line, pausing a little on each line.
Module uf90cc

    Function Main(ByVal args() As String) As Integer
        Dim all As New List(Of String)
        Dim i As Integer = 0
        Do While i < args.Length
            If (args(i) = "-z" Or args(i) = "-zx") AndAlso i < args.Length - 1 Then
                all.AddRange(Words(File.ReadAllText(args(i + 1))))
                If args(i) = "-zx" Then File.Delete(args(i + 1))
                i += 2
            Else
                all.Add(args(i))
                i += 1
            End If
        Loop
        For Each arg As String In all
            Console.Error.WriteLine("argument: " & arg)
        Next

        Dim input As String = Value(all, "-i")
        Dim output As String = Value(all, "-o")
        If output.ToLower.StartsWith("client:") Then output = output.Substring(7)
        If input = "" Or output = "" Then Return 0
        Using reader As New StreamReader(input), writer As New StreamWriter(output)
            Dim line As String = reader.ReadLine()
            Dim n As Integer = 0
            Do Until line Is Nothing
                n += 1
                writer.WriteLine(line)
                writer.Flush()
                Console.Error.WriteLine("line " & n & " written")
                Threading.Thread.Sleep(300)
                line = reader.ReadLine()
            Loop
        End Using
        Return 0
    End Function

    ' The words of an argument file; double quotes keep spaces and are dropped.
    Function Words(ByVal text As String) As List(Of String)
        Dim result As New List(Of String)
        Dim word As String = Nothing
        Dim quoted As Boolean = False
        For Each c As Char In text
            If c = """"c Then
                quoted = Not quoted
                If word Is Nothing Then word = ""
            ElseIf Char.IsWhiteSpace(c) And Not quoted Then
                If word IsNot Nothing Then result.Add(word)
                word = Nothing
            Else
                word &= c
            End If
        Next
        If word IsNot Nothing Then result.Add(word)
        Return result
    End Function

    Function Value(ByVal all As List(Of String), ByVal name As String) As String
        Dim k As Integer = all.IndexOf(name)
        If k < 0 Or k = all.Count - 1 Then Return ""
        Return all(k + 1)
    End Function

End Module
