' Stand-in for the host program's utility library (not the real client): string splitting and
' file writing. See README.md.
Imports PropelSystems.Cimera.Common

Namespace Utilities

    Public Module StringFunctions
        ''' <summary>Splits source at each delimiter in turn: part1 is the text before delimiter1,
        ''' part2 the text between delimiter1 and delimiter2, and so on; the part after the last
        ''' delimiter found (or an empty one) takes the rest, and the later parts are empty.</summary>
        Public Sub ParseVar(ByVal source As String, ByRef part1 As String, ByVal delimiter1 As String, ByRef part2 As String,
                Optional ByVal delimiter2 As String = "", Optional ByRef part3 As String = "", Optional ByVal delimiter3 As String = "", Optional ByRef part4 As String = "",
                Optional ByVal delimiter4 As String = "", Optional ByRef part5 As String = "", Optional ByVal delimiter5 As String = "", Optional ByRef part6 As String = "",
                Optional ByVal delimiter6 As String = "", Optional ByRef part7 As String = "", Optional ByVal delimiter7 As String = "", Optional ByRef part8 As String = "",
                Optional ByVal delimiter8 As String = "", Optional ByRef part9 As String = "", Optional ByVal delimiter9 As String = "", Optional ByRef part10 As String = "")
            Dim delimiters As String() = {delimiter1, delimiter2, delimiter3, delimiter4, delimiter5, delimiter6, delimiter7, delimiter8, delimiter9}
            Dim parts(9) As String
            Dim rest As String = If(source, "")
            Dim index As Integer = 0
            While index < delimiters.Length AndAlso delimiters(index) <> ""
                Dim at As Integer = rest.IndexOf(delimiters(index), StringComparison.Ordinal)
                If at < 0 Then Exit While
                parts(index) = rest.Substring(0, at)
                rest = rest.Substring(at + delimiters(index).Length)
                index += 1
            End While
            parts(index) = rest
            For index = 0 To 9
                If parts(index) Is Nothing Then parts(index) = ""
            Next
            part1 = parts(0) : part2 = parts(1) : part3 = parts(2) : part4 = parts(3) : part5 = parts(4)
            part6 = parts(5) : part7 = parts(6) : part8 = parts(7) : part9 = parts(8) : part10 = parts(9)
        End Sub
    End Module

    Public Module FileOperations
        Public Sub String_To_File(ByVal text As String, ByVal file As String, ByVal append As Boolean)
            If append Then IO.File.AppendAllText(file, text) Else IO.File.WriteAllText(file, text)
        End Sub

        ''' <summary>Writes the text to a new file in the host's temp folder and prints its path.</summary>
        Public Function String_To_Tempfile(ByVal text As String, Optional ByVal folder As String = "Temp", Optional ByVal prefix As String = "") As String
            Dim file As String = Cimera.Controls.GetCimeraTempFileName(folder, prefix.TrimEnd("-"c), "txt")
            String_To_File(text, file, False)
            Console.WriteLine("Written to " & file)
            Return file
        End Function
    End Module

End Namespace
